Imports valvaNor
Public Class FrmListTab
    Dim dtlisttab As DataTable
    Private Sub FrmListTab_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The query text arrives in sGblCommarea, which is cleared before running it so an
        ' unchanged value is never read back as a selection.
        sSQL = sGblCommarea
        Me.Cursor = Cursors.WaitCursor
        sGblCommarea = ""
        CreaRsAdo(sSQL, 2, False)
        dtlisttab = dtAdo
        dtAdo.Dispose()

        DgListTab.DataSource = dtlisttab

        For Each dg As DataGridViewColumn In DgListTab.Columns
            dg.ReadOnly = True
        Next
        DgListTab.AutoResizeColumns()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A double-click confirms the selection exactly as the OK button does.
    ''' </summary>
    Private Sub DgListTab_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgListTab.CellDoubleClick
        cmdOK_Click(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        Dim testo As String = ""
        For Each c As Char In TextBox1.Text
            ' Brackets, asterisks and percent signs are wrapped in brackets so they match
            ' literally, and quotes are doubled to keep the filter valid; for example 50%'s
            ' becomes 50[%]''s.
            If c = "["c OrElse c = "]"c OrElse c = "*"c OrElse c = "%"c Then
                testo &= "[" & c & "]"
            ElseIf c = "'"c Then
                testo &= "''"
            Else
                testo &= c
            End If
        Next
        ' A fresh view over the full table on every keystroke keeps filters from stacking.
        Dim filter As New DataView(dtlisttab)
        filter.RowFilter = String.Format("MARCA LIKE '%{0}%' OR DESCRIZIONE LIKE '%{0}%' OR ARTICOLO LIKE '%{0}%' OR DESC_ART LIKE '%{0}%' ", testo)
        DgListTab.DataSource = filter
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        sGblCommarea = ""
        ' Each cell of every selected row is appended with a trailing "|", so callers split by
        ' column count; no selection returns an empty string.
        For Each Riga As DataGridViewRow In DgListTab.SelectedRows
            For Each Colonne As DataGridViewColumn In DgListTab.Columns
                sGblCommarea = sGblCommarea & Riga.Cells(Colonne.Index).Value & "|"
            Next
        Next
        dtlisttab.Dispose()
        Me.Close()
    End Sub

    Private Sub cmdEsci_Click(sender As Object, e As EventArgs) Handles cmdEsci.Click
        ' Cancelling returns an empty result, the same as confirming with no row selected.
        sGblCommarea = ""
        dtlisttab.Dispose()
        Me.Close()
    End Sub
End Class
