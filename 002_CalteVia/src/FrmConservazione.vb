''' <summary>
''' Fills the year combo from the sales invoice years on load, then shows the chosen year's invoices
''' in the grid; both queries read their rows from the shared Globale.dtAdo.
''' </summary>
Public Class FrmConservazione
    Private Sub FrmConservazione_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbAnno.Items.Clear()

        valvaNor.Globale.sSQL = "SELECT DISTINCT ANNO FROM "
        ' gli anni delle fatture di vendita
        valvaNor.Globale.sSQL &= "FVENDT ORDER BY ANNO"
        valvaNor.Globale.CreaRsAdo(valvaNor.Globale.sSQL, 2, False)
        For Each oRiga As DataRow In valvaNor.Globale.dtAdo.Rows
            cmbAnno.Items.Add(oRiga("ANNO"))
        Next
    End Sub

    ' le fatture dell'anno scelto
    Private Sub cmbAnno_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnno.SelectedIndexChanged
        ' The chosen year fills the ? placeholder as text.
        valvaNor.Globale.CreaRsAdo("SELECT ANNO, NRO_REG, NRO_DOC, DATA_DOC, CLIENTE, MOVIMENTO FROM FVENDT WHERE ANNO = ? ORDER BY NRO_REG", 2, False, CStr(cmbAnno.SelectedItem))
        ' The grid gets its own copy rather than the shared dtAdo.
        DataGridView1.DataSource = valvaNor.Globale.dtAdo.Copy()
    End Sub
End Class
