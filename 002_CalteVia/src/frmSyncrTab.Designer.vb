<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyncrTab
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
        Me.txtDbFROM = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDbTO = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ckList = New System.Windows.Forms.CheckedListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdAggiungi = New System.Windows.Forms.Button()
        Me.cmdRimuovi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtDbFROM
        '
        Me.txtDbFROM.Location = New System.Drawing.Point(111, 12)
        Me.txtDbFROM.Name = "txtDbFROM"
        Me.txtDbFROM.Size = New System.Drawing.Size(345, 20)
        Me.txtDbFROM.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Db Partenza"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Db Arrivo"
        '
        'txtDbTO
        '
        Me.txtDbTO.Location = New System.Drawing.Point(111, 38)
        Me.txtDbTO.Name = "txtDbTO"
        Me.txtDbTO.Size = New System.Drawing.Size(345, 20)
        Me.txtDbTO.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(351, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 35)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Avvia copia"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ckList
        '
        Me.ckList.FormattingEnabled = True
        Me.ckList.Location = New System.Drawing.Point(111, 78)
        Me.ckList.Name = "ckList"
        Me.ckList.Size = New System.Drawing.Size(345, 154)
        Me.ckList.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Tabelle"
        '
        'cmdAggiungi
        '
        Me.cmdAggiungi.Location = New System.Drawing.Point(25, 108)
        Me.cmdAggiungi.Name = "cmdAggiungi"
        Me.cmdAggiungi.Size = New System.Drawing.Size(76, 29)
        Me.cmdAggiungi.TabIndex = 9
        Me.cmdAggiungi.Text = "Aggiungi"
        Me.cmdAggiungi.UseVisualStyleBackColor = True
        '
        'cmdRimuovi
        '
        Me.cmdRimuovi.Location = New System.Drawing.Point(25, 143)
        Me.cmdRimuovi.Name = "cmdRimuovi"
        Me.cmdRimuovi.Size = New System.Drawing.Size(76, 29)
        Me.cmdRimuovi.TabIndex = 10
        Me.cmdRimuovi.Text = "Rimuovi"
        Me.cmdRimuovi.UseVisualStyleBackColor = True
        '
        'frmSyncrTab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 308)
        Me.Controls.Add(Me.cmdRimuovi)
        Me.Controls.Add(Me.cmdAggiungi)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ckList)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDbTO)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDbFROM)
        Me.Name = "frmSyncrTab"
        Me.Text = "frmSyncrTab"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDbFROM As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDbTO As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ckList As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAggiungi As System.Windows.Forms.Button
    Friend WithEvents cmdRimuovi As System.Windows.Forms.Button
End Class
