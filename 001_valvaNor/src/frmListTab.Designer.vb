<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListTab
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListTab))
        Me.lblTitolo = New System.Windows.Forms.Label()
        Me.lblCerca = New System.Windows.Forms.Label()
        Me.txtCerca = New System.Windows.Forms.TextBox()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.cmdPdf = New System.Windows.Forms.Button()
        Me.cmdAnteprima = New System.Windows.Forms.Button()
        Me.DgListTab = New System.Windows.Forms.DataGridView()
        Me.cmdCerca = New System.Windows.Forms.Button()
        Me.cmdEsci = New System.Windows.Forms.Button()
        Me.cmdStampa = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        CType(Me.DgListTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitolo
        '
        Me.lblTitolo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitolo.AutoSize = True
        Me.lblTitolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitolo.Location = New System.Drawing.Point(12, 8)
        Me.lblTitolo.Name = "lblTitolo"
        Me.lblTitolo.Size = New System.Drawing.Size(100, 24)
        Me.lblTitolo.TabIndex = 46
        Me.lblTitolo.Text = "Elenco ....."
        '
        'lblCerca
        '
        Me.lblCerca.AutoSize = True
        Me.lblCerca.Location = New System.Drawing.Point(12, 44)
        Me.lblCerca.Name = "lblCerca"
        Me.lblCerca.Size = New System.Drawing.Size(124, 13)
        Me.lblCerca.TabIndex = 45
        Me.lblCerca.Text = "Selezionare una colonna"
        '
        'txtCerca
        '
        Me.txtCerca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCerca.Location = New System.Drawing.Point(144, 41)
        Me.txtCerca.Name = "txtCerca"
        Me.txtCerca.Size = New System.Drawing.Size(362, 20)
        Me.txtCerca.TabIndex = 44
        '
        'cmdExcel
        '
        Me.cmdExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExcel.Image = CType(resources.GetObject("cmdExcel.Image"), System.Drawing.Image)
        Me.cmdExcel.Location = New System.Drawing.Point(728, 13)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(48, 48)
        Me.cmdExcel.TabIndex = 43
        Me.cmdExcel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcel.UseVisualStyleBackColor = True
        Me.cmdExcel.Visible = False
        '
        'cmdPdf
        '
        Me.cmdPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPdf.Image = CType(resources.GetObject("cmdPdf.Image"), System.Drawing.Image)
        Me.cmdPdf.Location = New System.Drawing.Point(674, 13)
        Me.cmdPdf.Name = "cmdPdf"
        Me.cmdPdf.Size = New System.Drawing.Size(48, 48)
        Me.cmdPdf.TabIndex = 42
        Me.cmdPdf.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPdf.UseVisualStyleBackColor = True
        Me.cmdPdf.Visible = False
        '
        'cmdAnteprima
        '
        Me.cmdAnteprima.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnteprima.Image = CType(resources.GetObject("cmdAnteprima.Image"), System.Drawing.Image)
        Me.cmdAnteprima.Location = New System.Drawing.Point(620, 13)
        Me.cmdAnteprima.Name = "cmdAnteprima"
        Me.cmdAnteprima.Size = New System.Drawing.Size(48, 48)
        Me.cmdAnteprima.TabIndex = 41
        Me.cmdAnteprima.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAnteprima.UseVisualStyleBackColor = True
        Me.cmdAnteprima.Visible = False
        '
        'DgListTab
        '
        Me.DgListTab.AllowUserToAddRows = False
        Me.DgListTab.AllowUserToDeleteRows = False
        Me.DgListTab.AllowUserToResizeRows = False
        Me.DgListTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgListTab.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgListTab.Location = New System.Drawing.Point(12, 67)
        Me.DgListTab.MultiSelect = False
        Me.DgListTab.Name = "DgListTab"
        Me.DgListTab.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgListTab.Size = New System.Drawing.Size(872, 389)
        Me.DgListTab.TabIndex = 40
        '
        'cmdCerca
        '
        Me.cmdCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerca.Image = CType(resources.GetObject("cmdCerca.Image"), System.Drawing.Image)
        Me.cmdCerca.Location = New System.Drawing.Point(512, 13)
        Me.cmdCerca.Name = "cmdCerca"
        Me.cmdCerca.Size = New System.Drawing.Size(48, 48)
        Me.cmdCerca.TabIndex = 39
        Me.cmdCerca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCerca.UseVisualStyleBackColor = True
        '
        'cmdEsci
        '
        Me.cmdEsci.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEsci.Image = CType(resources.GetObject("cmdEsci.Image"), System.Drawing.Image)
        Me.cmdEsci.Location = New System.Drawing.Point(836, 13)
        Me.cmdEsci.Name = "cmdEsci"
        Me.cmdEsci.Size = New System.Drawing.Size(48, 48)
        Me.cmdEsci.TabIndex = 38
        Me.cmdEsci.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEsci.UseVisualStyleBackColor = True
        '
        'cmdStampa
        '
        Me.cmdStampa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStampa.Image = CType(resources.GetObject("cmdStampa.Image"), System.Drawing.Image)
        Me.cmdStampa.Location = New System.Drawing.Point(566, 13)
        Me.cmdStampa.Name = "cmdStampa"
        Me.cmdStampa.Size = New System.Drawing.Size(48, 48)
        Me.cmdStampa.TabIndex = 37
        Me.cmdStampa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStampa.UseVisualStyleBackColor = True
        Me.cmdStampa.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(782, 13)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(48, 48)
        Me.cmdOK.TabIndex = 36
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmListTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(896, 468)
        Me.Controls.Add(Me.lblTitolo)
        Me.Controls.Add(Me.lblCerca)
        Me.Controls.Add(Me.txtCerca)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.cmdPdf)
        Me.Controls.Add(Me.cmdAnteprima)
        Me.Controls.Add(Me.DgListTab)
        Me.Controls.Add(Me.cmdCerca)
        Me.Controls.Add(Me.cmdEsci)
        Me.Controls.Add(Me.cmdStampa)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmListTab"
        Me.Text = "frmListTab"
        CType(Me.DgListTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitolo As System.Windows.Forms.Label
    Friend WithEvents lblCerca As System.Windows.Forms.Label
    Friend WithEvents txtCerca As System.Windows.Forms.TextBox
    Friend WithEvents cmdExcel As System.Windows.Forms.Button
    Friend WithEvents cmdPdf As System.Windows.Forms.Button
    Friend WithEvents cmdAnteprima As System.Windows.Forms.Button
    Friend WithEvents DgListTab As System.Windows.Forms.DataGridView
    Friend WithEvents cmdCerca As System.Windows.Forms.Button
    Friend WithEvents cmdEsci As System.Windows.Forms.Button
    Friend WithEvents cmdStampa As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
