''' <summary>
''' Lets the user pick a brand from the non-obsolete rows of TAB_MARCHE or a producer from
''' PRODUTTORI, chosen by two check boxes of which exactly one stays checked. cmdCerca_Click queries
''' the database through CreaRsAdo, takes the result from dtAdo into dtMarche and binds it to the
''' grid. Typing then narrows the loaded rows locally with a DataView. OK or a double-click returns
''' the chosen code and description in gblMarcaSel and gblDescMarcaSel. Setting sDescMarcaPass
''' before the form loads seeds the first search.
''' </summary>
Public Class frmListMarche

  Dim dtMarche As New DataTable
  Public sDescMarcaPass As String

  Dim bCaricaForm As Boolean

  Private Sub frmListMarche_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Keeps txtCerca_TextChanged from filtering while the passed text is set, since the full query
    ' runs right after.
    bCaricaForm = True
    txtCerca.Text = sDescMarcaPass
    cmdCerca_Click(sender, e)
    bCaricaForm = False
  End Sub

  Private Sub ChkInt_CheckedChanged(sender As Object, e As EventArgs) Handles ChkInt.CheckedChanged
    If ChkInt.Checked = True Then
      chkMet.Checked = False
      cmdCerca_Click(sender, e)
    Else
      ' Unchecking the only checked box checks it again, so one source is always active.
      If chkMet.Checked = False Then
        ChkInt.Checked = True
      End If
    End If
  End Sub

  Private Sub chkMet_CheckedChanged(sender As Object, e As EventArgs) Handles chkMet.CheckedChanged
    If chkMet.Checked = True Then
      ChkInt.Checked = False
      cmdCerca_Click(sender, e)
    Else
      If ChkInt.Checked = False Then
        chkMet.Checked = True
      End If
    End If
  End Sub

  Private Sub cmdEsci_Click(sender As Object, e As EventArgs) Handles cmdEsci.Click
    gblMarcaSel = ""
    gblDescMarcaSel = ""
    Me.Close()
  End Sub


  Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
    gblMarcaSel = ""
    gblDescMarcaSel = ""
    'SE E' STATA PREMUTA UNA RIGA SELEZIONO LA MARCA PER IL PASSAGGIO IN MAGAZZINO
    For Each oRow As DataGridViewRow In DgMarche.SelectedRows
      gblMarcaSel = oRow.Cells(0).Value
      gblDescMarcaSel = oRow.Cells(1).Value
    Next
    Me.Close()
  End Sub

  Private Sub cmdCerca_Click(sender As Object, e As EventArgs) Handles cmdCerca.Click
    If ChkInt.Checked = True Then
      sSQL = "SELECT CODICE, DESCRIZIONE FROM TAB_MARCHE WHERE OBSOLETO = 0 "
      If Trim$(txtCerca.Text) <> "" Then
        ' Matches the text anywhere in code or description, with sGblChrLike on both sides.
        sSQL = sSQL & " AND (CODICE LIKE " & T2DB(sGblChrLike & txtCerca.Text & sGblChrLike)
        sSQL = sSQL & " OR DESCRIZIONE LIKE " & T2DB(sGblChrLike & txtCerca.Text & sGblChrLike) & ")"
      End If
      sSQL = sSQL & " ORDER BY DESCRIZIONE"
      CreaRsAdo(sSQL, 2, False)
    Else
      sSQL = "SELECT SIGLA, DESC_PRODUTTORE FROM PRODUTTORI WHERE 1 = 1 "
      If Trim$(txtCerca.Text) <> "" Then
        sSQL = sSQL & " AND (SIGLA LIKE " & T2DB(sGblChrLike & txtCerca.Text & sGblChrLike)
        sSQL = sSQL & " OR DESC_PRODUTTORE LIKE " & T2DB(sGblChrLike & txtCerca.Text & sGblChrLike) & ")"
      End If
      sSQL = sSQL & " ORDER BY DESC_PRODUTTORE"
      CreaRsAdo(sSQL, 4, False)
    End If

    dtMarche = dtAdo
    dtAdo.Dispose()

    DgMarche.DataSource = dtMarche
    For Each oCol As DataGridViewColumn In DgMarche.Columns
      oCol.ReadOnly = True
    Next
    DgMarche.AutoResizeColumns()
  End Sub

  Private Sub DgMarche_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgMarche.CellDoubleClick
    cmdOK_Click(sender, e)

  End Sub

  Private Sub txtCerca_TextChanged(sender As Object, e As EventArgs) Handles txtCerca.TextChanged

    ' Filters only the rows from the last query, without going back to the database.
    If bCaricaForm = False Then
      'FILTRA IL DATAGRID
      Dim dv As New DataView(dtMarche)
      ' Quotes are doubled for the RowFilter string literal, and *, %, [ and ] go in brackets so
      ' they are searched as text.
      Dim sFiltro As String = T2Filtro(txtCerca.Text)
      If ChkInt.Checked = True Then
        ' The column names must match the query of the checked source.
        dv.RowFilter = String.Format("CODICE LIKE '%{0}%' OR DESCRIZIONE LIKE '%{0}%'", sFiltro)
      Else
        dv.RowFilter = String.Format("SIGLA LIKE '%{0}%' OR DESC_PRODUTTORE LIKE '%{0}%'", sFiltro)
      End If
      DgMarche.DataSource = dv
    End If


  End Sub
End Class
