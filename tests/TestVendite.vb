' frmImpVendite: le vendite del file si abbinano alle righe dei DDT del cliente e le righe scelte
' vanno nella fattura, con il collegamento e QTA_VEND aggiornata.
<TestFixture>
Public Class TestVendite
    ''' <summary>
    ''' Environment and path of the sales XML, both built once in Prepara.
    ''' </summary>
    Private oAmb As AmbienteProva
    Private sFile As String

    <OneTimeSetUp>
    Public Sub Prepara()
        oAmb = New AmbienteProva()
        oAmb.Esegui(2, "INSERT INTO ANAG_CLI (CLIENTE, RAG_SOC1, PART_IVA, OBSOLETO) VALUES (10, ""CLIENTE DIECI"", ""01111111111"", 0)",
                       "INSERT INTO BOLLET (ANNO, NRO_REG, CLIENTE) VALUES (""2026"", 1, 10)",
                       "INSERT INTO BOLLET (ANNO, NRO_REG, CLIENTE) VALUES (""2026"", 2, 10)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND, PREZZO) VALUES (""2026"", 1, 101, ""ABC"", ""A1"", ""NR"", 4, 0, 10)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND, PREZZO) VALUES (""2026"", 2, 102, ""ABC"", ""A1"", ""NR"", 8, 0, 10)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND, PREZZO) VALUES (""2026"", 2, 103, ""ABC"", ""C3"", ""NR"", 2, 0, 5)",
                       "INSERT INTO FVENDT (ANNO, NRO_INT, NRO_REG, MOVIMENTO, CLIENTE) VALUES (""2026"", 50, 5, ""VF01"", 10)")
        ' The file name carries the customer's VAT number and the year, separated by &.
        sFile = Path.Combine(oAmb.Cartella, "MMAGVEND&01111111111&2026.xml")
        ' The file sells A1 twice (6 and 4), B2 once (3) and C3 once (5), all from brand ABC.
        File.WriteAllText(sFile, "<dataroot>" & Riga("A1", 6) & Riga("B2", 3) & Riga("A1", 4) & Riga("C3", 5) & "</dataroot>")
    End Sub

    ''' <summary>
    ''' Builds one RIGA element; only the article code and the quantity change between calls.
    ''' </summary>
    Private Shared Function Riga(ByVal sArticolo As String, ByVal nQta As Integer) As String
        Return "<RIGA><DATA>01/12/2026</DATA><MARCA>ABC</MARCA><DESCMARCA>Marca & co</DESCMARCA><ARTICOLO>" & sArticolo &
               "</ARTICOLO><DESCARTICOLO>Art " & sArticolo & "</DESCARTICOLO><UNMIS>NR</UNMIS><QTA>" & nQta & "</QTA></RIGA>"
    End Function

    Private Function Righe(ByVal f As CalteVia.frmImpVendite) As List(Of DataRow)
        ' Reads the rows of the DataTable behind the grid, so the checks see the data and not the
        ' cells on screen.
        Return CType(f.dgVen.DataSource, DataTable).Rows.Cast(Of DataRow)().ToList()
    End Function

    <Test>
    Public Sub AbbinaLeVenditeEFatturaLeRigheScelte()
        ' The form gets the VAT number and the file path through sGblCommarea, separated by |.
        Globale.sGblCommarea = "01111111111|" & sFile
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.frmImpVendite
            f.Show()
            Dim vRighe = Righe(f)
            ' A1: 10 venduti sulle righe aperte 101 (4) e 102 (8); B2 mai consegnato; C3: 5 venduti su 2 consegnati
            Assert.AreEqual({"A1|4|101|", "A1|6|102|", "B2|3|0|ERR", "C3|2|103|", "C3|3|103|ERR"},
                            vRighe.Select(Function(r) r("Articolo") & "|" & CInt(r("Qta")) & "|" & r("IdRigaDDT") & "|" & r("Stato")).ToArray())

            ' After deselecting, the total is an empty string, not zero, so the next check starts
            ' from no selection.
            f.cmdDesel.PerformClick()
            Assert.AreEqual("", f.txtTotSel.Text)
            ' un clic sulla casella Sel della prima riga (4 x 10) entra subito nel totale: la casella
            ' cambia in modifica, poi la griglia solleva CellContentClick
            f.dgVen.CurrentCell = f.dgVen.Rows(0).Cells("Sel")
            ' BeginEdit, the dirty notice and the reflected OnCellContentClick repeat a mouse
            ' click step by step; the total must count the row while the cell is still in edit: 4
            ' x 10 = 40,00.
            f.dgVen.BeginEdit(False)
            CType(f.dgVen.CurrentCell, DataGridViewCheckBoxCell).EditingCellFormattedValue = True
            f.dgVen.NotifyCurrentCellDirty(True)
            GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.dgVen, {New DataGridViewCellEventArgs(0, 0)})
            Assert.AreEqual("40,00", f.txtTotSel.Text)
            f.dgVen.EndEdit() ' come quando si esce dalla griglia
            vRighe(0)("Sel") = True
            vRighe(1)("Sel") = True
            f.txtAnnoFatt.Text = "2026"
            f.txtNumFatt.Text = "5"
            ' Invoice 2026/5 maps to NRO_INT 50 from the setup, so the new lines go to FVENDD
            ' under that key.
            f.cmdImportFatt.PerformClick()

            Globale.CreaRsAdo("SELECT IDRIGA_BOL, QTA FROM FVENDD WHERE NRO_INT = 50 ORDER BY RIGA", 2)
            Assert.AreEqual(2, Globale.dtAdo.Rows.Count)
            Globale.CreaRsAdo("SELECT IDRIGA, QTA_VEND FROM BOLLED WHERE ARTICOLO = ""A1"" ORDER BY IDRIGA", 2)
            Assert.AreEqual({4D, 6D}, Globale.dtAdo.AsEnumerable().Select(Function(r) CDec(r("QTA_VEND"))).ToArray())

            ' ricaricando, la riga 101 fatturata tutta non si offre più; la 102 ha ancora 2 pezzi
            f.cmdAgg.PerformClick()
            Assert.AreEqual({"A1|2|102|", "A1|8|102|ERR"}, Righe(f).Where(Function(r) r("Articolo") = "A1").
                            Select(Function(r) r("Articolo") & "|" & CInt(r("Qta")) & "|" & r("IdRigaDDT") & "|" & r("Stato")).ToArray())
            ' The brand description comes from the file unchanged.
            Assert.AreEqual("Marca & co", Righe(f)(0)("DescMarca"))

            ' una fattura che non c'è: nessuna riga scritta
            f.txtNumFatt.Text = "99"
            ' Invoice 99 is not in FVENDT; the count on NRO_INT 0 shows no line was written
            ' without an invoice key, and the last message names the missing invoice.
            f.cmdImportFatt.PerformClick()
            Globale.CreaRsAdo("SELECT COUNT(*) AS N FROM FVENDD WHERE NRO_INT = 0", 2)
            Assert.AreEqual(0, Globale.dbN2N(Globale.dtAdo, 0, "N"))
            Assert.AreEqual("Fattura 2026/99 non trovata", oRisposte.Testi.Last())
        End Using
    End Sub
End Class
