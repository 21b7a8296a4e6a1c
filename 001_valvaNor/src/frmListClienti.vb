''' <summary>
''' Lets the user pick a client from ANAG_CLI and hands the choice back through the shared
''' gblClienteSel. On load it copies sRagSocPass into the search box and runs the database query,
''' which matches that text in either name column. Later typing filters the already loaded rows
''' through a DataView and does not query again. bCaricaForm stops that filter from running while
''' Load sets the text. OK, or a double-click, stores the first selected row, and Exit leaves
''' gblClienteSel cleared with Cliente 0.
''' </summary>
Public Class frmListClienti

    Private dtClienti As New DataTable
    Public sRagSocPass As String
    Dim bCaricaForm As Boolean

    Private Sub cmdEsci_Click(sender As Object, e As EventArgs) Handles cmdEsci.Click
        PulisciCli()
        Close()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        PulisciCli() 'siccome è un form passato a MODAL dal form base potrebbe valorizzare ClienteSel...
        For Each row As DataGridViewRow In DgClienti.SelectedRows
            gblClienteSel.Cliente = row.Cells("CLIENTE").Value
            gblClienteSel.RagSoc1 = row.Cells("RAG_SOC1").Value
            ' Only the first selected row is taken, even when several are selected.
            Exit For
        Next

        Close()
    End Sub

    Private Sub cmdCerca_Click(sender As Object, e As EventArgs) Handles cmdCerca.Click

        sSQL = "SELECT CLIENTE, RAG_SOC1, RAG_SOC2, CITTA_LEG, PART_IVA, COD_FISC, COD_ACCISA, PEC FROM ANAG_CLI  "
        sSQL &= " WHERE 1 = 1 "
        If Trim(txtCerca.Text) <> "" Then
            sSQL &= " AND (RAG_SOC1 LIKE " & T2DB(sGblChrLike & Me.txtCerca.Text & sGblChrLike)
            sSQL &= " OR RAG_SOC2 LIKE " & T2DB(sGblChrLike & Me.txtCerca.Text & sGblChrLike) & ")"
        End If
        sSQL &= " ORDER BY RAG_SOC1"
        CreaRsAdo(sSQL, 2, False)
        dtClienti = dtAdo
        dtAdo.Dispose()

        Me.DgClienti.DataSource = dtClienti

        For Each column As DataGridViewColumn In DgClienti.Columns
            column.ReadOnly = True
        Next

        DgClienti.AutoResizeColumns()

    End Sub

    Private Sub DgClienti_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DgClienti.CellDoubleClick
        Call cmdOK_Click(sender, e)
    End Sub

    Private Sub txtCerca_TextChanged(sender As Object, e As EventArgs) Handles txtCerca.TextChanged

        ' Setting txtCerca.Text in Load raises this event, and the query has already applied the
        ' same text, so filtering here would be redundant.
        If bCaricaForm = True Then Exit Sub

        Dim dv As DataView = New DataView(dtClienti)
        ' Filters the rows already loaded, without querying again; quotes are doubled, so l'arte
        ' becomes l''arte, and *, %, [ and ] go in brackets, so 50% is searched as text.
        dv.RowFilter = String.Format("RAG_SOC1 LIKE '%{0}%' OR RAG_SOC2 LIKE '%{0}%'", T2Filtro(Me.txtCerca.Text))
        ' The filter only sees rows from the last query, so after Load with sRagSocPass set,
        ' clearing the box cannot show clients that query excluded until Cerca runs again.
        DgClienti.DataSource = dv
    End Sub

    Sub PulisciCli()
        'svuota l'oggetto ClienteSel (può servire anche dopo, a livello di classe)
        gblClienteSel.Cliente = 0
        gblClienteSel.RagSoc1 = ""
        gblClienteSel.RagSoc2 = ""
        gblClienteSel.PartIva = ""
        gblClienteSel.CodFisc = ""
        gblClienteSel.CodUnivoco = ""
        gblClienteSel.CondPag = ""
    End Sub

    Private Sub frmListClienti_Load(sender As Object, e As EventArgs) Handles Me.Load
        bCaricaForm = True
        Me.txtCerca.Text = sRagSocPass
        ' The flag must stay True until this query finishes, or the filter would run on the old,
        ' empty table.
        Call cmdCerca_Click(sender, e)
        bCaricaForm = False
    End Sub
End Class
