' Imports a period's sales for one customer from an XML file, matches each sold article against
' that customer's DDT lines (BOLLED joined to BOLLET) and writes the chosen matches into an
' existing sales invoice. Load splits the shared commarea into a tax id and a file path and calls
' CaricaVenditePeriodo. That method repairs the file's ampersands, loads every RIGA element into
' dtVen, totals the quantities per brand and article, and spreads each total over the customer's
' DDT lines into dtVenR, the table behind dgVen. The o_Rientri_No_comp checkbox switches both the
' queries and the spreading rule, and toggling it or pressing cmdAgg rebuilds everything from the
' file. The user ticks Sel rows; CalcolaTotRigheSel keeps txtTotSel in step, cmdImportFatt
' replaces the invoice's lines with the ticked rows in one transaction and refreshes QTA_VEND on
' each DDT line, and cmdEspFile dumps dtVenR to a pipe-separated text file.
Imports valvaNor.Globale

Public Class frmImpVendite

    ''' <summary>
    ''' Tax id taken from the commarea; kept in a field so cmdAgg and the checkbox handler can
    ''' reload without reparsing.
    ''' </summary>
    Private sPivaCli As String
    ''' <summary>
    ''' Path of the XML sales file; ReplaceSpecialChars rewrites this file in place on every reload.
    ''' </summary>
    Private sNomeFile As String
    ''' <summary>
    ''' Result table bound to dgVen, one row per match between an article total and a DDT line;
    ''' cmdImportFatt, cmdEspFile and CalcolaTotRigheSel all read it.
    ''' </summary>
    Private dtVenR As New DataTable("grid")
    ''' <summary>
    ''' Raw sales rows, one per RIGA element of the file, in file order.
    ''' </summary>
    Private dtVen As New DataTable("grid")
    ''' <summary>
    ''' Class-level counter used as a loop variable by several methods; in cmdImportFatt it is also
    ''' the RIGA number given to each inserted invoice line.
    ''' </summary>
    Private jj As Integer
    ''' <summary>
    ''' Class-level row index; every method that uses it sets it at the start of its own For loop.
    ''' </summary>
    Private ii As Integer
    ''' <summary>
    ''' Customer code found in ANAG_CLI, or 0 when no customer matches; it filters every DDT query
    ''' and is written to FVENDD.CLIENTE.
    ''' </summary>
    Private nCliente As Integer
    ''' <summary>
    ''' Company name read together with nCliente; empty when no customer is found.
    ''' </summary>
    Private sRagSoc1 As String

    Private Sub frmImpVendite_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim vDati(-1) As String
        ' The commarea must hold at least two "|"-separated fields, tax id then file path; with
        ' fewer, reading vDati(1) throws IndexOutOfRangeException.
        vDati = sGblCommarea.Split("|"c)
        sPivaCli = vDati(0)
        sNomeFile = vDati(1)
        '
        Call CaricaVenditePeriodo(sPivaCli, sNomeFile)
    End Sub
    ''' <summary>
    ''' Rebuilds dtVen and dtVenR from scratch, binds dtVenR to dgVen, colours the rows and shows
    ''' the selected total. The o_Rientri_No_comp setting is read while the queries are built, so a
    ''' toggle only takes effect through a new call.
    ''' </summary>
    Public Sub CaricaVenditePeriodo(ByVal spPivaCli As String, ByVal spFile As String)
        Dim ws1Xml As New Xml.XmlDocument
        '
        sSQL = "SELECT CLIENTE, RAG_SOC1 FROM ANAG_CLI "
        ' The lookup column depends on length: a 16-character code is looked up in COD_FISC, an
        ' 11-character value in PART_IVA. When several customers match, only the first row
        ' returned is used.
        If spPivaCli.Length > 11 Then
            sSQL = sSQL & " WHERE COD_FISC = " & T2DB(spPivaCli)
        Else
            sSQL = sSQL & " WHERE PART_IVA = " & T2DB(spPivaCli)
        End If
        ' CreaRsAdo leaves its rows in the shared dtAdo table, which later queries refill, so the
        ' values are copied into fields before the next call.
        Call CreaRsAdo(sSQL, 2, False)
        If dtAdo.Rows.Count > 0 Then
            nCliente = dbN2N(dtAdo, 0, "CLIENTE")
            sRagSoc1 = DBT2T(dtAdo, 0, "RAG_SOC1")
        Else
            ' A missing customer does not stop the load; the DDT queries then filter on CLIENTE =
            ' 0.
            nCliente = 0
            sRagSoc1 = ""
        End If
        dtAdo.Dispose()
        Dim xXpath As Xml.XmlNodeList

        Dim xdrTrovatoConto As Boolean
        Dim xdrStato As String
        '
        Dim xdbAnno As String
        Dim xdbUnMis As String
        Dim xdbQta As Decimal
        Dim xdbNDec As String
        '
        Dim xdbNumReg As Integer
        Dim xdbIdRiga As Integer

        Dim xDispo As Decimal
        Dim xPrezzo As Decimal
        Dim xSconto As Decimal
        Dim xSconto2 As Decimal
        Dim xSconto3 As Decimal
        Dim xPrSconto As Decimal
        Dim xCodIva As String
        '
        Dim xStato As Boolean
        Dim xTrovato As String
        Dim xQtaVend As Decimal
        Dim xNetto As Decimal
        Dim xTotSel As Decimal
        '
        dtVen.Rows.Clear()
        dtVen.Columns.Clear()
        dtVen.Columns.Add("Data", Type.GetType("System.String"))
        dtVen.Columns.Add("Marca", Type.GetType("System.String"))
        dtVen.Columns.Add("DescMarca", Type.GetType("System.String"))
        dtVen.Columns.Add("Articolo", Type.GetType("System.String"))
        dtVen.Columns.Add("DescArticolo", Type.GetType("System.String"))
        dtVen.Columns.Add("UnMis", Type.GetType("System.String"))
        dtVen.Columns.Add("Qta", Type.GetType("System.Decimal"))

        ' The file is rewritten before it is parsed, on every reload. A second pass leaves it
        ' unchanged because an existing "&amp;" is kept.
        Call ReplaceSpecialChars(spFile)
        ' Opened read-only; a missing file throws here, before the Try, so nothing needs closing.
        Dim stream As New System.IO.FileStream(spFile, System.IO.FileMode.Open, IO.FileAccess.Read)
        '
        ' the file is closed once read, also when it is not valid XML
        Try
            ws1Xml.Load(stream)
        Finally
            stream.Close()
        End Try
        Dim xXvw As Xml.XmlNode = ws1Xml.Item("dataroot")
        ' GetElementsByTagName collects RIGA elements at any depth, in document order.
        xXpath = ws1Xml.GetElementsByTagName("RIGA")
        Dim xXrc As Xml.XmlNode
        Dim dataStr As String
        Dim marcaStr As String
        Dim descMarcaStr As String
        Dim articoloStr As String
        Dim descArticoloStr As String
        Dim unmisStr As String
        Dim qtaStr As Decimal
        '
        For Each xXrc In xXpath
            ' Each RIGA needs all seven child elements. XmlNode.Item returns Nothing for a missing
            ' one, and reading its InnerText then throws NullReferenceException, which ends the
            ' load.
            dataStr = xXrc.Item("DATA").InnerText
            marcaStr = xXrc.Item("MARCA").InnerText
            descMarcaStr = xXrc.Item("DESCMARCA").InnerText
            articoloStr = xXrc.Item("ARTICOLO").InnerText
            descArticoloStr = xXrc.Item("DESCARTICOLO").InnerText
            unmisStr = xXrc.Item("UNMIS").InnerText
            ' The sign of QTA is kept; negative quantities are the only rows that survive the
            ' final pass in checked mode.
            qtaStr = TP2N(xXrc.Item("QTA").InnerText, 2)
            dtVen.Rows.Add(dataStr, marcaStr, descMarcaStr, articoloStr, descArticoloStr, unmisStr, qtaStr)
        Next
        ' Column order matters: every Rows.Add below passes its values by position as Sel, Stato,
        ' the six sale fields, the DDT key and unit, QtaDDT, price, three discounts, PrSconDDT,
        ' NettoVEND and CodIvaDDT.
        dtVenR.Rows.Clear()
        dtVenR.Columns.Clear()
        dtVenR.Columns.Add("Sel", Type.GetType("System.Boolean"))
        dtVenR.Columns.Add("Stato", Type.GetType("System.String"))
        dtVenR.Columns.Add("Marca", Type.GetType("System.String"))
        dtVenR.Columns.Add("DescMarca", Type.GetType("System.String"))
        dtVenR.Columns.Add("Articolo", Type.GetType("System.String"))
        dtVenR.Columns.Add("DescArticolo", Type.GetType("System.String"))
        dtVenR.Columns.Add("UnMis", Type.GetType("System.String"))
        dtVenR.Columns.Add("Qta", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("AnnoDDT", Type.GetType("System.String"))
        dtVenR.Columns.Add("NroRegDDT", Type.GetType("System.Int32"))
        dtVenR.Columns.Add("IdRigaDDT", Type.GetType("System.Int32"))
        dtVenR.Columns.Add("UnMisDDT", Type.GetType("System.String"))
        dtVenR.Columns.Add("QtaDDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("PrezzoDDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("Sc1DDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("Sc2DDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("Sc3DDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("PrSconDDT", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("NettoVEND", Type.GetType("System.Decimal"))
        dtVenR.Columns.Add("CodIvaDDT", Type.GetType("System.String"))
        '
        Dim vRic() As DataRow
        Dim xMarca As String = ""
        Dim xDescMarca As String = ""
        Dim xArticolo As String = ""
        Dim xDescArticolo As String = ""
        Dim xUnMis As String = ""
        Dim xQta As Decimal = 0
        ' An empty filter returns every row, sorted by Marca then Articolo, so rows of the same
        ' article are adjacent; the grouping loop depends on that.
        vRic = dtVen.Select("", "Marca,Articolo")
        ' Seeding the group from the first row stops the loop from flushing anything at index 0.
        ' With an empty file vRic is empty, the loop is skipped, xArticolo stays "" and dtVenR
        ' ends up empty.
        If vRic.Length > 0 Then
            xMarca = vRic(0).Item("Marca").ToString
            xDescMarca = vRic(0).Item("DescMarca").ToString
            xArticolo = vRic(0).Item("Articolo").ToString
            xDescArticolo = vRic(0).Item("DescArticolo").ToString
            xUnMis = vRic(0).Item("UnMis").ToString
            xQta = 0
        End If
        ' Control-break loop: when the key changes, the previous group's total xQta is allocated
        ' to DDT lines, then the group switches to the current row. Example: rows (M1,A1,3),
        ' (M1,A1,2), (M1,A2,4) allocate a total of 5 for A1 at the third row, and the 4 of A2 is
        ' allocated after the loop.
        For ii = 0 To vRic.Length - 1
            ' Only Marca and Articolo define a group; its descriptions and unit come from its
            ' first row.
            If vRic(ii).Item("Marca").ToString <> xMarca Or vRic(ii).Item("Articolo").ToString <> xArticolo Then
                sSQL = "SELECT A.ANNO, A.NRO_REG, A.IDRIGA, " _
                     & " A.UN_MIS, A.QTA, A.QTA_VEND, A.PREZZO, A.NDEC, A.SCONTO, A.SCONTO2, A.SCONTO3, " _
                     & "A.PREZZO_UNIT_SC, A.NETTO , A.CODIVA "
                sSQL = sSQL & " FROM BOLLED A INNER JOIN BOLLET B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
                sSQL = sSQL & " WHERE A.MARCA = " & T2DB(xMarca)
                sSQL = sSQL & " AND   A.ARTICOLO = " & T2DB(xArticolo)
                sSQL = sSQL & " AND   B.CLIENTE = " & Str(nCliente)
                ' Checked: DDT lines with some quantity already invoiced (QTA_VEND > 0), newest
                ' first. Unchecked: lines still open (QTA_VEND below QTA or NULL), oldest first,
                ' so the oldest open line is filled first.
                If o_Rientri_No_comp.Checked = True Then
                    sSQL = sSQL & " AND   (A.QTA_VEND > 0) "
                    sSQL = sSQL & " ORDER BY A.ANNO DESC, A.NRO_REG DESC, A.IDRIGA "
                Else
                    sSQL = sSQL & " AND   (A.QTA_VEND < A.QTA  OR A.QTA_VEND IS NULL) "
                    sSQL = sSQL & " ORDER BY A.ANNO, A.NRO_REG, A.IDRIGA "
                End If
                '
                Call CreaRsAdo(sSQL, 2, False)
                ' When the mode's query finds nothing, a second query without the QTA_VEND filter
                ' runs into dtAdo2, and its newest line is shown as a single ERR row so the user
                ' can still see which DDT line would be used.
                If dtAdo.Rows.Count = 0 Then
                    sSQL = "SELECT A.ANNO, A.NRO_REG, A.IDRIGA, " _
                         & " A.UN_MIS, A.QTA, A.QTA_VEND, A.PREZZO, A.NDEC, A.SCONTO, A.SCONTO2, A.SCONTO3, " _
                         & "A.PREZZO_UNIT_SC, A.NETTO , A.CODIVA "
                    sSQL = sSQL & " FROM BOLLED A INNER JOIN BOLLET B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
                    sSQL = sSQL & " WHERE A.MARCA = " & T2DB(xMarca)
                    sSQL = sSQL & " AND   A.ARTICOLO = " & T2DB(xArticolo)
                    sSQL = sSQL & " AND   B.CLIENTE = " & Str(nCliente)
                    sSQL = sSQL & " ORDER BY A.ANNO DESC, A.NRO_REG DESC, A.IDRIGA "
                    Call CreaRsAdo2(sSQL, 2)
                    ' The customer has no DDT line for this article at all: one unticked ERR row
                    ' with an empty DDT key and zero amounts.
                    If dtAdo2.Rows.Count = 0 Then
                        xdbAnno = ""
                        xdbNumReg = 0
                        xdbIdRiga = 0
                        xdbUnMis = ""
                        xdbQta = 0
                        xPrSconto = 0
                        xPrezzo = 0
                        xSconto = 0
                        xSconto2 = 0
                        xSconto3 = 0
                        xDispo = 0
                        xNetto = 0
                        xCodIva = 0
                        dtVenR.Rows.Add(False, "ERR", xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                        xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                        xNetto, 0, xCodIva)
                    Else
                        '
                        ' Pronto Anno, Nro Registro e Id Riga del DDT di vendita
                        '
                        iAdo = 0
                        ' Only row 0, the newest DDT line, is used in this fallback.
                        xdbAnno = DBT2T(dtAdo2, iAdo, "ANNO")
                        xdbNumReg = DBT2T(dtAdo2, iAdo, "NRO_REG")
                        xdbIdRiga = DBT2T(dtAdo2, iAdo, "IDRIGA")
                        xdbUnMis = DBT2T(dtAdo2, iAdo, "UN_MIS")
                        xdbQta = dbN2N(dtAdo2, iAdo, "QTA")
                        xDispo = xdbQta
                        xPrezzo = dbN2N(dtAdo2, iAdo, "PREZZO")
                        xdbNDec = DBT2T(dtAdo2, iAdo, "NDEC")
                        xSconto = dbN2N(dtAdo2, iAdo, "SCONTO")
                        xSconto2 = dbN2N(dtAdo2, iAdo, "SCONTO2")
                        xSconto3 = dbN2N(dtAdo2, iAdo, "SCONTO3")
                        ' Discounts cascade, each one applied to the price already discounted:
                        ' price 100 with 10, 5 and 0 gives 90, then 85.5, then 85.5, before Arr is
                        ' applied. So 10 + 5 takes off 14.5%, not 15%.
                        xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                        xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                        xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                        xPrSconto = Arr(xPrSconto, "7", 5)
                        xNetto = dbN2N(dtAdo2, iAdo, "NETTO")
                        xCodIva = DBT2T(dtAdo2, iAdo, "CODIVA")
                        '
                        ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                        If xUnMis <> xdbUnMis Then
                            If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                                xStato = True
                                xTrovato = "ERR"
                            Else
                                xStato = False
                                xTrovato = "ERR"
                            End If
                        Else
                            xStato = True
                            xTrovato = "ERR"
                        End If
                        xdrTrovatoConto = True
                        dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                        xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                        xPrSconto, 0, xCodIva)
                        xQta = 0
                    End If
                Else
                    ' 
                    ' Ciclo ciascun DDT dove è inclusa la merce venduta nel periodo
                    '
                    xdrTrovatoConto = False
                    ' Walks the DDT lines from the first one; each line takes up to its available
                    ' quantity until the group total is used up or the lines run out.
                    iAdo = 0
                    Do While Not xdrTrovatoConto
                        '
                        ' Pronto Anno, Nro Registro e Id Riga del DDT di vendita
                        '
                        xdbAnno = DBT2T(dtAdo, iAdo, "ANNO")
                        xdbNumReg = Val(DBT2T(dtAdo, iAdo, "NRO_REG"))
                        xdbIdRiga = Val(DBT2T(dtAdo, iAdo, "IDRIGA"))
                        xdbUnMis = DBT2T(dtAdo, iAdo, "UN_MIS")
                        xdbQta = dbN2N(dtAdo, iAdo, "QTA")
                        ' Available quantity: checked, the quantity already invoiced; unchecked,
                        ' the open quantity QTA minus QTA_VEND. Example: QTA 6 and QTA_VEND 2
                        ' leave 4 open.
                        If o_Rientri_No_comp.Checked = True Then
                            xQtaVend = dbN2N(dtAdo, iAdo, "QTA_VEND")
                        Else
                            xQtaVend = xdbQta - dbN2N(dtAdo, iAdo, "QTA_VEND")
                        End If
                        xPrezzo = dbN2N(dtAdo, iAdo, "PREZZO")
                        xdbNDec = DBT2T(dtAdo, iAdo, "NDEC")
                        xSconto = dbN2N(dtAdo, iAdo, "SCONTO")
                        xSconto2 = dbN2N(dtAdo, iAdo, "SCONTO2")
                        xSconto3 = dbN2N(dtAdo, iAdo, "SCONTO3")
                        xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                        xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                        xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                        xPrSconto = Arr(xPrSconto, "7", 5)
                        xNetto = dbN2N(dtAdo, iAdo, "NETTO")
                        xCodIva = DBT2T(dtAdo, iAdo, "CODIVA")
                        '
                        ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                        If xUnMis <> xdbUnMis Then
                            If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                                xStato = True
                                xTrovato = ""
                            Else
                                xStato = False
                                xTrovato = "ERR"
                            End If
                        Else
                            xStato = True
                            xTrovato = ""
                        End If
                        '
                        ' Se la quantità che ho da stornare è già minore o
                        ' uguale alla disponibilita' del DDT acquisto
                        ' vado ad importare il resto della quantità venduta
                        '
                        If Val(xQta) <= xQtaVend Then
                            xdrTrovatoConto = True
                            dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                            xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                            xPrSconto, 0, xCodIva)
                            xQta = 0
                        Else
                            dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQtaVend, xdbAnno, _
                            xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                            xPrSconto, 0, xCodIva)
                            ' Checked mode adds instead of subtracting. A negative total such as
                            ' -3 against 5 invoiced already passes the test above, so it becomes
                            ' one row of -3.
                            If o_Rientri_No_comp.Checked = True Then
                                xQta = xQta + xQtaVend
                            Else
                                xQta = xQta - xQtaVend
                            End If
                        End If
                        ' 
                        ' Ultimo deposito, se ho esaurito il DDT ma hoglio ancora da stornare,
                        ' segno l'errore sulla qta del documento di vendita
                        ' e lo esco il forzato
                        '
                        iAdo = iAdo + 1
                        If iAdo > dtAdo.Rows.Count - 1 Then
                            If xQta <> 0 Then
                                ' The index goes back to the last row so that the reads below stay
                                ' in range.
                                iAdo = dtAdo.Rows.Count - 1
                                xdbAnno = DBT2T(dtAdo, iAdo, "ANNO")
                                xdbNumReg = DBT2T(dtAdo, iAdo, "NRO_REG")
                                xdbIdRiga = DBT2T(dtAdo, iAdo, "IDRIGA")
                                xdbUnMis = DBT2T(dtAdo, iAdo, "UN_MIS")
                                xdbQta = dbN2N(dtAdo, iAdo, "QTA")
                                xPrezzo = dbN2N(dtAdo, iAdo, "PREZZO")
                                xdbNDec = DBT2T(dtAdo, iAdo, "NDEC")
                                xSconto = dbN2N(dtAdo, iAdo, "SCONTO")
                                xSconto2 = dbN2N(dtAdo, iAdo, "SCONTO2")
                                xSconto3 = dbN2N(dtAdo, iAdo, "SCONTO3")
                                xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                                xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                                xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                                xPrSconto = Arr(xPrSconto, "7", 5)
                                xNetto = dbN2N(dtAdo, iAdo, "NETTO")
                                xCodIva = DBT2T(dtAdo, iAdo, "CODIVA")
                                '
                                ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                                If xUnMis <> xdbUnMis Then
                                    If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                                        xStato = True
                                        xTrovato = "ERR"
                                    Else
                                        xStato = False
                                        xTrovato = "ERR"
                                    End If
                                Else
                                    xStato = True
                                    xTrovato = "ERR"
                                End If
                                xdrTrovatoConto = True
                                dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                                xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                                xPrSconto, 0, xCodIva)
                                xQta = 0
                            End If
                            ' Running out of lines ends the walk whether or not a remainder row
                            ' was added.
                            xdrTrovatoConto = True
                        End If
                    Loop
                End If
                xQta = 0
                ' The row that changed the key starts the new group; its quantity is added just
                ' below, after the old group has been allocated.
                xMarca = vRic(ii).Item("Marca").ToString
                xDescMarca = vRic(ii).Item("DescMarca").ToString
                xArticolo = vRic(ii).Item("Articolo").ToString
                xDescArticolo = vRic(ii).Item("DescArticolo").ToString
                xUnMis = vRic(ii).Item("UnMis").ToString
                xQta = 0
            End If
            ' Every row, the key-changing one included, adds its quantity to the current group's
            ' running total.
            xQta = xQta + vRic(ii).Item("Qta")
        Next

        ' The last group is still pending after the loop and gets the same allocation. This runs
        ' only when rows were read and the last Articolo is not empty.
        If xArticolo <> "" Then
            sSQL = "SELECT A.ANNO, A.NRO_REG, A.IDRIGA, " _
                 & " A.UN_MIS, A.QTA, A.QTA_VEND, A.PREZZO, A.NDEC, A.SCONTO, A.SCONTO2, A.SCONTO3, " _
                 & "A.PREZZO_UNIT_SC, A.NETTO , A.CODIVA "
            sSQL = sSQL & " FROM BOLLED A INNER JOIN BOLLET B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
            sSQL = sSQL & " WHERE A.MARCA = " & T2DB(xMarca)
            sSQL = sSQL & " AND   A.ARTICOLO = " & T2DB(xArticolo)
            sSQL = sSQL & " AND   B.CLIENTE = " & Str(nCliente)
            If o_Rientri_No_comp.Checked = True Then
                sSQL = sSQL & " AND   (A.QTA_VEND > 0) "
                sSQL = sSQL & " ORDER BY A.ANNO DESC, A.NRO_REG DESC, A.IDRIGA "
            Else
                sSQL = sSQL & " AND   (A.QTA_VEND < A.QTA  OR A.QTA_VEND IS NULL) "
                sSQL = sSQL & " ORDER BY A.ANNO, A.NRO_REG, A.IDRIGA "
            End If
            Call CreaRsAdo(sSQL, 2, False)
            ' Same fallback as inside the loop: the newest DDT line from dtAdo2 as a single ERR
            ' row, or an empty ERR row when the article has no DDT line at all.
            If dtAdo.Rows.Count = 0 Then
                sSQL = "SELECT A.ANNO, A.NRO_REG, A.IDRIGA, " _
                     & " A.UN_MIS, A.QTA, A.QTA_VEND, A.PREZZO, A.NDEC, A.SCONTO, A.SCONTO2, A.SCONTO3, " _
                     & "A.PREZZO_UNIT_SC, A.NETTO , A.CODIVA "
                sSQL = sSQL & " FROM BOLLED A INNER JOIN BOLLET B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG "
                sSQL = sSQL & " WHERE A.MARCA = " & T2DB(xMarca)
                sSQL = sSQL & " AND   A.ARTICOLO = " & T2DB(xArticolo)
                sSQL = sSQL & " AND   B.CLIENTE = " & Str(nCliente)
                sSQL = sSQL & " ORDER BY A.ANNO DESC, A.NRO_REG DESC, A.IDRIGA "
                Call CreaRsAdo2(sSQL, 2)
                If dtAdo2.Rows.Count = 0 Then
                    xdbAnno = ""
                    xdbNumReg = 0
                    xdbIdRiga = 0
                    xdbUnMis = ""
                    xdbQta = 0
                    xPrSconto = 0
                    xPrezzo = 0
                    xSconto = 0
                    xSconto2 = 0
                    xSconto3 = 0
                    xDispo = 0
                    xNetto = 0
                    xCodIva = 0
                    dtVenR.Rows.Add(False, "ERR", xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                    xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                    xNetto, 0, xCodIva)
                Else
                    '
                    ' Pronto Anno, Nro Registro e Id Riga del DDT di vendita
                    '
                    iAdo = 0
                    xdbAnno = DBT2T(dtAdo2, iAdo, "ANNO")
                    xdbNumReg = DBT2T(dtAdo2, iAdo, "NRO_REG")
                    xdbIdRiga = DBT2T(dtAdo2, iAdo, "IDRIGA")
                    xdbUnMis = DBT2T(dtAdo2, iAdo, "UN_MIS")
                    xdbQta = dbN2N(dtAdo2, iAdo, "QTA")
                    xDispo = xdbQta
                    xPrezzo = dbN2N(dtAdo2, iAdo, "PREZZO")
                    xdbNDec = DBT2T(dtAdo2, iAdo, "NDEC")
                    xSconto = dbN2N(dtAdo2, iAdo, "SCONTO")
                    xSconto2 = dbN2N(dtAdo2, iAdo, "SCONTO2")
                    xSconto3 = dbN2N(dtAdo2, iAdo, "SCONTO3")
                    xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                    xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                    xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                    xPrSconto = Arr(xPrSconto, "7", 5)
                    xNetto = dbN2N(dtAdo2, iAdo, "NETTO")
                    xCodIva = DBT2T(dtAdo2, iAdo, "CODIVA")
                    '
                    ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                    If xUnMis <> xdbUnMis Then
                        If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                            xStato = True
                            xTrovato = "ERR"
                        Else
                            xStato = False
                            xTrovato = "ERR"
                        End If
                    Else
                        xStato = True
                        xTrovato = "ERR"
                    End If
                    xdrTrovatoConto = True
                    dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                    xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                    xPrSconto, 0, xCodIva)
                    xQta = 0
                End If
            Else
                ' 
                ' Ciclo ciascun DDT dove è inclusa la merce venduta nel periodo
                '
                xdrTrovatoConto = False
                iAdo = 0
                ' Same walk as inside the loop, with the same rule for carrying the remainder and
                ' for the extra row at the end.
                Do While Not xdrTrovatoConto
                    '
                    ' Pronto Anno, Nro Registro e Id Riga del DDT di vendita
                    '
                    xdbAnno = DBT2T(dtAdo, iAdo, "ANNO")
                    xdbNumReg = DBT2T(dtAdo, iAdo, "NRO_REG")
                    xdbIdRiga = DBT2T(dtAdo, iAdo, "IDRIGA")
                    xdbUnMis = DBT2T(dtAdo, iAdo, "UN_MIS")
                    xdbQta = dbN2N(dtAdo, iAdo, "QTA")
                    If o_Rientri_No_comp.Checked = True Then
                        xQtaVend = dbN2N(dtAdo, iAdo, "QTA_VEND")
                    Else
                        xQtaVend = xdbQta - dbN2N(dtAdo, iAdo, "QTA_VEND")
                    End If
                    xPrezzo = dbN2N(dtAdo, iAdo, "PREZZO")
                    xdbNDec = DBT2T(dtAdo, iAdo, "NDEC")
                    xSconto = dbN2N(dtAdo, iAdo, "SCONTO")
                    xSconto2 = dbN2N(dtAdo, iAdo, "SCONTO2")
                    xSconto3 = dbN2N(dtAdo, iAdo, "SCONTO3")
                    xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                    xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                    xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                    xPrSconto = Arr(xPrSconto, "7", 5)
                    xNetto = dbN2N(dtAdo, iAdo, "NETTO")
                    xCodIva = DBT2T(dtAdo, iAdo, "CODIVA")
                    '
                    ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                    If xUnMis <> xdbUnMis Then
                        If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                            xStato = True
                            xTrovato = ""
                        Else
                            xStato = False
                            xTrovato = "ERR"
                        End If
                    Else
                        xStato = True
                        xTrovato = ""
                    End If
                    '
                    ' Se la quantità che ho da stornare è già minore o
                    ' uguale alla disponibilita' del DDT acquisto
                    ' vado ad importare il resto della quantità venduta
                    '
                    If xQta <= xQtaVend Then
                        xdrTrovatoConto = True
                        dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                        xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                        xPrSconto, 0, xCodIva)
                        xQta = 0
                    Else
                        dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQtaVend, xdbAnno, _
                        xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                        xPrSconto, 0, xCodIva)
                        If o_Rientri_No_comp.Checked = True Then
                            xQta = xQta + xQtaVend
                        Else
                            xQta = xQta - xQtaVend
                        End If
                    End If
                    ' 
                    ' Ultimo deposito, se ho esaurito il DDT ma hoglio ancora da stornare,
                    ' segno l'errore sulla qta del documento di vendita
                    ' e lo esco il forzato
                    '
                    iAdo = iAdo + 1
                    ' As in the loop, the extra remainder row is flagged ERR.
                    If iAdo > dtAdo.Rows.Count - 1 Then
                        If xQta <> 0 Then
                            iAdo = dtAdo.Rows.Count - 1
                            xdbAnno = DBT2T(dtAdo, iAdo, "ANNO")
                            xdbNumReg = DBT2T(dtAdo, iAdo, "NRO_REG")
                            xdbIdRiga = DBT2T(dtAdo, iAdo, "IDRIGA")
                            xdbUnMis = DBT2T(dtAdo, iAdo, "UN_MIS")
                            xdbQta = dbN2N(dtAdo, iAdo, "QTA")
                            xPrezzo = dbN2N(dtAdo, iAdo, "PREZZO")
                            xdbNDec = DBT2T(dtAdo, iAdo, "NDEC")
                            xSconto = dbN2N(dtAdo, iAdo, "SCONTO")
                            xSconto2 = dbN2N(dtAdo, iAdo, "SCONTO2")
                            xSconto3 = dbN2N(dtAdo, iAdo, "SCONTO3")
                            xPrSconto = xPrezzo - (xPrezzo * xSconto / 100)
                            xPrSconto = xPrSconto - (xPrSconto * xSconto2 / 100)
                            xPrSconto = xPrSconto - (xPrSconto * xSconto3 / 100)
                            xPrSconto = Arr(xPrSconto, "7", 5)
                            xNetto = dbN2N(dtAdo, iAdo, "NETTO")
                            xCodIva = DBT2T(dtAdo, iAdo, "CODIVA")
                            '
                            ' Confronto Un. Mis tra Vendita e DDT Acquisto rientro merce
                            If xUnMis <> xdbUnMis Then
                                If (xUnMis = "NR" Or xUnMis = "PZ") And (xdbUnMis = "NR" Or xdbUnMis = "PZ") Then
                                    xStato = True
                                    xTrovato = "ERR"
                                Else
                                    xStato = False
                                    xTrovato = "ERR"
                                End If
                            Else
                                xStato = True
                                xTrovato = "ERR"
                            End If
                            xdrTrovatoConto = True
                            dtVenR.Rows.Add(xStato, xTrovato, xMarca, xDescMarca, xArticolo, xDescArticolo, xUnMis, xQta, xdbAnno, _
                                            xdbNumReg, xdbIdRiga, xdbUnMis, xdbQta, xPrezzo, xSconto, xSconto2, xSconto3, _
                                            xPrSconto, 0, xCodIva)
                            xQta = 0
                        End If
                        xdrTrovatoConto = True
                    End If
                Loop
            End If
        End If
        ' The table is bound before colouring, because dgVen(jj, ii) addresses cells that exist
        ' only once the grid has its rows.
        dgVen.DataSource = dtVenR
        dgVen.AutoResizeColumns()

        xTotSel = 0
        ' Runs backwards because Delete on a row added since the last AcceptChanges removes it at
        ' once; going backwards keeps the indices still to visit, and their grid rows, in place.
        For ii = dtVenR.Rows.Count - 1 To 0 Step -1
            xPrezzo = dtVenR.Rows(ii).Item("PrezzoDDT")
            ' Precision from ControllaDecimali for the price, never below "2"; it is used to round
            ' NettoVEND.
            xdrStato = ControllaDecimali(xPrezzo)
            If Val(xdrStato) < "2" Then xdrStato = "2"
            ' xSconto is reused here for the discounted unit price PrSconDDT, not for a discount
            ' percentage.
            xSconto = dtVenR.Rows(ii).Item("PrSconDDT")
            xQta = dtVenR.Rows(ii).Item("Qta")
            ' A negative quantity unticks the row and paints it red; only checked mode computes
            ' its net amount.
            If xQta < 0 Then
                dtVenR.Rows(ii).Item("Sel") = False
                For jj = 0 To dtVenR.Columns.Count - 1
                    dgVen(jj, ii).Style.BackColor = Color.Red
                Next
                If o_Rientri_No_comp.Checked = True Then
                    ' Net is discounted unit price times quantity: 85.5 times -3 gives -256.5
                    ' before Arr. The import stores its absolute value.
                    xNetto = Arr(xSconto * xQta, xdrStato, 5)
                    dtVenR.Rows(ii).Item("NettoVEND") = xNetto
                    If dtVenR.Rows(ii).Item("Sel") = True Then xTotSel = xTotSel + xNetto
                End If
            Else
                If o_Rientri_No_comp.Checked = True Then
                    ' Checked mode keeps only rows with negative quantity; zero and positive rows
                    ' are removed.
                    dtVenR.Rows(ii).Delete()
                Else
                    xNetto = Arr(xSconto * xQta, xdrStato, 5)
                    dtVenR.Rows(ii).Item("NettoVEND") = xNetto
                    If dtVenR.Rows(ii).Item("Sel") = True Then xTotSel = xTotSel + xNetto
                    ' Yellow marks rows whose booked quantity exceeds the DDT line's full QTA (for
                    ' example Qta 5 against QtaDDT 4) and rows flagged ERR.
                    If dtVenR.Rows(ii).Item("QtaDDT") < dtVenR.Rows(ii).Item("Qta") Or dtVenR.Rows(ii).Item("Stato") = "ERR" Then
                        For jj = 0 To dtVenR.Columns.Count - 1
                            dgVen(jj, ii).Style.BackColor = Color.Yellow
                        Next
                    End If
                End If
            End If
        Next
        ' The same rule as CalcolaTotRigheSel: the sum of NettoVEND over ticked rows.
        txtTotSel.Text = N2TP(xTotSel, 2)
    End Sub
    ''' <summary>
    ''' Writes the ticked dtVenR rows into invoice lines. The header is found by ANNO and NRO_REG,
    ''' while the lines in FVENDD are keyed by ANNO and NRO_INT.
    ''' </summary>
    Private Sub cmdImportFatt_Click(sender As Object, e As EventArgs) Handles cmdImportFatt.Click
        Dim xNumInt As Integer
        Dim xMovimento As String
        Dim xIdRiga As Long
        Dim xQta As Decimal
        Dim xDec As String
        Dim xPrezzo As Decimal
        Dim xNetto As Decimal
        '
        If txtAnnoFatt.Text = "" Or txtNumFatt.Text = "" Then
            MsgBox("Indicare la fattura su cui fatturare")
            Exit Sub
        End If
        '
        ' Carico la fattura in cui importare le ricevute selezionate
        '
        sSQL = "SELECT * FROM FVENDT WHERE ANNO = " & T2DB(txtAnnoFatt.Text)
        ' CLng(Val(...)) turns non-numeric input into 0, which normally finds no header and ends
        ' at the message below.
        sSQL = sSQL & " AND NRO_REG =  " & CLng(Val(txtNumFatt.Text)).ToString
        Call CreaRsAdo(sSQL, 2, False)
        If dtAdo.Rows.Count = 0 Then
            xNumInt = 0
            xMovimento = 0
            ' without the invoice header nothing is written
            dtAdo.Dispose()
            MsgBox("Fattura " & txtAnnoFatt.Text & "/" & txtNumFatt.Text & " non trovata")
            Exit Sub
        Else
            xNumInt = dbN2N(dtAdo, 0, "NRO_INT")
            ' The transaction starts only on this path; the not-found branch exits before anything
            ' is opened, and MOVIMENTO is copied onto every new line.
            xMovimento = DBT2T(dtAdo, 0, "MOVIMENTO")
            '
            ' Inizio le transazioni
            '
            Call DbTrIni(2)
            ' Every existing line of this invoice is deleted first, so an import replaces the
            ' invoice's lines instead of adding to them. The delete runs inside the transaction.
            sSQL = "DELETE FROM FVENDD WHERE ANNO = " & T2DB(txtAnnoFatt.Text)
            sSQL = sSQL & " AND NRO_INT = " & xNumInt.ToString
            Call DbAgg(sSQL, 2)
        End If
        dtAdo.Dispose()
        ' jj gives the inserted lines RIGA numbers 1, 2, 3 and so on; skipped rows use no number.
        jj = 0
        xIdRiga = 0
        Try
            For ii = 0 To dtVenR.Rows.Count - 1
                ' Only rows that are ticked and have a non-zero quantity are written; a ticked ERR
                ' row is imported like any other.
                If dtVenR.Rows(ii).Item("Sel") = True And dtVenR.Rows(ii).Item("Qta") <> 0 Then
                    jj = jj + 1
                    ' The new IDRIGA is used both for the FVENDD line and for its BOLLED_FVENDD
                    ' link, which keeps the two joined.
                    xIdRiga = IncrNumAdo("****IDRIGA")
                    '
                    ' Inserisco la "rgiga" di vendita sulla Fattura
                    '
                    sSQL = "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, IDRIGA, NRO_REG, MOVIMENTO, CLIENTE, MARCA, ARTICOLO, MAGAZ, UN_MIS, QTA, "
                    sSQL = sSQL & " PREZZO,  PREZZO_UNIT_SC, NDEC, SCONTO, SCONTO2, SCONTO3, COD_IVA, DESCRI, "
                    sSQL = sSQL & " TIPO, NETTO, ANNO_BOL, NRO_BOL, IDRIGA_BOL)  "
                    sSQL = sSQL & " VALUES (  "
                    sSQL = sSQL & T2DB(txtAnnoFatt.Text) & ", "
                    sSQL = sSQL & xNumInt.ToString & ", "
                    sSQL = sSQL & jj & ", "
                    sSQL = sSQL & xIdRiga.ToString & ", "
                    sSQL = sSQL & CLng(Val(txtNumFatt.Text)).ToString & " , "
                    sSQL = sSQL & T2DB(xMovimento) & ", "
                    sSQL = sSQL & nCliente.ToString & ", "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("Marca")) & ", "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("Articolo")) & ", "
                    ' Each line gets a fixed MAGAZ "00" and, further on, TIPO "V".
                    sSQL = sSQL & T2DB("00") & ", "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("UnMisDDT")) & ", "
                    xQta = dtVenR.Rows(ii).Item("Qta")
                    ' The invoice quantity is always positive (-3 is stored as 3); the link row
                    ' below keeps the signed quantity.
                    If xQta < 0 Then xQta = xQta * -1
                    xDec = ControllaDecimali(xQta)
                    sSQL = sSQL & N2DB(xQta, xDec) & ", "
                    xPrezzo = dtVenR.Rows(ii).Item("PrezzoDDT")
                    xDec = ControllaDecimali(xPrezzo)
                    ' The price precision is raised to at least "2" and also serves PREZZO_UNIT_SC
                    ' and the stored NDEC.
                    If Val(xDec) < 2 Then xDec = "2"
                    sSQL = sSQL & N2DB(xPrezzo, xDec) & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("PrSconDDT"), xDec) & ", "
                    sSQL = sSQL & T2DB(xDec) & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("Sc1DDT"), "2") & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("Sc2DDT"), "2") & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("Sc3DDT"), "2") & ", "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("CodIvaDDT")) & ", "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("DescArticolo")) & ", "
                    sSQL = sSQL & T2DB("V") & ", "
                    '
                    xNetto = dbN2N(dtVenR, ii, "NettoVEND")
                    ' The net amount is stored positive, like the quantity.
                    If xNetto < 0 Then xNetto = xNetto * -1
                    sSQL = sSQL & N2DB(xNetto, "2") & ", "
                    '
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("AnnoDDT")) & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("NroRegDDT"), "0") & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("IdRigaDDT"), "0") & ") "
                    Call DbAgg(sSQL, 2)
                    '
                    ' Inserisco la relazione Vendita/Fattura
                    '
                    sSQL = "INSERT INTO BOLLED_FVENDD ( ANNO, NRO_REG, IDRIGA, ANNO_FATT, NRO_INT_FATT, IDRIGA_FATT, QTA, QTA_FATT ) VALUES ( "
                    sSQL = sSQL & T2DB(dtVenR.Rows(ii).Item("AnnoDDT")) & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("NroRegDDT"), "0") & ", "
                    sSQL = sSQL & N2DB(dtVenR.Rows(ii).Item("IdRigaDDT"), "0") & ", "
                    sSQL = sSQL & T2DB(txtAnnoFatt.Text) & ", "
                    sSQL = sSQL & xNumInt.ToString & ", "
                    sSQL = sSQL & xIdRiga.ToString & ", "
                    xQta = dtVenR.Rows(ii).Item("QtaDDT")
                    xDec = ControllaDecimali(xQta)
                    sSQL = sSQL & N2DB(xQta, xDec) & ", "
                    xQta = dtVenR.Rows(ii).Item("Qta")
                    xDec = ControllaDecimali(xQta)
                    sSQL = sSQL & N2DB(xQta, xDec) & ") "
                    Call DbAgg(sSQL, 2)
                    '
                    ' Aggiorno la quantita' nel progressivo del doc. acquisto
                    '
                    sSQL = "SELECT SUM (QTA_FATT)  AS QTAFATT FROM BOLLED_FVENDD "
                    sSQL = sSQL & " WHERE ANNO  = " & T2DB(dtVenR.Rows(ii).Item("AnnoDDT"))
                    sSQL = sSQL & " AND   NRO_REG  = " & dtVenR.Rows(ii).Item("NroRegDDT")
                    sSQL = sSQL & " AND   IDRIGA  = " & dtVenR.Rows(ii).Item("IdRigaDDT")
                    Call CreaRsAdo(sSQL, 2, False)
                    xQta = dbN2N(dtAdo, 0, "QTAFATT")
                    xDec = ControllaDecimali(xQta)
                    dtAdo.Dispose()
                    '
                    ' Aggiorno la quantita' vendita/resso portata in acquisto nel doc. vendita
                    '
                    sSQL = "UPDATE BOLLED SET QTA_VEND = " & N2DB(xQta, xDec)
                    sSQL = sSQL & " WHERE ANNO  = " & T2DB(dtVenR.Rows(ii).Item("AnnoDDT"))
                    sSQL = sSQL & " AND   NRO_REG  = " & dtVenR.Rows(ii).Item("NroRegDDT")
                    sSQL = sSQL & " AND   IDRIGA  = " & dtVenR.Rows(ii).Item("IdRigaDDT")
                    Call DbAgg(sSQL, 2)
                End If
            Next
            ' A single commit after the last row, so the delete, the inserts and the QTA_VEND
            ' updates take effect together.
            Call DbTrCommit(2)
        Catch ex As Exception
            ' a failure leaves the invoice as it was: delete and lines written are rolled back
            Call DbTrRollback(2)
            ' Throw rethrows the original exception, so the completion message is not shown.
            Throw
        End Try
        ' The grid is not reloaded here; the new QTA_VEND values show only after cmdAgg or a
        ' checkbox toggle.
        MsgBox("Import terminato")
    End Sub

    Private Sub dgVen_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgVen.CellContentClick
        ' the click on Sel is committed to the table first, so the total counts it
        dgVen.CommitEdit(DataGridViewDataErrorContexts.Commit)
        dgVen.Refresh()
        ' Runs for a click on any cell content, not only Sel, so the total is recomputed on each
        ' such click.
        Call CalcolaTotRigheSel()
    End Sub
    ''' <summary>
    ''' Writes a header line of column names, then one line per dtVenR row, with "|" after every
    ''' value, trailing one included. StreamWriter overwrites an existing file and throws if the
    ''' folder does not exist.
    ''' </summary>
    Private Sub cmdEspFile_Click(sender As Object, e As EventArgs) Handles cmdEspFile.Click
        Dim sr As New System.IO.StreamWriter("c:\temp\caltevia_esp.csv")
        Dim xStrRiga As String

        xStrRiga = ""
        For jj = 0 To dtVenR.Columns.Count - 1
            xStrRiga = xStrRiga & dtVenR.Columns.Item(jj).ToString & "|"
        Next
        sr.WriteLine(xStrRiga)
        '
        For ii = 0 To dtVenR.Rows.Count - 1
            xStrRiga = ""
            For jj = 0 To dtVenR.Columns.Count - 1
                ' A DBNull value is written as empty text; numbers use the current culture's
                ' format.
                xStrRiga = xStrRiga & dtVenR.Rows(ii).Item(jj).ToString & "|"
            Next
            sr.WriteLine(xStrRiga)
        Next
        sr.Close()
        MsgBox("File creato in c:\temp\caltevia_esp.csv ")
    End Sub
    ''' <summary>
    ''' Sums NettoVEND over the ticked rows and shows the total with two decimals; it runs after
    ''' grid clicks and after cmdDesel.
    ''' </summary>
    Public Sub CalcolaTotRigheSel()
        Dim xNetto As Decimal
        Dim xTotSel As Decimal
        For ii = 0 To dtVenR.Rows.Count - 1
            ' A DBNull NettoVEND counts as 0.
            If IsDBNull(dtVenR.Rows(ii).Item("NettoVEND")) Then
                xNetto = 0
            Else
                xNetto = dtVenR.Rows(ii).Item("NettoVEND")
            End If
            If dtVenR.Rows(ii).Item("Sel") = True Then xTotSel = xTotSel + xNetto
        Next
        txtTotSel.Text = N2TP(xTotSel, 2)
    End Sub

    Private Sub cmdDesel_Click(sender As Object, e As EventArgs) Handles cmdDesel.Click
        ' Unticks every row; the total recomputed afterwards is then 0.
        For i As Integer = 0 To dtVenR.Rows.Count - 1
            dtVenR.Rows(i).Item("Sel") = False
        Next
        dgVen.Refresh()
        Call CalcolaTotRigheSel()
    End Sub

    Private Sub cmdAgg_Click(sender As Object, e As EventArgs) Handles cmdAgg.Click
        ' Full reload from the file, with the checkbox's current mode.
        Call CaricaVenditePeriodo(sPivaCli, sNomeFile)
    End Sub

    Private Sub cmdSel_Click(sender As Object, e As EventArgs) Handles cmdSel.Click
        ' Ticks every row, including ERR and red rows; Refresh repaints the grid from the table.
        For i As Integer = 0 To dtVenR.Rows.Count - 1
            dtVenR.Rows(i).Item("Sel") = True
        Next
        dgVen.Refresh()
    End Sub

    Private Sub o_Rientri_No_comp_CheckedChanged(sender As Object, e As EventArgs) Handles o_Rientri_No_comp.CheckedChanged
        ' Toggling the mode changes which DDT lines are queried and how totals are spread, so the
        ' result is rebuilt from the file.
        Call CaricaVenditePeriodo(sPivaCli, sNomeFile)
    End Sub

    ''' <summary>
    ''' Rewrites the file in place so that every "&amp;" becomes "&amp;amp;", which XmlDocument.Load
    ''' requires; one already written as "&amp;amp;" stays. Example: "A&amp;B" becomes "A&amp;amp;B".
    ''' </summary>
    Private Sub ReplaceSpecialChars(ByVal spNomeFile As String)
        '
        ' Lettura del file
        '
        Dim sr As System.IO.StreamReader
        Dim s As String
        '
        '   Scrittura su file XML
        '
        Dim ss As String
        Dim fs As System.IO.StreamWriter
        Dim ReadPos As Integer
        Dim iRecNumber As Long
        Dim bEOF As Boolean
        Dim sNomeXlsTemp As String

        ' Fixed temporary name in the user's profile folder; any leftover copy is removed first.
        sNomeXlsTemp = Environ("USERPROFILE") & "\temp.xml"
        If Dir(sNomeXlsTemp, FileAttribute.Normal) <> "" Then Kill(sNomeXlsTemp)
        Try
            ' FileCopy must succeed before the original is deleted below.
            FileCopy(spNomeFile, sNomeXlsTemp)
        Catch ex As Exception
            ' without the copy the original stays as it is
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        '
        Kill(spNomeFile)
        ' AutoFlush writes each line as soon as it is produced.
        fs = New System.IO.StreamWriter(spNomeFile)
        fs.AutoFlush = True
        sr = New System.IO.StreamReader(sNomeXlsTemp)
        iRecNumber = 0
        Do Until sr.EndOfStream
            '
            ' Elimino & nelle stringhe
            '
            s = sr.ReadLine()
            ' ReadPos begins each line at 0, because the previous line's search only ended when
            ' InStr returned 0.
            bEOF = False
            Do Until bEOF = True
                ss = ""
                ' The search resumes one character after the "&" just found. That skips the "&" of
                ' the inserted "&amp;", so it is not matched again and the loop can end.
                ReadPos = InStr(ReadPos + 1, s, "&")
                If ReadPos > 0 Then
                    ' Only "&amp;" is kept. Any other "&" is escaped, so "&lt;" becomes
                    ' "&amp;lt;".
                    ss = If(Mid(s, ReadPos, 5) = "&amp;", "&", "&amp;")
                End If
                If ReadPos > 0 Then
                    ' The found "&" is spliced out and ss put in its place: in "x &amp; y & z" the
                    ' first "&" is put back unchanged and the second becomes "&amp;".
                    s = Mid(s, 1, ReadPos - 1) & ss & Mid(s, ReadPos + 1)
                Else
                    bEOF = True
                End If
            Loop
            fs.WriteLine(s)
            iRecNumber += 1
        Loop
        ' The reader is closed before the writer, and the temporary copy stays on disk.
        sr.Close()
        sr = Nothing
        fs.Flush()
        fs.Close()
        fs = Nothing
    End Sub
End Class
