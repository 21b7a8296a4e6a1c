<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fx31Mail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fx31Mail))
        Me.MAPISession1 = New AxMSMAPI.AxMAPISession()
        Me.MAPIMessages1 = New AxMSMAPI.AxMAPIMessages()
        CType(Me.MAPISession1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MAPIMessages1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MAPISession1
        '
        Me.MAPISession1.Enabled = True
        Me.MAPISession1.Location = New System.Drawing.Point(175, 207)
        Me.MAPISession1.Name = "MAPISession1"
        Me.MAPISession1.OcxState = CType(resources.GetObject("MAPISession1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MAPISession1.Size = New System.Drawing.Size(38, 38)
        Me.MAPISession1.TabIndex = 0
        '
        'MAPIMessages1
        '
        Me.MAPIMessages1.Enabled = True
        Me.MAPIMessages1.Location = New System.Drawing.Point(83, 195)
        Me.MAPIMessages1.Name = "MAPIMessages1"
        Me.MAPIMessages1.OcxState = CType(resources.GetObject("MAPIMessages1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MAPIMessages1.Size = New System.Drawing.Size(38, 38)
        Me.MAPIMessages1.TabIndex = 1
        '
        'fx31Mail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.MAPIMessages1)
        Me.Controls.Add(Me.MAPISession1)
        Me.Name = "fx31Mail"
        Me.Text = "Preparazione Mail"
        CType(Me.MAPISession1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MAPIMessages1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MAPISession1 As AxMSMAPI.AxMAPISession
    Friend WithEvents MAPIMessages1 As AxMSMAPI.AxMAPIMessages
End Class
