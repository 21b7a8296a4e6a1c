Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Data
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Data.OleDb
Imports valvaNor
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.IO.Compression


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field below is Nothing
    ''' until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form release its own resources even if disposing the
        ' components throws.
        Try
            ' disposing is False when the runtime's finalizer calls this, and managed members must
            ' not be touched then; components also stays Nothing if InitializeComponent never ran.
            If disposing AndAlso components IsNot Nothing Then
                ' ImageList1 is built with Me.components as its container in InitializeComponent,
                ' so disposing components also disposes that image list.
                components.Dispose()
            End If
        Finally
            ' The same disposing flag is passed to the base form, which disposes the controls in
            ' its Controls collection when the flag is True.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImport))
        Me.C_VerificaFtp = New System.Windows.Forms.Button()
        Me.c_Import = New System.Windows.Forms.Button()
        Me.lblElencoDoc = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsPb1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsLblFase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbCliFor = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.TxtPathLocale = New System.Windows.Forms.TextBox()
        Me.cmdApriFolder = New System.Windows.Forms.Button()
        Me.lblAzione = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdVerificaVendite = New System.Windows.Forms.Button()
        Me.txtPathFtp = New System.Windows.Forms.TextBox()
        Me.lblPathFile = New System.Windows.Forms.Label()
        Me.cmdVerifDescArt = New System.Windows.Forms.Button()
        Me.c_Archivia = New System.Windows.Forms.Button()
        Me.cmdVerifNA = New System.Windows.Forms.Button()
        Me.dgDoc = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDoc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C_VerificaFtp
        '
        Me.C_VerificaFtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C_VerificaFtp.Image = CType(resources.GetObject("C_VerificaFtp.Image"), System.Drawing.Image)
        Me.C_VerificaFtp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.C_VerificaFtp.Location = New System.Drawing.Point(667, 29)
        Me.C_VerificaFtp.Name = "C_VerificaFtp"
        Me.C_VerificaFtp.Size = New System.Drawing.Size(84, 68)
        Me.C_VerificaFtp.TabIndex = 9
        Me.C_VerificaFtp.Text = "Verifica"
        Me.C_VerificaFtp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.C_VerificaFtp.UseVisualStyleBackColor = True
        '
        'c_Import
        '
        Me.c_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_Import.FlatAppearance.BorderSize = 0
        Me.c_Import.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.c_Import.Image = CType(resources.GetObject("c_Import.Image"), System.Drawing.Image)
        Me.c_Import.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.c_Import.Location = New System.Drawing.Point(1042, 595)
        Me.c_Import.Name = "c_Import"
        Me.c_Import.Size = New System.Drawing.Size(84, 68)
        Me.c_Import.TabIndex = 14
        Me.c_Import.Text = "Importa"
        Me.c_Import.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.c_Import.UseVisualStyleBackColor = True
        '
        'lblElencoDoc
        '
        Me.lblElencoDoc.AutoSize = True
        Me.lblElencoDoc.Location = New System.Drawing.Point(16, 110)
        Me.lblElencoDoc.Name = "lblElencoDoc"
        Me.lblElencoDoc.Size = New System.Drawing.Size(92, 13)
        Me.lblElencoDoc.TabIndex = 20
        Me.lblElencoDoc.Text = "Elenco documenti"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsPb1, Me.tsLblFase})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 666)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1228, 22)
        Me.StatusStrip1.TabIndex = 27
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsPb1
        '
        Me.tsPb1.Name = "tsPb1"
        Me.tsPb1.Size = New System.Drawing.Size(200, 16)
        '
        'tsLblFase
        '
        Me.tsLblFase.Name = "tsLblFase"
        Me.tsLblFase.Size = New System.Drawing.Size(1011, 17)
        Me.tsLblFase.Spring = True
        Me.tsLblFase.Text = "..."
        Me.tsLblFase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(1132, 595)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 68)
        Me.Button1.TabIndex = 28
        Me.Button1.Text = "Esci"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.ImageList = Me.ImageList1
        Me.TabControl1.ItemSize = New System.Drawing.Size(124, 58)
        Me.TabControl1.Location = New System.Drawing.Point(82, 401)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(763, 50)
        Me.TabControl1.TabIndex = 29
        Me.TabControl1.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.C_VerificaFtp)
        Me.TabPage1.ImageIndex = 0
        Me.TabPage1.Location = New System.Drawing.Point(4, 62)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(755, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Import da Cloud PelsaVia"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PictureBox1)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.cmbCliFor)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.ImageIndex = 1
        Me.TabPage2.Location = New System.Drawing.Point(4, 62)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(755, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Import manuale da cartella"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImageLocation = ""
        Me.PictureBox1.Location = New System.Drawing.Point(785, 29)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(17, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Cliente / Fornitore"
        '
        'cmbCliFor
        '
        Me.cmbCliFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCliFor.FormattingEnabled = True
        Me.cmbCliFor.Location = New System.Drawing.Point(7, 29)
        Me.cmbCliFor.Name = "cmbCliFor"
        Me.cmbCliFor.Size = New System.Drawing.Size(772, 21)
        Me.cmbCliFor.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(199, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Cartella su questo computer o rete locale"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Cloud_search2_48.png")
        Me.ImageList1.Images.SetKeyName(1, "Open Folder_search_48.png")
        Me.ImageList1.Images.SetKeyName(2, "View File_48.png")
        Me.ImageList1.Images.SetKeyName(3, "Multiple Inputs-48.png")
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.ImageLocation = ""
        Me.PictureBox4.Location = New System.Drawing.Point(1075, 75)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(17, 20)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox4.TabIndex = 33
        Me.PictureBox4.TabStop = False
        '
        'TxtPathLocale
        '
        Me.TxtPathLocale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPathLocale.Location = New System.Drawing.Point(19, 75)
        Me.TxtPathLocale.Name = "TxtPathLocale"
        Me.TxtPathLocale.Size = New System.Drawing.Size(1050, 20)
        Me.TxtPathLocale.TabIndex = 21
        '
        'cmdApriFolder
        '
        Me.cmdApriFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApriFolder.FlatAppearance.BorderSize = 0
        Me.cmdApriFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApriFolder.Image = CType(resources.GetObject("cmdApriFolder.Image"), System.Drawing.Image)
        Me.cmdApriFolder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdApriFolder.Location = New System.Drawing.Point(1132, 27)
        Me.cmdApriFolder.Name = "cmdApriFolder"
        Me.cmdApriFolder.Size = New System.Drawing.Size(84, 68)
        Me.cmdApriFolder.TabIndex = 20
        Me.cmdApriFolder.Text = "Verifica"
        Me.cmdApriFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdApriFolder.UseVisualStyleBackColor = True
        '
        'lblAzione
        '
        Me.lblAzione.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAzione.AutoSize = True
        Me.lblAzione.Location = New System.Drawing.Point(16, 595)
        Me.lblAzione.Name = "lblAzione"
        Me.lblAzione.Size = New System.Drawing.Size(120, 13)
        Me.lblAzione.TabIndex = 30
        Me.lblAzione.Text = "Cartella sul server Cloud"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Cartella locale dove sono stati scaricati i files"
        '
        'cmdVerificaVendite
        '
        Me.cmdVerificaVendite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVerificaVendite.Location = New System.Drawing.Point(779, 634)
        Me.cmdVerificaVendite.Name = "cmdVerificaVendite"
        Me.cmdVerificaVendite.Size = New System.Drawing.Size(119, 29)
        Me.cmdVerificaVendite.TabIndex = 35
        Me.cmdVerificaVendite.Text = "Verifica vendite"
        Me.cmdVerificaVendite.UseVisualStyleBackColor = True
        Me.cmdVerificaVendite.Visible = False
        '
        'txtPathFtp
        '
        Me.txtPathFtp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPathFtp.Location = New System.Drawing.Point(19, 27)
        Me.txtPathFtp.Name = "txtPathFtp"
        Me.txtPathFtp.Size = New System.Drawing.Size(1049, 20)
        Me.txtPathFtp.TabIndex = 36
        '
        'lblPathFile
        '
        Me.lblPathFile.AutoSize = True
        Me.lblPathFile.Location = New System.Drawing.Point(15, 11)
        Me.lblPathFile.Name = "lblPathFile"
        Me.lblPathFile.Size = New System.Drawing.Size(120, 13)
        Me.lblPathFile.TabIndex = 37
        Me.lblPathFile.Text = "Cartella sul server Cloud"
        '
        'cmdVerifDescArt
        '
        Me.cmdVerifDescArt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVerifDescArt.Location = New System.Drawing.Point(619, 634)
        Me.cmdVerifDescArt.Name = "cmdVerifDescArt"
        Me.cmdVerifDescArt.Size = New System.Drawing.Size(107, 29)
        Me.cmdVerifDescArt.TabIndex = 38
        Me.cmdVerifDescArt.Text = "Verifica articoli"
        Me.cmdVerifDescArt.UseVisualStyleBackColor = True
        Me.cmdVerifDescArt.Visible = False
        '
        'c_Archivia
        '
        Me.c_Archivia.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_Archivia.FlatAppearance.BorderSize = 0
        Me.c_Archivia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.c_Archivia.Image = CType(resources.GetObject("c_Archivia.Image"), System.Drawing.Image)
        Me.c_Archivia.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.c_Archivia.Location = New System.Drawing.Point(952, 595)
        Me.c_Archivia.Name = "c_Archivia"
        Me.c_Archivia.Size = New System.Drawing.Size(84, 68)
        Me.c_Archivia.TabIndex = 39
        Me.c_Archivia.Text = "Archivia"
        Me.c_Archivia.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.c_Archivia.UseVisualStyleBackColor = True
        '
        'cmdVerifNA
        '
        Me.cmdVerifNA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVerifNA.Location = New System.Drawing.Point(779, 599)
        Me.cmdVerifNA.Name = "cmdVerifNA"
        Me.cmdVerifNA.Size = New System.Drawing.Size(119, 29)
        Me.cmdVerifNA.TabIndex = 40
        Me.cmdVerifNA.Text = "Verifica Note credito"
        Me.cmdVerifNA.UseVisualStyleBackColor = True
        Me.cmdVerifNA.Visible = False
        '
        'dgDoc
        '
        Me.dgDoc.AllowUserToAddRows = False
        Me.dgDoc.AllowUserToDeleteRows = False
        Me.dgDoc.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDoc.Location = New System.Drawing.Point(19, 126)
        Me.dgDoc.Name = "dgDoc"
        Me.dgDoc.Size = New System.Drawing.Size(1197, 463)
        Me.dgDoc.TabIndex = 41
        '
        'FrmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1228, 688)
        Me.Controls.Add(Me.dgDoc)
        Me.Controls.Add(Me.cmdVerifNA)
        Me.Controls.Add(Me.c_Archivia)
        Me.Controls.Add(Me.cmdVerifDescArt)
        Me.Controls.Add(Me.txtPathFtp)
        Me.Controls.Add(Me.lblPathFile)
        Me.Controls.Add(Me.cmdVerificaVendite)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.lblAzione)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TxtPathLocale)
        Me.Controls.Add(Me.lblElencoDoc)
        Me.Controls.Add(Me.cmdApriFolder)
        Me.Controls.Add(Me.c_Import)
        Me.Name = "FrmImport"
        Me.Text = "Importazione documenti "
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDoc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Assigning a new object to a WithEvents field moves its Handles-bound event handlers from the
    ''' old control to the new one.
    ''' </summary>
    Friend WithEvents C_VerificaFtp As Button
    Friend WithEvents c_Import As Button
    Friend WithEvents lblElencoDoc As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    ''' <summary>
    ''' tsLblFase and tsPb1 are items in StatusStrip1, not entries in the form's Controls
    ''' collection, so they are laid out and disposed through the strip.
    ''' </summary>
    Friend WithEvents tsLblFase As ToolStripStatusLabel
    Friend WithEvents tsPb1 As ToolStripProgressBar
    Friend WithEvents Button1 As Button
    ''' <summary>
    ''' TabControl1 starts hidden and both its pages are 0 pixels tall, so C_VerificaFtp, cmbCliFor,
    ''' Label2, Label3 and PictureBox1, which sit on those pages, cannot be seen until code shows
    ''' and resizes the tab control.
    ''' </summary>
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents TxtPathLocale As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmdApriFolder As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbCliFor As ComboBox
    Friend WithEvents lblAzione As Label
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' cmdVerificaVendite, cmdVerifDescArt and cmdVerifNA all start with Visible set to False, so
    ''' nothing can click them until code makes them visible.
    ''' </summary>
    Friend WithEvents cmdVerificaVendite As Button
    ''' <summary>
    ''' txtPathFtp sits under lblPathFile, and TxtPathLocale sits under Label1; Label1 is anchored
    ''' left and right but keeps AutoSize, so its width follows its text.
    ''' </summary>
    Friend WithEvents txtPathFtp As TextBox
    Friend WithEvents lblPathFile As Label
    Friend WithEvents cmdVerifDescArt As Button
    Friend WithEvents c_Archivia As Button
    Friend WithEvents cmdVerifNA As Button
    ''' <summary>
    ''' Because AllowUserToAddRows and AllowUserToDeleteRows are False, the grid gets no blank
    ''' new-row line, and its rows change only through code.
    ''' </summary>
    Friend WithEvents dgDoc As DataGridView

    ''' <summary>
    ''' Dim at class level declares Private fields; these strings start as Nothing, not as empty
    ''' text, until code assigns them.
    ''' </summary>
    Dim sServerFTP, sUteFTP, sPwdFTP, sPwdCryptFTP As String
    Dim sUsePassive As String
    Dim sPathB2B, sPathOrig As String

    Dim ssql As String
    Dim sPartIvaSoc As String
    Dim sCodSocieta As String
    Dim sPathScarico As String
    Dim stipoImport As String
    ''' <summary>
    ''' The table is created with each form instance, so it exists before any method fills it.
    ''' </summary>
    Dim dt As New DataTable("grid")
    ''' <summary>
    ''' Both arrays stay Nothing until ReDim or New gives them a size, so reading Length or an index
    ''' before that throws NullReferenceException.
    ''' </summary>
    Dim vCliForCod() As String
    Dim vCliForRsoc() As String

    ''' <summary>
    ''' JJ starts at 0 for each form instance.
    ''' </summary>
    Dim JJ As Integer
    Dim sPathUser, sPathUserTMP As String
    Dim sPathFileTemp As String

    ''' <summary>
    ''' Like vCliForCod, each of these arrays is Nothing until code sizes it.
    ''' </summary>
    Dim vRecBS() As String
    Dim vRecIDG() As String
    Dim vRecDEMO() As String
    Dim vRecSACCHI() As String
    Dim vRecGARBEVIO() As String
    Dim vRecLANNEREX() As String
    Dim vRecARGO() As String
    ''' <summary>
    ''' bPremutoCtrlForm and bSalta start as False for each new form.
    ''' </summary>
    Dim bPremutoCtrlForm As Boolean

    Dim bSalta As Boolean

    'Nomi colonne
    Private Const sColSel As String = "Sel"
    ''' <summary>
    ''' Constants pair up by suffix: the sCol value has no spaces, while its sdCol partner holds the
    ''' matching text with spaces or dots. Changing one side does not change the other.
    ''' </summary>
    Private Const sdColSel As String = "Sel"
    Private Const sColPathFile As String = "PathFile"
    Private Const sdColPathFile As String = "Path File"
    Private Const sColNomeFile As String = "NomeFile"
    Private Const sdColNomeFile As String = "Nome File"
    Private Const sColModalita As String = "Modalita"
    Private Const sdColModalita As String = "Modalita import"
    Private Const sColTipoDocumento As String = "TipoDocumento"
    Private Const sdColTipoDocumento As String = "Tipo Documento"
    Private Const sColFornitore As String = "Fornitore"
    ''' <summary>
    ''' For Fornitore, Riferimenti and Stato, the sCol and sdCol constants hold the same text.
    ''' </summary>
    Private Const sdColFornitore As String = "Fornitore"
    Private Const sColPivaFornitore As String = "PivaFornitore"
    Private Const sdColPivaFornitore As String = "P.Iva Fornitore"
    Private Const sColRiferimenti As String = "Riferimenti"
    Private Const sdColRiferimenti As String = "Riferimenti"
    Private Const sColStato As String = "Stato"
    Private Const sdColStato As String = "Stato"
    Private Const sColTrac As String = "Trac"
    Private Const sdColTrac As String = "Trac."

    'Token
    Private sToken As String
    ''' <summary>
    ''' These Private fields begin as Nothing, the same as sToken, and nothing in this file assigns
    ''' any of them.
    ''' </summary>
    Private sAPIurlServizio As String
    Private sAPImetodoAutenticazione As String
    Private sAPImetodoUpload As String
    Private sAPIuser As String
    Private sAPIpassword As String

End Class
