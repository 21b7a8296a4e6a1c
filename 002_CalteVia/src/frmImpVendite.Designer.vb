<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImpVendite
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgVen = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDataAl = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDataDa = New System.Windows.Forms.DateTimePicker()
        Me.cmdDesel = New System.Windows.Forms.Button()
        Me.cmdSel = New System.Windows.Forms.Button()
        Me.cmdEspFile = New System.Windows.Forms.Button()
        Me.txtTotSel = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAnnoFatt = New System.Windows.Forms.TextBox()
        Me.txtNumFatt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdImportFatt = New System.Windows.Forms.Button()
        Me.cmdAgg = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.o_Rientri_No_comp = New System.Windows.Forms.RadioButton()
        Me.o_rientriComp = New System.Windows.Forms.RadioButton()
        CType(Me.dgVen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgVen
        '
        Me.dgVen.AllowUserToAddRows = False
        Me.dgVen.AllowUserToDeleteRows = False
        Me.dgVen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgVen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgVen.Location = New System.Drawing.Point(12, 83)
        Me.dgVen.Name = "dgVen"
        Me.dgVen.Size = New System.Drawing.Size(1050, 409)
        Me.dgVen.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(114, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Al"
        '
        'txtDataAl
        '
        Me.txtDataAl.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataAl.Location = New System.Drawing.Point(117, 21)
        Me.txtDataAl.Name = "txtDataAl"
        Me.txtDataAl.Size = New System.Drawing.Size(99, 20)
        Me.txtDataAl.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Vendite Dal"
        '
        'txtDataDa
        '
        Me.txtDataDa.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataDa.Location = New System.Drawing.Point(12, 21)
        Me.txtDataDa.Name = "txtDataDa"
        Me.txtDataDa.Size = New System.Drawing.Size(99, 20)
        Me.txtDataDa.TabIndex = 10
        '
        'cmdDesel
        '
        Me.cmdDesel.Location = New System.Drawing.Point(82, 49)
        Me.cmdDesel.Name = "cmdDesel"
        Me.cmdDesel.Size = New System.Drawing.Size(71, 28)
        Me.cmdDesel.TabIndex = 15
        Me.cmdDesel.Text = "DEsel. tutti"
        Me.cmdDesel.UseVisualStyleBackColor = True
        '
        'cmdSel
        '
        Me.cmdSel.Location = New System.Drawing.Point(12, 49)
        Me.cmdSel.Name = "cmdSel"
        Me.cmdSel.Size = New System.Drawing.Size(64, 28)
        Me.cmdSel.TabIndex = 14
        Me.cmdSel.Text = "Sel. tutti"
        Me.cmdSel.UseVisualStyleBackColor = True
        '
        'cmdEspFile
        '
        Me.cmdEspFile.Location = New System.Drawing.Point(862, 49)
        Me.cmdEspFile.Name = "cmdEspFile"
        Me.cmdEspFile.Size = New System.Drawing.Size(200, 28)
        Me.cmdEspFile.TabIndex = 16
        Me.cmdEspFile.Text = "Esp su file"
        Me.cmdEspFile.UseVisualStyleBackColor = True
        '
        'txtTotSel
        '
        Me.txtTotSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotSel.Location = New System.Drawing.Point(832, 507)
        Me.txtTotSel.Name = "txtTotSel"
        Me.txtTotSel.Size = New System.Drawing.Size(164, 20)
        Me.txtTotSel.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(717, 510)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Totale selezionati"
        '
        'txtAnnoFatt
        '
        Me.txtAnnoFatt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtAnnoFatt.Location = New System.Drawing.Point(209, 507)
        Me.txtAnnoFatt.Name = "txtAnnoFatt"
        Me.txtAnnoFatt.Size = New System.Drawing.Size(50, 20)
        Me.txtAnnoFatt.TabIndex = 19
        '
        'txtNumFatt
        '
        Me.txtNumFatt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtNumFatt.Location = New System.Drawing.Point(265, 507)
        Me.txtNumFatt.Name = "txtNumFatt"
        Me.txtNumFatt.Size = New System.Drawing.Size(65, 20)
        Me.txtNumFatt.TabIndex = 20
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 510)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Importa nella fattura (anno numeo.reg)"
        '
        'cmdImportFatt
        '
        Me.cmdImportFatt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdImportFatt.Location = New System.Drawing.Point(336, 502)
        Me.cmdImportFatt.Name = "cmdImportFatt"
        Me.cmdImportFatt.Size = New System.Drawing.Size(142, 28)
        Me.cmdImportFatt.TabIndex = 22
        Me.cmdImportFatt.Text = "Importa"
        Me.cmdImportFatt.UseVisualStyleBackColor = True
        '
        'cmdAgg
        '
        Me.cmdAgg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAgg.Location = New System.Drawing.Point(1002, 502)
        Me.cmdAgg.Name = "cmdAgg"
        Me.cmdAgg.Size = New System.Drawing.Size(60, 28)
        Me.cmdAgg.TabIndex = 23
        Me.cmdAgg.Text = "Agg."
        Me.cmdAgg.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.o_Rientri_No_comp)
        Me.GroupBox1.Controls.Add(Me.o_rientriComp)
        Me.GroupBox1.Location = New System.Drawing.Point(234, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(621, 40)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        '
        'o_Rientri_No_comp
        '
        Me.o_Rientri_No_comp.AutoSize = True
        Me.o_Rientri_No_comp.Location = New System.Drawing.Point(307, 17)
        Me.o_Rientri_No_comp.Name = "o_Rientri_No_comp"
        Me.o_Rientri_No_comp.Size = New System.Drawing.Size(266, 17)
        Me.o_Rientri_No_comp.TabIndex = 1
        Me.o_Rientri_No_comp.Text = "SOLO O i resi che NON si compensano nel periodo"
        Me.o_Rientri_No_comp.UseVisualStyleBackColor = True
        '
        'o_rientriComp
        '
        Me.o_rientriComp.AutoSize = True
        Me.o_rientriComp.Checked = True
        Me.o_rientriComp.Location = New System.Drawing.Point(28, 17)
        Me.o_rientriComp.Name = "o_rientriComp"
        Me.o_rientriComp.Size = New System.Drawing.Size(230, 17)
        Me.o_rientriComp.TabIndex = 0
        Me.o_rientriComp.TabStop = True
        Me.o_rientriComp.Text = "Includi i resi che si compensano nel periodo"
        Me.o_rientriComp.UseVisualStyleBackColor = True
        '
        'frmImpVendite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1074, 549)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdAgg)
        Me.Controls.Add(Me.cmdImportFatt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNumFatt)
        Me.Controls.Add(Me.txtAnnoFatt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTotSel)
        Me.Controls.Add(Me.cmdEspFile)
        Me.Controls.Add(Me.cmdDesel)
        Me.Controls.Add(Me.cmdSel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDataAl)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDataDa)
        Me.Controls.Add(Me.dgVen)
        Me.Name = "frmImpVendite"
        Me.Text = "frmImpVendite"
        Me.TopMost = True
        CType(Me.dgVen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgVen As System.Windows.Forms.DataGridView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDataAl As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDataDa As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdDesel As System.Windows.Forms.Button
    Friend WithEvents cmdSel As System.Windows.Forms.Button
    Friend WithEvents cmdEspFile As System.Windows.Forms.Button
    Friend WithEvents txtTotSel As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAnnoFatt As System.Windows.Forms.TextBox
    Friend WithEvents txtNumFatt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdImportFatt As System.Windows.Forms.Button
    Friend WithEvents cmdAgg As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents o_Rientri_No_comp As System.Windows.Forms.RadioButton
    Friend WithEvents o_rientriComp As System.Windows.Forms.RadioButton
End Class
