' Compares, for one customer, the quantities delivered on delivery notes with those invoiced,
' showing what is still open and its value at last cost. Loading fills parallel code and name
' arrays and the customer combo, and picking a customer sets nCliente, which each recalculation
' reads. Recalculation runs three grouped queries through the shared valvaNor.Globale.dtAdo table,
' copies the first into dtVen, merges the other two into it by MARCA and ARTICOLO, then binds
' dtVen to the grid. The Excel button copies the grid as tab-separated text to the clipboard and
' pastes it into a new workbook.
Imports valvaNor.Globale
Public Class FrmVerificaConsegnato
    Dim sSQL As String
    Dim nCliente As Integer
    ''' <summary>
    ''' vCliCod and vCliRsoc are parallel arrays: index n holds the code and name of the nth
    ''' customer in name order, which is also the combo item index.
    ''' </summary>
    Dim vCliCod() As Integer
    Dim vCliRsoc() As String
    ''' <summary>
    ''' dtVen holds one row per article with the delivered quantity plus computed columns, and is
    ''' replaced by each recalculation.
    ''' </summary>
    Dim dtVen As New DataTable("grid")
    Dim dtFatt As New DataTable("grid")

    Private Sub FrmVerificaConsegnato_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CaricaClienti()

        'imposto date
        Me.txtDataDa.Format = DateTimePickerFormat.Custom
        Me.txtDataDa.CustomFormat = " "
        Me.txtDataA.Format = DateTimePickerFormat.Short
        Me.txtDataA.Value = Now

    End Sub
    Sub CaricaClienti()
        Dim i As Integer = 0
        'CARICO COMBO CLIENTE
        sSQL = "SELECT CLIENTE , RAG_SOC1 FROM ANAG_CLI "
        sSQL = sSQL & " WHERE OBSOLETO = 0 "
        sSQL = sSQL & " ORDER BY RAG_SOC1 "

        valvaNor.Globale.CreaRsAdo(sSQL, 2, False)

        'carico array locale corrrispondenza codice - RagSoc per ricerca veloce
        i = 0
        While i < valvaNor.Globale.dtAdo.Rows.Count
            ' Sizing to i + 1 keeps one spare slot past the last row, so UBound ends equal to the
            ' row count: with 3 customers the last ReDim is (3), UBound is 3 and the combo loop
            ' adds items 0 to 2.
            ReDim Preserve vCliCod(i + 1)
            ReDim Preserve vCliRsoc(i + 1)

            vCliCod(i) = valvaNor.Globale.dtAdo.Rows(i).Item("CLIENTE")
            vCliRsoc(i) = valvaNor.Globale.dtAdo.Rows(i).Item("RAG_SOC1")
            i = i + 1
        End While

        i = 0
        While i < UBound(vCliCod)
            Me.cmbCliente.Items.Add(vCliRsoc(i))
            i = i + 1
        End While

    End Sub

    Private Sub cmdRicalcola_Click(sender As Object, e As EventArgs) Handles cmdRicalcola.Click
        dtVen.Columns.Clear()

        ' Delivered quantity per article summed over all of the customer's notes up to the end
        ' date; the ORDER BY gives the sorted order the merges below depend on.
        sSQL = "SELECT A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS, SUM(A.QTA) as QtaCons "
        sSQL = sSQL & " FROM (BOLLED AS A INNER JOIN BOLLET AS B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG) "
        sSQL = sSQL & " INNER JOIN ARTICOLI AS C ON A.MARCA = C.MARCA AND A.ARTICOLO = C.ARTICOLO AND A.MAGAZ = C.MAGAZZINO "
        sSQL = sSQL & " WHERE B.CLIENTE = " & nCliente
        If Me.txtDataA.Text <> "" Then
            sSQL = sSQL & " AND B.DATA_REG <= " & DtoN(Me.txtDataA.Text)
        End If
        sSQL = sSQL & " GROUP BY A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS "
        sSQL = sSQL & " ORDER BY A.MARCA, A.ARTICOLO "

        valvaNor.Globale.CreaRsAdo(sSQL, 2, False)
        ' Copy detaches the result from the shared dtAdo, which the next CreaRsAdo call refills.
        dtVen = valvaNor.Globale.dtAdo.Copy
        valvaNor.Globale.dtAdo.Dispose()

        ' The three computed columns follow the query's six, so the positional Rows.Add calls
        ' below give MARCA, ARTICOLO, DESC_ART, ULT_COSTOA, UN_MIS, QtaCons, QtaFatt, QtaRes in
        ' that order.
        dtVen.Columns.Add("QtaFatt", Type.GetType("System.Decimal"))
        dtVen.Columns.Add("QtaRes", Type.GetType("System.Decimal"))
        dtVen.Columns.Add("ValoreQtaRes", Type.GetType("System.Decimal"))


        Dim i As Integer = 0
        Dim j As Integer
        Dim FineVen As Boolean
        Dim FineFatt As Boolean
        ' k fixes the delivered row count before any row is appended; it bounds the first merge
        ' and is the divisor shown in the final message.
        Dim k As Integer = dtVen.Rows.Count
        Dim h As Integer = 0
        Dim m As Integer = 0

        'ciclo sulle bollette con quantita consegnate
        'cerco fatture inserite afatti
        sSQL = "SELECT A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS, SUM(A.QTA) AS QtaFatt "
        sSQL = sSQL & " FROM (FVENDD AS A INNER JOIN FVENDT AS B ON A.ANNO = B.ANNO AND A.NRO_INT = B.NRO_INT) "
        sSQL = sSQL & " INNER JOIN ARTICOLI AS C ON A.MARCA = C.MARCA AND A.ARTICOLO = C.ARTICOLO AND A.MAGAZ = C.MAGAZZINO "
        sSQL = sSQL & " WHERE B.CLIENTE = " & nCliente
        sSQL = sSQL & " AND MID(B.MOVIMENTO, 1, 2)  = " & T2DB("VF")
        If Me.txtDataA.Text <> "" Then
            sSQL = sSQL & " AND B.DATA_REG <= " & DtoN(Me.txtDataA.Text)
        End If
        sSQL = sSQL & " GROUP BY A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS "
        sSQL = sSQL & " ORDER BY A.MARCA, A.ARTICOLO "

        valvaNor.Globale.CreaRsAdo(sSQL, 2, False)

        'ciclo sulla bollette
        i = 0
        j = 0
        FineVen = False
        FineFatt = False
        h = 0
        m = 0
        ' This is a merge over two sorted lists. It runs until both are used up, over the delivered
        ' rows only (the k read before any "* " row is appended): those that no invoice reaches
        ' keep their whole delivered quantity, and invoices left after the last delivered row are
        ' appended like those between them.
        While Not (FineVen And FineFatt)
            If i >= k Then FineVen = True
            If j >= valvaNor.Globale.dtAdo.Rows.Count Then FineFatt = True
            If FineVen And FineFatt Then
                ' both lists used up: the loop ends
            ElseIf FineFatt Then
                ' No invoices left, so this delivered row is wholly open.
                dtVen.Rows(i)("QtaFatt") = 0
                dtVen.Rows(i)("QtaRes") = dbN2N(dtVen, i, "QtaCons")
                i = i + 1
            ElseIf Not FineVen AndAlso (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO"))) Then
                ' Same article on both sides: QtaRes is delivered minus invoiced, e.g. 10
                ' delivered and 7 invoiced leave 3.
                dtVen.Rows(i)("QtaFatt") = dbN2N(valvaNor.Globale.dtAdo, j, "QtaFatt")
                dtVen.Rows(i)("QtaRes") = dbN2N(dtVen, i, "QtaCons") - dbN2N(valvaNor.Globale.dtAdo, j, "QtaFatt")
                i = i + 1
                j = j + 1
            ElseIf Not FineVen AndAlso (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) < Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO")) _
            Or Trim(DBT2T(dtVen, i, "MARCA")) < Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"))) Then
                ' The delivered key sorts first, by MARCA and then ARTICOLO on trimmed text, so no
                ' invoice reaches this article and the whole delivered quantity stays open.
                dtVen.Rows(i)("QtaFatt") = 0
                dtVen.Rows(i)("QtaRes") = dbN2N(dtVen, i, "QtaCons")
                i = i + 1
            ElseIf FineVen OrElse (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) > Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO")) _
            Or Trim(DBT2T(dtVen, i, "MARCA")) > Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"))) Then
                ' The invoice key sorts first, or deliveries are used up: the invoiced article had
                ' nothing delivered and is appended with a "* " prefix, QtaCons 0 and QtaRes 0; m
                ' counts these rows.
                m = m + 1
                dtVen.Rows.Add(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"), DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO"), "* " & DBT2T(valvaNor.Globale.dtAdo, j, "DESC_ART"), DBT2T(valvaNor.Globale.dtAdo, j, "ULT_COSTOA"), DBT2T(valvaNor.Globale.dtAdo, j, "UN_MIS"), 0, dbN2N(valvaNor.Globale.dtAdo, j, "QtaFatt"), 0)
                j = j + 1
            End If
        End While

        valvaNor.Globale.dtAdo.Dispose()

        sSQL = "SELECT A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS, SUM(A.QTA) AS QtaFatt "
        sSQL = sSQL & " FROM (FVENDD AS A INNER JOIN FVENDT AS B ON A.ANNO = B.ANNO AND A.NRO_INT = B.NRO_INT) "
        sSQL = sSQL & " INNER JOIN ARTICOLI AS C ON A.MARCA = C.MARCA AND A.ARTICOLO = C.ARTICOLO AND A.MAGAZ = C.MAGAZZINO "
        sSQL = sSQL & " WHERE B.CLIENTE = " & nCliente
        ' Second pass with movements starting with VT, whose quantities are subtracted from the
        ' invoiced quantity.
        sSQL = sSQL & " AND MID(B.MOVIMENTO, 1, 2)  = " & T2DB("VT")
        If Me.txtDataA.Text <> "" Then
            sSQL = sSQL & " AND B.DATA_REG <= " & DtoN(Me.txtDataA.Text)
        End If
        sSQL = sSQL & " GROUP BY A.MARCA, A.ARTICOLO, C.DESC_ART, C.ULT_COSTOA, A.UN_MIS "
        sSQL = sSQL & " ORDER BY A.MARCA, A.ARTICOLO "

        valvaNor.Globale.CreaRsAdo(sSQL, 2, False)
        i = 0
        j = 0
        FineVen = False
        FineFatt = False
        m = 0
        ' As above, until both lists are used up: credits left after the last row are appended
        ' like those between rows.
        While Not (FineVen And FineFatt)
            ' Unlike the first pass, the bound is read on every pass, so rows appended above and
            ' in this loop are walked too.
            If i >= dtVen.Rows.Count Then FineVen = True
            If j >= valvaNor.Globale.dtAdo.Rows.Count Then FineFatt = True
            If FineVen And FineFatt Then
                ' both lists used up: the loop ends
            ElseIf FineFatt Then
                ' Rows after the last credit keep the values set by the first pass.
                i = i + 1

            ElseIf Not FineVen AndAlso (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO"))) Then
                ' QtaFatt is reduced before QtaRes is recomputed from it: 7 invoiced less a credit
                ' of 2 gives 5, and with 10 delivered QtaRes becomes 5.
                dtVen.Rows(i)("QtaFatt") = dbN2N(dtVen, i, "QtaFatt") - dbN2N(valvaNor.Globale.dtAdo, j, "QtaFatt")
                dtVen.Rows(i)("QtaRes") = dbN2N(dtVen, i, "QtaCons") - dbN2N(dtVen, i, "QtaFatt")
                i = i + 1
                j = j + 1
            ElseIf Not FineVen AndAlso (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) < Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO")) _
            Or Trim(DBT2T(dtVen, i, "MARCA")) < Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"))) Then
                i = i + 1
            ElseIf FineVen OrElse (Trim(DBT2T(dtVen, i, "MARCA")) = Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA")) And Trim(DBT2T(dtVen, i, "ARTICOLO")) > Trim(DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO")) _
            Or Trim(DBT2T(dtVen, i, "MARCA")) > Trim(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"))) Then
                m = m + 1
                ' A credit with no matching row is appended with a "** " prefix and negated, so a
                ' credit of 2 shows QtaFatt -2 with QtaCons and QtaRes at 0.
                dtVen.Rows.Add(DBT2T(valvaNor.Globale.dtAdo, j, "MARCA"), DBT2T(valvaNor.Globale.dtAdo, j, "ARTICOLO"), "** " & DBT2T(valvaNor.Globale.dtAdo, j, "DESC_ART"), DBT2T(valvaNor.Globale.dtAdo, j, "ULT_COSTOA"), DBT2T(valvaNor.Globale.dtAdo, j, "UN_MIS"), 0, dbN2N(valvaNor.Globale.dtAdo, j, "QtaFatt") * -1, 0)
                j = j + 1
            End If
        End While

        If i < dtVen.Rows.Count AndAlso dbN2N(dtVen, i, "QtaRes") < 0 Then h = h + 1
        i = 0
        h = 0
        Dim nTot As Decimal
        nTot = 0
        While i < dtVen.Rows.Count
            ' Rows with negative open quantity are only counted in h and get no value; others are
            ' valued at last cost, e.g. QtaRes 3 at ULT_COSTOA 1.50 gives 4.50, and rows with
            ' QtaRes 0 add nothing.
            If dbN2N(dtVen, i, "QtaRes") < 0 Then
                h = h + 1
            Else
                dtVen.Rows(i)("ValoreQtaRes") = dbN2N(dtVen, i, "QtaRes") * dbN2N(dtVen, i, "ULT_COSTOA")
            End If
            nTot = nTot + dbN2N(dtVen, i, "ValoreQtaRes")
            i = i + 1
        End While

        ' The running sum of every row's value is shown as the total.
        txtTotValore.Text = N2TP(nTot, 2)

        dgVen.DataSource = dtVen
        ' Reports how many rows ended negative against k, the delivered row count taken before any
        ' row was appended.
        MsgBox("negativi " & h.ToString & " su " & k.ToString)
    End Sub

    Private Sub cmbCliente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCliente.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor

        ' Combo items were added in array order, so SelectedIndex indexes vCliCod directly; until
        ' a customer is picked nCliente stays 0.
        If Me.cmbCliente.SelectedItem.ToString.Trim <> "" Then
            nCliente = vCliCod(cmbCliente.SelectedIndex)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdEsci_Click(sender As Object, e As EventArgs) Handles cmdEsci.Click
        Me.Close()
    End Sub

    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click

        CopyDataGridViewToClipboard(dgVen)
        Dim objApplication As Object
        ' Excel is started late-bound through COM, so it must be installed; the paste takes the
        ' text placed on the clipboard by the line above.
        objApplication = CreateObject("Excel.Application")
        objApplication.Workbooks.Add.ActiveSheet.Paste()
        objApplication.Visible = True
    End Sub


    Private Sub CopyDataGridViewToClipboard(ByRef dgv As DataGridView)
        Dim stCol As String = ""
        Dim stRow As String = ""
        ' The visible columns in display order (Mono does not implement GetFirstColumn/GetNextColumn).
        Dim vColonne As List(Of DataGridViewColumn) = dgv.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()

        ' This needs at least one visible column, because the last tab is cut below.
        For Each col As DataGridViewColumn In vColonne
            stCol &= col.HeaderText + vbTab
        Next

        ' Elimino l'ultimo tab
        stCol = stCol.Substring(0, stCol.Length - 1)

        ' rimetto il C/R
        stCol &= System.Environment.NewLine

        Dim row As DataGridViewRow
        ' stRow keeps growing across all rows.
        For Each row In dgv.Rows
            ' resetto ad ogni riga
            For Each col As DataGridViewColumn In vColonne
                ' col.Index is the cell's position in the row, while vColonne supplies display
                ' order, so reordered columns are written as shown; an empty cell still gets its
                ' tab, keeping fields aligned.
                Dim objValue As Object = row.Cells(col.Index).Value
                If objValue IsNot Nothing Then
                    stRow &= objValue.ToString
                End If
                stRow &= vbTab
            Next
            ' Drops the trailing tab so each line has one field per visible column.
            stRow = stRow.Substring(0, stRow.Length - 1)
            ' metto il C/R 
            stRow &= System.Environment.NewLine
        Next

        ' Estendo l'ultima riga
        stCol &= stRow

        Dim dataObj As DataObject = New DataObject()
        dataObj.SetText(stCol)
        ' Tabs and newlines in plain text let Excel split the paste into cells; True keeps the
        ' data on the clipboard after the application exits.
        Windows.Forms.Clipboard.SetDataObject(dataObj, True)

    End Sub
End Class
