<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.lblIni = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblBaseDati = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLOG = New System.Windows.Forms.Label()
        Me.cmdChiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblIni
        '
        Me.lblIni.AutoSize = True
        Me.lblIni.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIni.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblIni.Location = New System.Drawing.Point(16, 33)
        Me.lblIni.Name = "lblIni"
        Me.lblIni.Size = New System.Drawing.Size(51, 18)
        Me.lblIni.TabIndex = 0
        Me.lblIni.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "INI in uso"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Cartella Base DATI"
        '
        'lblBaseDati
        '
        Me.lblBaseDati.AutoSize = True
        Me.lblBaseDati.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseDati.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblBaseDati.Location = New System.Drawing.Point(16, 91)
        Me.lblBaseDati.Name = "lblBaseDati"
        Me.lblBaseDati.Size = New System.Drawing.Size(51, 18)
        Me.lblBaseDati.TabIndex = 2
        Me.lblBaseDati.Text = "Label1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 130)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Cartella LOG"
        '
        'lblLOG
        '
        Me.lblLOG.AutoSize = True
        Me.lblLOG.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLOG.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblLOG.Location = New System.Drawing.Point(16, 154)
        Me.lblLOG.Name = "lblLOG"
        Me.lblLOG.Size = New System.Drawing.Size(51, 18)
        Me.lblLOG.TabIndex = 4
        Me.lblLOG.Text = "Label1"
        '
        'cmdChiudi
        '
        Me.cmdChiudi.Location = New System.Drawing.Point(373, 231)
        Me.cmdChiudi.Name = "cmdChiudi"
        Me.cmdChiudi.Size = New System.Drawing.Size(115, 33)
        Me.cmdChiudi.TabIndex = 6
        Me.cmdChiudi.Text = "Chiudi"
        Me.cmdChiudi.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 276)
        Me.Controls.Add(Me.cmdChiudi)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblLOG)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblBaseDati)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblIni)
        Me.Name = "Form2"
        Me.Text = "Informazioni generali"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblIni As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblBaseDati As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblLOG As System.Windows.Forms.Label
    Friend WithEvents cmdChiudi As System.Windows.Forms.Button
End Class
