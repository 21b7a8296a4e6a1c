<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListClienti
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListClienti))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdStampa = New System.Windows.Forms.Button()
        Me.cmdEsci = New System.Windows.Forms.Button()
        Me.cmdCerca = New System.Windows.Forms.Button()
        Me.DgClienti = New System.Windows.Forms.DataGridView()
        Me.cmdAnteprima = New System.Windows.Forms.Button()
        Me.cmdPdf = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.txtCerca = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTitolo = New System.Windows.Forms.Label()
        CType(Me.DgClienti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(702, 36)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(48, 48)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdStampa
        '
        Me.cmdStampa.Image = CType(resources.GetObject("cmdStampa.Image"), System.Drawing.Image)
        Me.cmdStampa.Location = New System.Drawing.Point(66, 36)
        Me.cmdStampa.Name = "cmdStampa"
        Me.cmdStampa.Size = New System.Drawing.Size(48, 48)
        Me.cmdStampa.TabIndex = 24
        Me.cmdStampa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStampa.UseVisualStyleBackColor = True
        Me.cmdStampa.Visible = False
        '
        'cmdEsci
        '
        Me.cmdEsci.Image = CType(resources.GetObject("cmdEsci.Image"), System.Drawing.Image)
        Me.cmdEsci.Location = New System.Drawing.Point(12, 36)
        Me.cmdEsci.Name = "cmdEsci"
        Me.cmdEsci.Size = New System.Drawing.Size(48, 48)
        Me.cmdEsci.TabIndex = 25
        Me.cmdEsci.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEsci.UseVisualStyleBackColor = True
        '
        'cmdCerca
        '
        Me.cmdCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerca.Image = CType(resources.GetObject("cmdCerca.Image"), System.Drawing.Image)
        Me.cmdCerca.Location = New System.Drawing.Point(648, 36)
        Me.cmdCerca.Name = "cmdCerca"
        Me.cmdCerca.Size = New System.Drawing.Size(48, 48)
        Me.cmdCerca.TabIndex = 26
        Me.cmdCerca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCerca.UseVisualStyleBackColor = True
        '
        'DgClienti
        '
        Me.DgClienti.AllowUserToAddRows = False
        Me.DgClienti.AllowUserToDeleteRows = False
        Me.DgClienti.AllowUserToResizeRows = False
        Me.DgClienti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgClienti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgClienti.Location = New System.Drawing.Point(12, 90)
        Me.DgClienti.MultiSelect = False
        Me.DgClienti.Name = "DgClienti"
        Me.DgClienti.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgClienti.Size = New System.Drawing.Size(738, 281)
        Me.DgClienti.TabIndex = 28
        '
        'cmdAnteprima
        '
        Me.cmdAnteprima.Image = CType(resources.GetObject("cmdAnteprima.Image"), System.Drawing.Image)
        Me.cmdAnteprima.Location = New System.Drawing.Point(120, 36)
        Me.cmdAnteprima.Name = "cmdAnteprima"
        Me.cmdAnteprima.Size = New System.Drawing.Size(48, 48)
        Me.cmdAnteprima.TabIndex = 30
        Me.cmdAnteprima.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAnteprima.UseVisualStyleBackColor = True
        Me.cmdAnteprima.Visible = False
        '
        'cmdPdf
        '
        Me.cmdPdf.Image = CType(resources.GetObject("cmdPdf.Image"), System.Drawing.Image)
        Me.cmdPdf.Location = New System.Drawing.Point(174, 36)
        Me.cmdPdf.Name = "cmdPdf"
        Me.cmdPdf.Size = New System.Drawing.Size(48, 48)
        Me.cmdPdf.TabIndex = 31
        Me.cmdPdf.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPdf.UseVisualStyleBackColor = True
        Me.cmdPdf.Visible = False
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = CType(resources.GetObject("cmdExcel.Image"), System.Drawing.Image)
        Me.cmdExcel.Location = New System.Drawing.Point(228, 36)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(48, 48)
        Me.cmdExcel.TabIndex = 32
        Me.cmdExcel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcel.UseVisualStyleBackColor = True
        Me.cmdExcel.Visible = False
        '
        'txtCerca
        '
        Me.txtCerca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCerca.Location = New System.Drawing.Point(342, 64)
        Me.txtCerca.Name = "txtCerca"
        Me.txtCerca.Size = New System.Drawing.Size(300, 20)
        Me.txtCerca.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(339, 48)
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
        Me.lblTitolo.Location = New System.Drawing.Point(8, 9)
        Me.lblTitolo.Name = "lblTitolo"
        Me.lblTitolo.Size = New System.Drawing.Size(123, 24)
        Me.lblTitolo.TabIndex = 35
        Me.lblTitolo.Text = "Elenco clienti"
        '
        'frmListClienti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(762, 383)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTitolo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCerca)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.cmdPdf)
        Me.Controls.Add(Me.cmdAnteprima)
        Me.Controls.Add(Me.DgClienti)
        Me.Controls.Add(Me.cmdCerca)
        Me.Controls.Add(Me.cmdEsci)
        Me.Controls.Add(Me.cmdStampa)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmListClienti"
        CType(Me.DgClienti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdStampa As System.Windows.Forms.Button
    Friend WithEvents cmdEsci As System.Windows.Forms.Button
    Friend WithEvents cmdCerca As System.Windows.Forms.Button
    Friend WithEvents DgClienti As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAnteprima As System.Windows.Forms.Button
    Friend WithEvents cmdPdf As System.Windows.Forms.Button
    Friend WithEvents cmdExcel As System.Windows.Forms.Button
    Friend WithEvents txtCerca As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTitolo As System.Windows.Forms.Label
End Class
