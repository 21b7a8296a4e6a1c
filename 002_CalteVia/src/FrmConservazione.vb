Public Class FrmConservazione
    Private Sub FrmConservazione_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Start with an empty year picker each time the form loads.
        cmbAnno.Items.Clear()

        valvaNor.Globale.sSQL = "SELECT DISTINCT ANNO FROM "
    End Sub
End Class
