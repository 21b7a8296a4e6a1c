' Le altre maschere, ognuna con il suo codice su un database fatto dallo schema: ore delle commesse,
' copia tabelle, consegnato/fatturato, note di credito, analisi del venduto, anni delle fatture,
' lista clienti.
<TestFixture>
Public Class TestAltreMaschere
    ''' <summary>
    ''' One environment serves the whole fixture. Every test reads the rows inserted in Prepara, and
    ''' the hours test and LaNotaDiCreditoTogliePezziDalVenduto also write to it.
    ''' </summary>
    Private oAmb As AmbienteProva

    <OneTimeSetUp>
    Public Sub Prepara()
        oAmb = New AmbienteProva()
        ' Turns a dd/MM/yyyy string into the text DtoN gives for that date, so it can be pasted
        ' into the INSERT statements below without quotes.
        Dim d = Function(s As String) Globale.DtoN(s).ToString()
        ' Inserts three customers (30, 31, 32) and six articles with last cost A=2, B=3 and the
        ' others 1. Customer 30 gets a delivery note with A 10, B 5 and C 4, an invoice F1 and a
        ' credit note N1. A 2025 invoice for customer 31 must be ignored by the customer-30
        ' checks.
        oAmb.Esegui(2, "INSERT INTO ANAG_CLI (CLIENTE, RAG_SOC1, PART_IVA, OBSOLETO) VALUES (30, ""ROSSI SRL"", ""03000000000"", 0)",
                       "INSERT INTO ANAG_CLI (CLIENTE, RAG_SOC1, PART_IVA, OBSOLETO) VALUES (31, ""BIANCHI SPA"", ""03100000000"", 0)",
                       "INSERT INTO ANAG_CLI (CLIENTE, RAG_SOC1, PART_IVA, OBSOLETO) VALUES (32, ""VERDI 50% [SUD]"", ""03200000000"", 0)",
                       "INSERT INTO TAB_MARCHE (CODICE, DESCRIZIONE, OBSOLETO) VALUES (""M10"", ""MARCA 10% [PRO]"", 0)",
                       "INSERT INTO TAB_MARCHE (CODICE, DESCRIZIONE, OBSOLETO) VALUES (""M20"", ""ALTRA MARCA"", 0)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA, DATA_COD, FITOFARM) VALUES (""ABC"", ""A"", ""00"", ""Art A"", 2, " & d("02/01/2026") & ", -1)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA) VALUES (""ABC"", ""B"", ""00"", ""Art B"", 3)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA) VALUES (""ABC"", ""C"", ""00"", ""Art C"", 1)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA) VALUES (""ABC"", ""D"", ""00"", ""Art D"", 1)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA) VALUES (""ABC"", ""E"", ""00"", ""Art E"", 1)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, MAGAZZINO, DESC_ART, ULT_COSTOA) VALUES (""ABC"", ""F"", ""00"", ""Art F"", 1)",
                       "INSERT INTO BOLLET (ANNO, NRO_REG, CLIENTE, DATA_REG) VALUES (""2026"", 1, 30, " & d("01/11/2026") & ")",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MAGAZ, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND) VALUES (""2026"", 1, 1, ""00"", ""ABC"", ""A"", ""NR"", 10, 10)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MAGAZ, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND) VALUES (""2026"", 1, 2, ""00"", ""ABC"", ""B"", ""NR"", 5, 0)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MAGAZ, MARCA, ARTICOLO, UN_MIS, QTA, QTA_VEND) VALUES (""2026"", 1, 3, ""00"", ""ABC"", ""C"", ""NR"", 4, 0)",
                       "INSERT INTO FVENDT (ANNO, NRO_INT, NRO_REG, MOVIMENTO, CLIENTE, NRO_DOC, DATA_REG, DATA_DOC) VALUES (""2026"", 1, 1, ""VF01"", 30, ""F1"", " & d("10/11/2026") & ", " & d("10/11/2026") & ")",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2026"", 1, 1, ""00"", ""ABC"", ""A"", 6)",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2026"", 1, 2, ""00"", ""ABC"", ""D"", 2)",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2026"", 1, 3, ""00"", ""ABC"", ""E"", 3)",
                       "INSERT INTO FVENDT (ANNO, NRO_INT, NRO_REG, MOVIMENTO, CLIENTE, NRO_DOC, DATA_REG, DATA_DOC) VALUES (""2026"", 2, 2, ""VT01"", 30, ""N1"", " & d("20/11/2026") & ", " & d("20/11/2026") & ")",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2026"", 2, 1, ""00"", ""ABC"", ""A"", 2)",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2026"", 2, 2, ""00"", ""ABC"", ""F"", 1)",
                       "INSERT INTO FVENDT (ANNO, NRO_INT, NRO_REG, MOVIMENTO, CLIENTE, NRO_DOC, DATA_REG, DATA_DOC) VALUES (""2025"", 3, 1, ""VF01"", 31, ""F9"", " & d("10/10/2025") & ", " & d("10/10/2025") & ")",
                       "INSERT INTO FVENDD (ANNO, NRO_INT, RIGA, MAGAZ, MARCA, ARTICOLO, QTA) VALUES (""2025"", 3, 1, ""00"", ""ABC"", ""B"", 1)",
                       "INSERT INTO ANAG_DIP (MATRICOLA, NOME, UNITA_MIS) VALUES (""D01"", ""MARIO"", ""HH"")")
        ' Work hours go to the database selected by 5. Commission 12 has one T1 row; commission 13
        ' has a T1 and a T2 row on the same day.
        oAmb.Esegui(5, "INSERT INTO LAVORAZIONI_COMMESSE (ANNO, NRO_REG, DIPENDENTE, TIPO_LAV, DATA_LAV, ORE_TOT) VALUES (2026, 12, ""D01"", ""T1"", " & d("05/03/2026") & ", 8)",
                       "INSERT INTO LAVORAZIONI_COMMESSE (ANNO, NRO_REG, DIPENDENTE, TIPO_LAV, DATA_LAV, ORE_TOT) VALUES (2026, 13, ""D01"", ""T1"", " & d("06/03/2026") & ", 4)",
                       "INSERT INTO LAVORAZIONI_COMMESSE (ANNO, NRO_REG, DIPENDENTE, TIPO_LAV, DATA_LAV, ORE_TOT) VALUES (2026, 13, ""D01"", ""T2"", " & d("06/03/2026") & ", 2)")
    End Sub

    Private Shared Function Valori(ByVal dt As DataTable, ByVal sColonna As String) As String()
        ' Returns a column's values as strings in row order, so numbers follow the current
        ' culture's ToString.
        Return dt.AsEnumerable().Select(Function(r) r(sColonna).ToString()).ToArray()
    End Function

    <Test>
    Public Sub LeOreImportateSegnanoLaRigaDiOrigine()
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.frmImpComm
            f.Show()
            ' griglia ordinata per tipo di lavoro (T2 in cima): si importa la riga spuntata
            f.dgImp.Sort(f.dgImp.Columns("Tipo Lavoro"), ComponentModel.ListSortDirection.Descending)
            f.dgImp.Rows(0).Cells("Sel").Value = True
            f.c_Import.PerformClick()
            ' Only the checked T2 row may reach COMMESSED for commission 13. It carries the work
            ' date and the employee NOME taken from ANAG_DIP.
            Globale.CreaRsAdo("SELECT QTA, DATA_LAV, DESCRI, TIPO_INT FROM COMMESSED WHERE NRO_REG = 13", 2)
            Assert.AreEqual({"T2"}, Valori(Globale.dtAdo, "TIPO_INT"))
            Assert.AreEqual(New Date(2026, 3, 6), Globale.dtAdo.Rows(0)("DATA_LAV"))
            Assert.AreEqual("MARIO", Globale.dtAdo.Rows(0)("DESCRI"))
            ' The imported source row is stamped with today's date in DATA_IMPORT.
            Globale.CreaRsAdo("SELECT DATA_IMPORT FROM LAVORAZIONI_COMMESSE WHERE NRO_REG = 13 AND TIPO_LAV = ""T2""", 5)
            Assert.AreEqual(Date.Today, Globale.dtAdo.Rows(0)("DATA_IMPORT"))
            ' dopo l'importazione la griglia propone solo le righe ancora da importare, anche quella
            ' dello stesso giorno e commessa con l'altro tipo di lavoro
            Assert.AreEqual({"12|T1", "13|T1"}, f.dgImp.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("Commessa").Value.ToString() & "|" & r.Cells("Tipo Lavoro").Value.ToString()).ToArray())

            ' una riga che non si può importare (senza data) non lascia nulla in sospeso
            oAmb.Esegui(5, "INSERT INTO LAVORAZIONI_COMMESSE (ANNO, NRO_REG, DIPENDENTE, TIPO_LAV, ORE_TOT) VALUES (2026, 14, ""D01"", ""T1"", 1)")
            ' Reloads the grid so it shows the newly inserted row.
            f.cmdAggiorna.PerformClick()
            f.dgImp.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Commessa").Value.ToString() = "14").Cells("Sel").Value = True
            ' Assert.Catch accepts an exception of any type. The COUNT below then shows that no
            ' COMMESSED row was left behind.
            Assert.Catch(Sub() f.c_Import.PerformClick())
            Globale.CreaRsAdo("SELECT COUNT(*) AS N FROM COMMESSED WHERE NRO_REG = 14", 2)
            Assert.AreEqual(0, Globale.dbN2N(Globale.dtAdo, 0, "N"))
            ' Removes the failing row so it does not stay in the shared data.
            oAmb.Esegui(5, "DELETE FROM LAVORAZIONI_COMMESSE WHERE NRO_REG = 14")
        End Using
    End Sub

    <Test>
    Public Sub CopiaLeTabelleAncheDopoUnPostoVuoto()
        ' A fresh database built from the CONTAB01 schema serves as the destination.
        AmbienteProva.CreaDatabase("CONTAB01", oAmb.Cartella & "/COPIA.MDB")
        ' una tabella che nel database di arrivo non c'è ancora si crea con la copia
        AmbienteProva.Sqlite3(oAmb.Cartella & "/COPIA.MDB", "DROP TABLE ARTICOLI")
        ' The copy reads its destination and table list from COPIADB parameters. TAB02 is left
        ' empty, so TAB03 must still be copied after the gap.
        Globale.ScriviParametro("COPIADB", "PATH_DB_DEST", oAmb.Cartella & "\")
        Globale.ScriviParametro("COPIADB", "NOME_DB_DEST", "COPIA.MDB")
        Globale.ScriviParametro("COPIADB", "TAB01", "ANAG_CLI")
        Globale.ScriviParametro("COPIADB", "TAB02", "")
        Globale.ScriviParametro("COPIADB", "TAB03", "ARTICOLI")
        ' Nothing is clicked, so the copy has to run while the form is shown. The commarea is set
        ' just before and cleared right after, so later forms do not see it.
        Globale.sGblCommarea = "AUTOMATICO"
        Using f As New CalteVia.frmSyncrTab
            f.Show()
        End Using
        Globale.sGblCommarea = ""
        ' The three customers from Prepara show that ANAG_CLI rows were copied.
        Assert.AreEqual("3", AmbienteProva.Sqlite3(oAmb.Cartella & "/COPIA.MDB", "SELECT COUNT(*) FROM ANAG_CLI"))
        ' le righe arrivano con i valori come sono, date e Sì/No compresi
        Const sArticoli As String = "SELECT ARTICOLO, DATA_COD, FITOFARM FROM ARTICOLI ORDER BY ARTICOLO"
        ' The same query run through sqlite3 on source and destination must print identical text.
        ' This also proves the dropped ARTICOLI table was recreated.
        Assert.AreEqual(AmbienteProva.Sqlite3(oAmb.CartellaDati & "CONTAB01.MDB", sArticoli), AmbienteProva.Sqlite3(oAmb.Cartella & "/COPIA.MDB", sArticoli))
    End Sub

    <Test>
    Public Sub ConsegnatoMenoFatturatoEResiduiNonFatturati()
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.FrmVerificaConsegnato
            f.Show()
            ' The customer is chosen by its name text among the combo items.
            f.cmbCliente.SelectedIndex = f.cmbCliente.Items.IndexOf("ROSSI SRL")
            f.cmdRicalcola.PerformClick()
            Dim dt As DataTable = CType(f.dgVen.DataSource, DataTable)
            ' D ed E, fatturati e non consegnati dopo l'ultimo consegnato, si aggiungono con "* ", e F,
            ' solo accreditato dopo l'ultima riga, con "** "
            Assert.AreEqual({"A", "B", "C", "D", "E", "F"}, Valori(dt, "ARTICOLO"))
            ' Worked example: A was invoiced 6 on F1 and credited 2 on N1, giving 4. D and E were
            ' only invoiced, and F was only credited, giving -1. The 2025 invoice belongs to
            ' customer 31 and does not count.
            Assert.AreEqual({"4", "0", "0", "2", "3", "-1"}, Valori(dt, "QtaFatt"))
            ' Residual is delivered minus invoiced: A 10-4=6, while B 5 and C 4 are untouched.
            ' Rows added from invoices have no residual.
            Assert.AreEqual({"6", "5", "4", "0", "0", "0"}, Valori(dt, "QtaRes"))
            Assert.AreEqual({"* Art E", "** Art F"}, Valori(dt, "DESC_ART").Skip(4).ToArray())
            ' Residual value at last cost is 6*2 + 5*3 + 4*1 = 31, shown with a decimal comma.
            Assert.AreEqual("31,00", f.txtTotValore.Text)
            ' al giorno prima della fattura non risulta nulla di fatturato
            f.txtDataA.Value = New Date(2026, 11, 5)
            f.cmdRicalcola.PerformClick()
            Assert.AreEqual({"0", "0", "0"}, Valori(CType(f.dgVen.DataSource, DataTable), "QtaFatt").Take(3).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub LaNotaDiCreditoTogliePezziDalVenduto()
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.frmVerifNAzoo
            f.Show()
            f.txtAnno.Text = "2026"
            f.txtNum.Text = "2"
            f.cmdVerif.PerformClick()
        End Using
        Globale.CreaRsAdo("SELECT QTA_VEND FROM BOLLED WHERE ARTICOLO = ""A""", 2)
        ' A was sold 10 on the delivery note, and the credit note's 2 pieces of A bring QTA_VEND
        ' to 8.
        Assert.AreEqual(8D, Globale.dtAdo.Rows(0)("QTA_VEND"))
    End Sub

    <Test>
    Public Sub AnalisiDelVendutoDiUnCliente()
        Using f As New CalteVia.FrmAnalisiVenduto
            f.Show()
            f.cmbCliente.SelectedIndex = f.cmbCliente.Items.IndexOf("ROSSI SRL")
            f.Button1.PerformClick()
            Dim dt As DataTable = CType(f.GrVend.DataSource, DataTable)
            ' Five rows: three from F1 and two from N1. The 2025 invoice of customer 31 is left
            ' out.
            Assert.AreEqual({"30", "30", "30", "30", "30"}, Valori(dt, "CodCli"))
            ' Rows are joined into strings and sorted, so the check does not depend on grid order.
            Assert.AreEqual({"ROSSI SRL|2026|F1|10/11/2026|ABC|A|Art A", "ROSSI SRL|2026|F1|10/11/2026|ABC|D|Art D", "ROSSI SRL|2026|F1|10/11/2026|ABC|E|Art E", "ROSSI SRL|2026|N1|20/11/2026|ABC|A|Art A", "ROSSI SRL|2026|N1|20/11/2026|ABC|F|Art F"},
                            dt.AsEnumerable().Select(Function(r) String.Join("|", r("Cliente"), r("Anno"), r("N.Doc"), CDate(r("Dt.Doc")).ToString("dd/MM/yyyy"), r("Marca"), r("Articolo"), r("Descrizione"))).OrderBy(Function(s) s).ToArray())
            ' solo i documenti fino al giorno scelto
            f.txtDataA.Value = New Date(2026, 11, 15)
            f.Button1.PerformClick()
            Assert.AreEqual({"F1", "F1", "F1"}, Valori(CType(f.GrVend.DataSource, DataTable), "N.Doc"))
        End Using
    End Sub

    <Test>
    Public Sub AnniEFattureDellAnno()
        Using f As New CalteVia.FrmConservazione
            f.Show()
            ' The years come from the invoices in Prepara: 2025 for customer 31, and 2026 for F1
            ' and N1.
            Assert.AreEqual({"2025", "2026"}, f.cmbAnno.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
            f.cmbAnno.SelectedItem = "2026"
            ' Selecting the year alone refreshes the grid with both 2026 documents.
            Assert.AreEqual({"F1", "N1"}, Valori(CType(f.DataGridView1.DataSource, DataTable), "NRO_DOC"))
        End Using
    End Sub

    <Test>
    Public Sub LaListaClientiFiltraEScegli()
        Using f As New valvaNor.frmListClienti With {.sRagSocPass = ""}
            f.Show()
            ' All three customers are listed while the search is empty.
            Assert.AreEqual(3, f.DgClienti.Rows.Count)
            ' %, [ e * si cercano come testo
            f.txtCerca.Text = "50% [s"
            ' Only the one customer whose name contains those characters literally remains,
            ' matched regardless of case.
            Assert.AreEqual(1, f.DgClienti.Rows.Count)
            ' Lower-case text finds the upper-case name.
            f.txtCerca.Text = "ross"
            Assert.AreEqual(1, f.DgClienti.Rows.Count)
            f.DgClienti.Rows(0).Selected = True
            f.cmdOK.PerformClick()
            ' Confirming the single selected row puts its code into the global client selection.
            Assert.AreEqual(30, Globale.gblClienteSel.Cliente)
        End Using
    End Sub

    <Test>
    Public Sub LaListaMarcheFiltraEScegli()
        Using f As New valvaNor.frmListMarche With {.sDescMarcaPass = ""}
            f.Show()
            ' Both brands are listed before filtering.
            Assert.AreEqual(2, f.DgMarche.Rows.Count)
            ' Applies the same literal handling of % and [ as for customers, so only M10's
            ' description matches.
            f.txtCerca.Text = "10% [p"
            Assert.AreEqual(1, f.DgMarche.Rows.Count)
            f.DgMarche.Rows(0).Selected = True
            f.cmdOK.PerformClick()
            ' Confirming sets the global brand code.
            Assert.AreEqual("M10", Globale.gblMarcaSel)
        End Using
    End Sub
End Class
