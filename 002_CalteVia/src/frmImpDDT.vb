Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImpDDT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The FTP, B2B path and supplier fields start as Nothing, and bPrimaVolta starts as False,
    ''' until code in the form assigns them.
    ''' </summary>
    Private sModalita, sPivaForn, sCodForn, sNomeFile, sCodTra, sGestFitofarm As String
    ''' <summary>
    ''' One table, named "DDT", is created with each form instance and shared by all of the form's
    ''' methods for as long as the form lives.
    ''' </summary>
    Private dtDDT As New DataTable("DDT")
    Private drDDT As DataRow
    Private jj, ii As Integer


    Private r As Integer
    Private nFornitore As Integer
    Private sRagSoc1 As String

    Private sServerFTP As String
    Private sUteFTP As String
    Private sPwdFTP As String
    Private sPwdCryptFTP As String
    Private sUsePassive As String
    Private sPathB2B As String
    Private bPrimaVolta As Boolean
    Private svUnmisPart() As String
    Private svUnmisArr() As String
    ''' <summary>
    ''' These texts name the per-line actions offered for each delivery note line, so rewording one
    ''' changes the value that line's choice carries.
    ''' </summary>
    Const sC_codEsist As String = "Usa codice esistente"
    Const sC_Inse As String = "Inserisci"
    Const sC_InseCod As String = "Inserisci con codice"
    Const sC_Scarta As String = "Scarta"
    ' movimento dei DDT di acquisto (come in TAB_TIPO_BOLLE), magazzino e decimali di sconti e totali
    Const sC_MovMagDTA As String = "DTA"
    ''' <summary>
    ''' The warehouse code is kept as text so its leading zero survives.
    ''' </summary>
    Const sC_Magazzino00 As String = "00"
    Const sC_Deci2 As String = "2"
    ' database per CreaRsAdo: 2 gestionale (CONTAB01), 4 listino Metel
    Const eConGest As Byte = 2
    Const eConMETELDBF As Byte = 4

    ''' <summary>
    ''' Field initializers such as dtDDT run before this body. InitializeComponent then creates
    ''' every control, so no other member may touch a control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is only disposed on an explicit Dispose call, never when disposing is
            ' False during finalization.
            If disposing AndAlso components IsNot Nothing Then
                ' ImageList1 was created with this container, so disposing the container also
                ' releases the image list.
                components.Dispose()
            End If
        Finally
            ' Runs from Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImpDDT))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDataDoc = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumDoc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFornitore = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPivaForn = New System.Windows.Forms.TextBox()
        Me.dgDDT = New System.Windows.Forms.DataGridView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDataReg = New System.Windows.Forms.DateTimePicker()
        Me.k_FornProd = New System.Windows.Forms.CheckBox()
        Me.cmbTipoDDT = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.c_Import = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsLblFase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsPb1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblAzione = New System.Windows.Forms.Label()
        Me.k_aggiornaPrList = New System.Windows.Forms.CheckBox()
        CType(Me.dgDDT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(193, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Data Doc."
        '
        'txtDataDoc
        '
        Me.txtDataDoc.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataDoc.Location = New System.Drawing.Point(196, 25)
        Me.txtDataDoc.Name = "txtDataDoc"
        Me.txtDataDoc.Size = New System.Drawing.Size(99, 20)
        Me.txtDataDoc.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Num. Doc."
        '
        'txtNumDoc
        '
        Me.txtNumDoc.Location = New System.Drawing.Point(12, 25)
        Me.txtNumDoc.Name = "txtNumDoc"
        Me.txtNumDoc.Size = New System.Drawing.Size(176, 20)
        Me.txtNumDoc.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(312, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Fornitore"
        '
        'txtFornitore
        '
        Me.txtFornitore.Location = New System.Drawing.Point(315, 25)
        Me.txtFornitore.Name = "txtFornitore"
        Me.txtFornitore.Size = New System.Drawing.Size(368, 20)
        Me.txtFornitore.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(686, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "P.Iva Fornitore"
        '
        'txtPivaForn
        '
        Me.txtPivaForn.Location = New System.Drawing.Point(689, 25)
        Me.txtPivaForn.Name = "txtPivaForn"
        Me.txtPivaForn.Size = New System.Drawing.Size(118, 20)
        Me.txtPivaForn.TabIndex = 19
        '
        'dgDDT
        '
        Me.dgDDT.AllowUserToAddRows = False
        Me.dgDDT.AllowUserToDeleteRows = False
        Me.dgDDT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgDDT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDDT.Location = New System.Drawing.Point(12, 91)
        Me.dgDDT.Name = "dgDDT"
        Me.dgDDT.Size = New System.Drawing.Size(919, 398)
        Me.dgDDT.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(193, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Data Reg."
        '
        'txtDataReg
        '
        Me.txtDataReg.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataReg.Location = New System.Drawing.Point(196, 65)
        Me.txtDataReg.Name = "txtDataReg"
        Me.txtDataReg.Size = New System.Drawing.Size(99, 20)
        Me.txtDataReg.TabIndex = 22
        '
        'k_FornProd
        '
        Me.k_FornProd.Checked = True
        Me.k_FornProd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.k_FornProd.Location = New System.Drawing.Point(813, 17)
        Me.k_FornProd.Name = "k_FornProd"
        Me.k_FornProd.Size = New System.Drawing.Size(106, 36)
        Me.k_FornProd.TabIndex = 24
        Me.k_FornProd.Text = "Usa il fornitoire come produttore"
        Me.k_FornProd.UseVisualStyleBackColor = True
        '
        'cmbTipoDDT
        '
        Me.cmbTipoDDT.FormattingEnabled = True
        Me.cmbTipoDDT.Location = New System.Drawing.Point(12, 64)
        Me.cmbTipoDDT.Name = "cmbTipoDDT"
        Me.cmbTipoDDT.Size = New System.Drawing.Size(176, 21)
        Me.cmbTipoDDT.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Tipo DDT"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Ok_16_bg_green.png")
        Me.ImageList1.Images.SetKeyName(1, "Attention_16_filled_yellow.png")
        Me.ImageList1.Images.SetKeyName(2, "Error-16_red.png")
        Me.ImageList1.Images.SetKeyName(3, "Error-16_yel.png")
        '
        'c_Import
        '
        Me.c_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_Import.Image = CType(resources.GetObject("c_Import.Image"), System.Drawing.Image)
        Me.c_Import.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.c_Import.Location = New System.Drawing.Point(757, 495)
        Me.c_Import.Name = "c_Import"
        Me.c_Import.Size = New System.Drawing.Size(84, 68)
        Me.c_Import.TabIndex = 28
        Me.c_Import.Text = "Importa"
        Me.c_Import.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.c_Import.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(847, 495)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 68)
        Me.Button1.TabIndex = 29
        Me.Button1.Text = "Esci"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblFase, Me.tsPb1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 566)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(943, 22)
        Me.StatusStrip1.TabIndex = 30
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsLblFase
        '
        Me.tsLblFase.Name = "tsLblFase"
        Me.tsLblFase.Size = New System.Drawing.Size(726, 17)
        Me.tsLblFase.Spring = True
        Me.tsLblFase.Text = "..."
        Me.tsLblFase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsPb1
        '
        Me.tsPb1.Name = "tsPb1"
        Me.tsPb1.Size = New System.Drawing.Size(200, 16)
        '
        'lblAzione
        '
        Me.lblAzione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAzione.Location = New System.Drawing.Point(12, 495)
        Me.lblAzione.Name = "lblAzione"
        Me.lblAzione.Size = New System.Drawing.Size(739, 71)
        Me.lblAzione.TabIndex = 31
        Me.lblAzione.Text = "..."
        '
        'k_aggiornaPrList
        '
        Me.k_aggiornaPrList.AutoSize = True
        Me.k_aggiornaPrList.Location = New System.Drawing.Point(315, 66)
        Me.k_aggiornaPrList.Name = "k_aggiornaPrList"
        Me.k_aggiornaPrList.Size = New System.Drawing.Size(136, 17)
        Me.k_aggiornaPrList.TabIndex = 32
        Me.k_aggiornaPrList.Text = "Aggiorna Prezzo Listino"
        Me.k_aggiornaPrList.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.k_aggiornaPrList.UseVisualStyleBackColor = True
        '
        'frmImpDDT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(943, 588)
        Me.Controls.Add(Me.k_aggiornaPrList)
        Me.Controls.Add(Me.lblAzione)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.c_Import)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbTipoDDT)
        Me.Controls.Add(Me.k_FornProd)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtDataReg)
        Me.Controls.Add(Me.dgDDT)
        Me.Controls.Add(Me.txtPivaForn)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtFornitore)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNumDoc)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDataDoc)
        Me.Name = "frmImpDDT"
        Me.Text = "frmImpDDT"
        CType(Me.dgDDT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The Short format hides the time, but Value still carries the time of day that it holds.
    ''' </summary>
    Friend WithEvents txtDataDoc As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFornitore As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPivaForn As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Users cannot add or delete rows, so the grid keeps exactly the lines loaded from the note.
    ''' </summary>
    Friend WithEvents dgDDT As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDataReg As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Checked by default, so the supplier acts as manufacturer unless the user clears it.
    ''' </summary>
    Friend WithEvents k_FornProd As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTipoDDT As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Images 0 to 3 are keyed in InitializeComponent, so a new image must keep those positions and
    ''' keys to leave index and key lookups unchanged.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Both buttons are anchored bottom-right, so they stay in that corner when the form is
    ''' resized.
    ''' </summary>
    Friend WithEvents c_Import As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Spring lets the label take all the strip width left beside the 200-pixel progress bar.
    ''' </summary>
    Friend WithEvents tsLblFase As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsPb1 As System.Windows.Forms.ToolStripProgressBar
    ''' <summary>
    ''' The label is anchored bottom, left and right, so it widens with the form. Its 71-pixel
    ''' height leaves room for several lines of text.
    ''' </summary>
    Friend WithEvents lblAzione As System.Windows.Forms.Label
    ''' <summary>
    ''' Unchecked by default, so list prices stay unchanged unless the user asks.
    ''' </summary>
    Friend WithEvents k_aggiornaPrList As System.Windows.Forms.CheckBox

End Class
