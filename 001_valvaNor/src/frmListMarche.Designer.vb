<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListMarche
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListMarche))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdStampa = New System.Windows.Forms.Button()
        Me.cmdEsci = New System.Windows.Forms.Button()
        Me.cmdCerca = New System.Windows.Forms.Button()
        Me.DgMarche = New System.Windows.Forms.DataGridView()
        Me.cmdAnteprima = New System.Windows.Forms.Button()
        Me.cmdPdf = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.txtCerca = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTitolo = New System.Windows.Forms.Label()
        Me.ChkInt = New System.Windows.Forms.CheckBox()
        Me.chkMet = New System.Windows.Forms.CheckBox()
        CType(Me.DgMarche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(522, 336)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(55, 55)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdStampa
        '
        Me.cmdStampa.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdStampa.Image = CType(resources.GetObject("cmdStampa.Image"), System.Drawing.Image)
        Me.cmdStampa.Location = New System.Drawing.Point(12, 336)
        Me.cmdStampa.Name = "cmdStampa"
        Me.cmdStampa.Size = New System.Drawing.Size(55, 55)
        Me.cmdStampa.TabIndex = 24
        Me.cmdStampa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStampa.UseVisualStyleBackColor = True
        Me.cmdStampa.Visible = False
        '
        'cmdEsci
        '
        Me.cmdEsci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEsci.Image = CType(resources.GetObject("cmdEsci.Image"), System.Drawing.Image)
        Me.cmdEsci.Location = New System.Drawing.Point(583, 336)
        Me.cmdEsci.Name = "cmdEsci"
        Me.cmdEsci.Size = New System.Drawing.Size(55, 55)
        Me.cmdEsci.TabIndex = 25
        Me.cmdEsci.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEsci.UseVisualStyleBackColor = True
        '
        'cmdCerca
        '
        Me.cmdCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerca.Image = CType(resources.GetObject("cmdCerca.Image"), System.Drawing.Image)
        Me.cmdCerca.Location = New System.Drawing.Point(583, 2)
        Me.cmdCerca.Name = "cmdCerca"
        Me.cmdCerca.Size = New System.Drawing.Size(55, 55)
        Me.cmdCerca.TabIndex = 26
        Me.cmdCerca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCerca.UseVisualStyleBackColor = True
        '
        'DgMarche
        '
        Me.DgMarche.AllowUserToAddRows = False
        Me.DgMarche.AllowUserToDeleteRows = False
        Me.DgMarche.AllowUserToResizeRows = False
        Me.DgMarche.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgMarche.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgMarche.Location = New System.Drawing.Point(12, 63)
        Me.DgMarche.MultiSelect = False
        Me.DgMarche.Name = "DgMarche"
        Me.DgMarche.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgMarche.Size = New System.Drawing.Size(626, 267)
        Me.DgMarche.TabIndex = 28
        '
        'cmdAnteprima
        '
        Me.cmdAnteprima.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAnteprima.Image = CType(resources.GetObject("cmdAnteprima.Image"), System.Drawing.Image)
        Me.cmdAnteprima.Location = New System.Drawing.Point(73, 336)
        Me.cmdAnteprima.Name = "cmdAnteprima"
        Me.cmdAnteprima.Size = New System.Drawing.Size(55, 55)
        Me.cmdAnteprima.TabIndex = 30
        Me.cmdAnteprima.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAnteprima.UseVisualStyleBackColor = True
        Me.cmdAnteprima.Visible = False
        '
        'cmdPdf
        '
        Me.cmdPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPdf.Image = CType(resources.GetObject("cmdPdf.Image"), System.Drawing.Image)
        Me.cmdPdf.Location = New System.Drawing.Point(134, 336)
        Me.cmdPdf.Name = "cmdPdf"
        Me.cmdPdf.Size = New System.Drawing.Size(55, 55)
        Me.cmdPdf.TabIndex = 31
        Me.cmdPdf.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPdf.UseVisualStyleBackColor = True
        Me.cmdPdf.Visible = False
        '
        'cmdExcel
        '
        Me.cmdExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExcel.Image = CType(resources.GetObject("cmdExcel.Image"), System.Drawing.Image)
        Me.cmdExcel.Location = New System.Drawing.Point(195, 336)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(55, 55)
        Me.cmdExcel.TabIndex = 32
        Me.cmdExcel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcel.UseVisualStyleBackColor = True
        Me.cmdExcel.Visible = False
        '
        'txtCerca
        '
        Me.txtCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCerca.Location = New System.Drawing.Point(359, 37)
        Me.txtCerca.Name = "txtCerca"
        Me.txtCerca.Size = New System.Drawing.Size(218, 20)
        Me.txtCerca.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(365, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Cerca"
        '
        'lblTitolo
        '
        Me.lblTitolo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitolo.AutoSize = True
        Me.lblTitolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitolo.Location = New System.Drawing.Point(134, 2)
        Me.lblTitolo.Name = "lblTitolo"
        Me.lblTitolo.Size = New System.Drawing.Size(202, 24)
        Me.lblTitolo.TabIndex = 35
        Me.lblTitolo.Text = "Elenco marche interne"
        '
        'ChkInt
        '
        Me.ChkInt.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChkInt.Checked = True
        Me.ChkInt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkInt.Image = CType(resources.GetObject("ChkInt.Image"), System.Drawing.Image)
        Me.ChkInt.Location = New System.Drawing.Point(12, 2)
        Me.ChkInt.Name = "ChkInt"
        Me.ChkInt.Size = New System.Drawing.Size(55, 55)
        Me.ChkInt.TabIndex = 36
        Me.ChkInt.UseVisualStyleBackColor = True
        '
        'chkMet
        '
        Me.chkMet.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMet.Image = CType(resources.GetObject("chkMet.Image"), System.Drawing.Image)
        Me.chkMet.Location = New System.Drawing.Point(73, 2)
        Me.chkMet.Name = "chkMet"
        Me.chkMet.Size = New System.Drawing.Size(55, 55)
        Me.chkMet.TabIndex = 37
        Me.chkMet.UseVisualStyleBackColor = True
        '
        'frmListMarche
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(650, 403)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkMet)
        Me.Controls.Add(Me.ChkInt)
        Me.Controls.Add(Me.lblTitolo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCerca)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.cmdPdf)
        Me.Controls.Add(Me.cmdAnteprima)
        Me.Controls.Add(Me.DgMarche)
        Me.Controls.Add(Me.cmdCerca)
        Me.Controls.Add(Me.cmdEsci)
        Me.Controls.Add(Me.cmdStampa)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmListMarche"
        CType(Me.DgMarche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdStampa As Button
    Friend WithEvents cmdEsci As Button
    Friend WithEvents cmdCerca As Button
    Friend WithEvents DgMarche As DataGridView
    Friend WithEvents cmdAnteprima As Button
    Friend WithEvents cmdPdf As Button
    Friend WithEvents cmdExcel As Button
    Friend WithEvents txtCerca As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblTitolo As Label
    Friend WithEvents ChkInt As CheckBox
    Friend WithEvents chkMet As CheckBox
End Class
