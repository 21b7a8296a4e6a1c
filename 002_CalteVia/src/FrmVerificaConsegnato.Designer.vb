<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVerificaConsegnato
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mai nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVerificaConsegnato))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbCliente = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDataA = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDataDa = New System.Windows.Forms.DateTimePicker()
        Me.cmdRicalcola = New System.Windows.Forms.Button()
        Me.dgVen = New System.Windows.Forms.DataGridView()
        Me.txtTotValore = New System.Windows.Forms.TextBox()
        Me.cmdEsci = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdExcel = New System.Windows.Forms.Button()
        CType(Me.dgVen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Cliente"
        '
        'cmbCliente
        '
        Me.cmbCliente.FormattingEnabled = True
        Me.cmbCliente.Location = New System.Drawing.Point(12, 24)
        Me.cmbCliente.Name = "cmbCliente"
        Me.cmbCliente.Size = New System.Drawing.Size(242, 21)
        Me.cmbCliente.TabIndex = 17
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(387, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Al giorno"
        '
        'txtDataA
        '
        Me.txtDataA.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataA.Location = New System.Drawing.Point(390, 25)
        Me.txtDataA.Name = "txtDataA"
        Me.txtDataA.Size = New System.Drawing.Size(108, 20)
        Me.txtDataA.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(275, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Dal giorno"
        '
        'txtDataDa
        '
        Me.txtDataDa.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataDa.Location = New System.Drawing.Point(278, 25)
        Me.txtDataDa.Name = "txtDataDa"
        Me.txtDataDa.Size = New System.Drawing.Size(106, 20)
        Me.txtDataDa.TabIndex = 13
        '
        'cmdRicalcola
        '
        Me.cmdRicalcola.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRicalcola.Image = CType(resources.GetObject("cmdRicalcola.Image"), System.Drawing.Image)
        Me.cmdRicalcola.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdRicalcola.Location = New System.Drawing.Point(798, 12)
        Me.cmdRicalcola.Name = "cmdRicalcola"
        Me.cmdRicalcola.Size = New System.Drawing.Size(84, 68)
        Me.cmdRicalcola.TabIndex = 21
        Me.cmdRicalcola.Text = "Ricalcola"
        Me.cmdRicalcola.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRicalcola.UseVisualStyleBackColor = True
        '
        'dgVen
        '
        Me.dgVen.AllowUserToAddRows = False
        Me.dgVen.AllowUserToDeleteRows = False
        Me.dgVen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgVen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgVen.Location = New System.Drawing.Point(12, 86)
        Me.dgVen.Name = "dgVen"
        Me.dgVen.Size = New System.Drawing.Size(870, 286)
        Me.dgVen.TabIndex = 22
        '
        'txtTotValore
        '
        Me.txtTotValore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotValore.Location = New System.Drawing.Point(12, 394)
        Me.txtTotValore.Name = "txtTotValore"
        Me.txtTotValore.Size = New System.Drawing.Size(160, 20)
        Me.txtTotValore.TabIndex = 23
        '
        'cmdEsci
        '
        Me.cmdEsci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEsci.Image = CType(resources.GetObject("cmdEsci.Image"), System.Drawing.Image)
        Me.cmdEsci.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEsci.Location = New System.Drawing.Point(798, 378)
        Me.cmdEsci.Name = "cmdEsci"
        Me.cmdEsci.Size = New System.Drawing.Size(84, 68)
        Me.cmdEsci.TabIndex = 30
        Me.cmdEsci.Text = "Esci"
        Me.cmdEsci.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEsci.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 378)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Totale"
        '
        'cmdExcel
        '
        Me.cmdExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExcel.Image = CType(resources.GetObject("cmdExcel.Image"), System.Drawing.Image)
        Me.cmdExcel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdExcel.Location = New System.Drawing.Point(708, 378)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(84, 68)
        Me.cmdExcel.TabIndex = 32
        Me.cmdExcel.Text = "Esporta"
        Me.cmdExcel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'FrmVerificaConsegnato
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(894, 458)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdEsci)
        Me.Controls.Add(Me.txtTotValore)
        Me.Controls.Add(Me.dgVen)
        Me.Controls.Add(Me.cmdRicalcola)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbCliente)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDataA)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDataDa)
        Me.Name = "FrmVerificaConsegnato"
        Me.Text = "FrmVerificaConsegnato"
        CType(Me.dgVen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbCliente As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDataA As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDataDa As DateTimePicker
    Friend WithEvents cmdRicalcola As Button
    Friend WithEvents dgVen As DataGridView
    Friend WithEvents txtTotValore As TextBox
    Friend WithEvents cmdEsci As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdExcel As Button
End Class
