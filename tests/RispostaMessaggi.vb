Imports System.Reflection

' Risponde da sola alle finestre di messaggio (MsgBox) che il codice del programma apre durante una
' prova: Sì, oppure OK; ne tiene il testo. Alla scelta della cartella risponde OK.
Public Class RispostaMessaggi
    Implements IDisposable

    Public ReadOnly Testi As New List(Of String)
    Private WithEvents oTimer As New Timer With {.Interval = 50}

    Public Sub New()
        oTimer.Start()
    End Sub

    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Testi.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim nPulsanti As MessageBoxButtons = CType(f.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
                f.DialogResult = If(nPulsanti = MessageBoxButtons.YesNo Or nPulsanti = MessageBoxButtons.YesNoCancel, DialogResult.Yes, DialogResult.OK)
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                ' finestra di scelta della cartella: OK sulla cartella proposta
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            End If
        Next
    End Sub

    ' senza un window manager Mono non solleva Activated: lo si solleva come farebbe l'attivazione
    Public Shared Sub AttivaMaschera(ByVal f As Form)
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Stop()
        oTimer.Dispose()
    End Sub
End Class
