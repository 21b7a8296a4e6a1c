''' <summary>
''' Lets the user pick one row from a query result. On load it runs the shared query sSQLpass on the
''' database chosen by sTipoDbPass, keeps the table in dtListTab and shows it in a read-only grid.
''' Typing in the search box or clicking a header filters or sorts the rows through FaRicerca.
''' FaRicerca binds the grid to a DataView and reapplies headers, widths and type tags from the
''' shared arrays V1_listdes and V1_listchr. Confirming copies the selected row's cells into
''' V1_listcampi and sets V1_listchr(0) to "OK"; cancelling, or confirming with no row selected,
''' sets "KO". The caller sets sTitolo, sCercaPass and sTipoDbPass before the form loads.
''' </summary>
Public Class frmListTab
    Private dtListTab As New DataTable

    Public sCercaPass As String
    Public sTipoDbPass As Integer 'su quale database
    Public sTitolo As String
    Private bCaricaForm As Boolean
    Private ii As Integer
    Private nlargTab As Long
    Private sTipoSort As String

    Private sColonnaSel As String
    Private sTipoColonnaSel As String
    Private nOldLen As Long

    Private Sub frmListTab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bCaricaForm = True
        Me.Text = ""
        lblTitolo.Text = sTitolo
        txtCerca.Text = sCercaPass
        sSQL = sSQLpass
        ' CByte narrows sTipoDbPass to a Byte, so a value outside 0 to 255 throws here.
        CreaRsAdo(sSQL, CByte(sTipoDbPass), False)

        dtListTab = dtAdo
        dtAdo.Dispose()
        ' sColonnaSel is still empty here, so FaRicerca binds the whole table and sets the column
        ' widths that the loop below adds up.
        FaRicerca()
        ii = 0
        nlargTab = 0
        ' The loop stops one short of UBound, so the array's last slot is never read as a column.
        ' Each visible column adds its width plus 5: three visible columns of 120 give 375, which
        ' the minimum below raises to 872.
        While ii < UBound(V1_listcampi)
            If DgListTab.Columns(ii).Visible = True Then
                nlargTab = nlargTab + DgListTab.Columns(ii).Width + 5
            End If
            ii = ii + 1
        End While
        If nlargTab < 872 Then
            nlargTab = 872
        End If

        ' The grid's left offset is counted twice, so the grid has the same margin on both sides.
        Me.Width = DgListTab.Left + nlargTab + DgListTab.Left

        Dim scr As Screen = Screen.FromControl(Me)
        If Me.Width > scr.Bounds.Width Then
            Me.Width = scr.Bounds.Width
            Me.Left = 0
        End If
        ' When the form's right edge would run past the screen, it moves to the left edge.
        If Me.Left + Me.Width > scr.Bounds.Width Then
            Me.Left = 0
        End If

        bCaricaForm = False
        sTipoSort = ""
        sColonnaSel = ""
        sTipoColonnaSel = ""
    End Sub

    Private Sub cmdCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerca.Click
        FaRicerca()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'copio campi record selezionato
        If DgListTab.SelectedRows.Count > 0 Then
            V1_listchr(0) = "OK"
            ii = 0
            While ii < UBound(V1_listcampi)
                ' Null cells become a single space, so the caller never receives DBNull.
                V1_listcampi(ii) = IIf(IsDBNull(DgListTab.SelectedRows(0).Cells(ii).Value), " ", DgListTab.SelectedRows(0).Cells(ii).Value)
                ii = ii + 1
            End While
        Else
            V1_listchr(0) = "KO"
        End If
        Me.Close()
    End Sub

    Private Sub DgListTab_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgListTab.CellDoubleClick
        cmdOK_Click(sender, e)
    End Sub

    Private Sub txtCerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCerca.TextChanged
        Dim nLen As Long
        ' Setting the passed text during Load fires this event before the grid has columns; the
        ' flag skips it.
        If bCaricaForm Then Exit Sub
        ' With no column chosen, the search uses a column named DESCRIZIONE, or else the first
        ' column, with that column's type taken from its Tag, as a header click does.
        If sColonnaSel = "" Then
            For Each ocol As DataGridViewColumn In DgListTab.Columns
                If ocol.Name.ToUpper = "DESCRIZIONE" Then
                    sColonnaSel = ocol.Name
                End If
            Next
            If sColonnaSel = "" Then
                sColonnaSel = DgListTab.Columns(0).Name
            End If
            sTipoColonnaSel = DgListTab.Columns(sColonnaSel).Tag
            lblCerca.Text = "Cerca in " & sColonnaSel
        End If

        nLen = Len(txtCerca.Text)
        ' Filtering starts only at four characters: "abc" leaves the grid as it is, and "abcd"
        ' filters. Shortening "abcd" to "abc" keeps the old filter. Emptying the box reruns the
        ' search once, and nOldLen tells a newly cleared box from one that was already empty.
        If nLen > 0 Then
            If nLen > 3 Then
                FaRicerca()
            End If
        Else
            If nOldLen > 0 Then
                FaRicerca()
            End If
        End If
        nOldLen = nLen
    End Sub

    Private Sub DgListTab_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgListTab.ColumnHeaderMouseClick
        ' The direction toggles across all headers, not per column. The first click sorts
        ' ascending, so the first click on a second column then sorts descending.
        If sTipoSort <> "A" Then
            sTipoSort = "A"
        Else
            sTipoSort = "D"
        End If
        DgListTab.Sort(DgListTab.Columns(e.ColumnIndex), IIf(sTipoSort = "A", System.ComponentModel.ListSortDirection.Ascending, System.ComponentModel.ListSortDirection.Descending))
        ' The clicked column also becomes the search column, and its type comes from the Tag set
        ' in FaRicerca.
        sColonnaSel = DgListTab.Columns(e.ColumnIndex).Name
        sTipoColonnaSel = DgListTab.Columns(e.ColumnIndex).Tag
        lblCerca.Text = "Cerca in " & sColonnaSel
    End Sub

    Private Sub cmdEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEsci.Click
        V1_listchr(0) = "KO"
        Me.Close()
    End Sub

    Private Sub FaRicerca()
        Dim dvRicerca As DataView
        If sColonnaSel <> "" Then
            If sTipoColonnaSel = "N" Then
                ' If a numeric column gets non-numeric text, the grid keeps its previous rows. The
                ' number goes into the filter with a point, as Str writes it: 2,5 becomes 2.5.
                If IsNumeric(txtCerca.Text) Then
                    ' Until a header is clicked, sTipoSort is empty, so the view orders by the
                    ' search column descending.
                    dvRicerca = New DataView(dtListTab, sColonnaSel & " = " & Str(CDec(txtCerca.Text)), IIf(sTipoSort = "A", sColonnaSel & " Asc", sColonnaSel & " Desc"), DataViewRowState.CurrentRows)
                    DgListTab.DataSource = dvRicerca
                End If
            Else
                ' Single quotes are doubled so the typed text cannot end the LIKE literal early, and
                ' *, %, [ and ] go in brackets so they are searched as text.
                dvRicerca = New DataView(dtListTab, sColonnaSel & " LIKE '" & sGblChrLike & T2Filtro(txtCerca.Text) & sGblChrLike & "' ", IIf(sTipoSort = "A", sColonnaSel & " Asc", sColonnaSel & " Desc"), DataViewRowState.CurrentRows)
                DgListTab.DataSource = dvRicerca
            End If
        Else
            DgListTab.DataSource = dtListTab
        End If

        ' These column settings are applied after every binding, whichever branch above ran.
        For Each ocol As DataGridViewColumn In DgListTab.Columns
            ocol.ReadOnly = True
        Next

        ii = 0
        While ii < UBound(V1_listcampi)
            DgListTab.Columns(ii).HeaderText = V1_listdes(ii)
            'anche con 3 byte per la maschera: c'è anche la larghezza
            DgListTab.Columns(ii).Tag = Mid(V1_listchr(ii), 3, 1)
            ' Each V1_listchr entry starts with a two-digit width, and "00" hides the column. For
            ' example, "10N" gives 120 pixels and the Tag "N", which FaRicerca treats as numeric.
            If Mid(V1_listchr(ii), 1, 2) = "00" Then
                DgListTab.Columns(ii).Visible = False
            Else
                DgListTab.Columns(ii).Width = CInt(Val(Mid(V1_listchr(ii), 1, 2)) * 12)
            End If
            ii = ii + 1
        End While
    End Sub
End Class
