''' <summary>
''' On load, copies the INI file, database and log paths from valvaNor.Globale into three labels;
''' cmdChiudi closes the form.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.lblIni.Text = valvaNor.Globale.GblFileINI
        Me.lblBaseDati.Text = valvaNor.Globale.gblPathIniDB
        Me.lblLOG.Text = valvaNor.Globale.gblPathIniLOG
    End Sub

    Private Sub cmdChiudi_Click(sender As Object, e As EventArgs) Handles cmdChiudi.Click
        Me.Close()

    End Sub
End Class
