<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImpComm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  Non modificarla 
    'nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImpComm))
        Me.dgImp = New System.Windows.Forms.DataGridView()
        Me.cmdDesel = New System.Windows.Forms.Button()
        Me.cmdSel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdAggiorna = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.c_Import = New System.Windows.Forms.Button()
        Me.cmdSincrDip = New System.Windows.Forms.Button()
        CType(Me.dgImp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgImp
        '
        Me.dgImp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgImp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgImp.Location = New System.Drawing.Point(12, 83)
        Me.dgImp.Name = "dgImp"
        Me.dgImp.Size = New System.Drawing.Size(633, 206)
        Me.dgImp.TabIndex = 0
        '
        'cmdDesel
        '
        Me.cmdDesel.Location = New System.Drawing.Point(82, 52)
        Me.cmdDesel.Name = "cmdDesel"
        Me.cmdDesel.Size = New System.Drawing.Size(71, 28)
        Me.cmdDesel.TabIndex = 17
        Me.cmdDesel.Text = "DEsel. tutti"
        Me.cmdDesel.UseVisualStyleBackColor = True
        '
        'cmdSel
        '
        Me.cmdSel.Location = New System.Drawing.Point(12, 52)
        Me.cmdSel.Name = "cmdSel"
        Me.cmdSel.Size = New System.Drawing.Size(64, 28)
        Me.cmdSel.TabIndex = 16
        Me.cmdSel.Text = "Sel. tutti"
        Me.cmdSel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(377, 20)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Selezionare le lavorazioni da importare in commessa"
        '
        'cmdAggiorna
        '
        Me.cmdAggiorna.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAggiorna.Image = CType(resources.GetObject("cmdAggiorna.Image"), System.Drawing.Image)
        Me.cmdAggiorna.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAggiorna.Location = New System.Drawing.Point(561, 12)
        Me.cmdAggiorna.Name = "cmdAggiorna"
        Me.cmdAggiorna.Size = New System.Drawing.Size(84, 65)
        Me.cmdAggiorna.TabIndex = 21
        Me.cmdAggiorna.Text = "Aggiorna"
        Me.cmdAggiorna.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAggiorna.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(561, 295)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 68)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Esci"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'c_Import
        '
        Me.c_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c_Import.Image = CType(resources.GetObject("c_Import.Image"), System.Drawing.Image)
        Me.c_Import.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.c_Import.Location = New System.Drawing.Point(471, 295)
        Me.c_Import.Name = "c_Import"
        Me.c_Import.Size = New System.Drawing.Size(84, 68)
        Me.c_Import.TabIndex = 30
        Me.c_Import.Text = "Importa"
        Me.c_Import.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.c_Import.UseVisualStyleBackColor = True
        '
        'cmdSincrDip
        '
        Me.cmdSincrDip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSincrDip.Location = New System.Drawing.Point(12, 295)
        Me.cmdSincrDip.Name = "cmdSincrDip"
        Me.cmdSincrDip.Size = New System.Drawing.Size(77, 68)
        Me.cmdSincrDip.TabIndex = 32
        Me.cmdSincrDip.Text = "Sincronizza Tab. Operatori"
        Me.cmdSincrDip.UseVisualStyleBackColor = True
        '
        'frmImpComm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 375)
        Me.Controls.Add(Me.cmdSincrDip)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.c_Import)
        Me.Controls.Add(Me.cmdAggiorna)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdDesel)
        Me.Controls.Add(Me.cmdSel)
        Me.Controls.Add(Me.dgImp)
        Me.Name = "frmImpComm"
        Me.Text = "Import LAVORAZIONI"
        CType(Me.dgImp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgImp As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDesel As System.Windows.Forms.Button
    Friend WithEvents cmdSel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdAggiorna As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents c_Import As System.Windows.Forms.Button
    Friend WithEvents cmdSincrDip As System.Windows.Forms.Button
End Class
