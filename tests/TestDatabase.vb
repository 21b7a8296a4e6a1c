' Il sostituto del motore Jet, usato attraverso Globale come fa il programma.
<TestFixture>
Public Class TestDatabase
    Private oAmb As AmbienteProva

    <OneTimeSetUp>
    Public Sub Prepara()
        oAmb = New AmbienteProva()
    End Sub

    <Test>
    Public Sub SpMainCaricaLaSocieta()
        ' Nothing is called here, so these globals must already be filled once the fixture's
        ' AmbienteProva has been built.
        Assert.AreEqual("AZIENDA DI PROVA SRL", Globale.sGblRagSoc1Societa)
        Assert.AreEqual("22", Globale.sGblCodIva)
        Assert.AreEqual("IVA 22%", Globale.sGblDesCodIva)
        Assert.AreEqual("00", Globale.sGblMagazzino)
    End Sub

    <Test>
    Public Sub TestoConVirgoletteEDataTornanoComeScritti()
        ' T2DB and D2DB build the literals for text containing both quote kinds and for a date.
        oAmb.Esegui(2, "INSERT INTO BOLLET (ANNO, NRO_REG, NRO_DOC, DATA_REG) VALUES (" & Globale.T2DB("2026") & ", 1, " &
                       Globale.T2DB("L'ordine ""A""") & ", " & Globale.D2DB("03/02/2026") & ")")
        ' Searches with lower-case text and the range after 2 Feb up to 3 Feb. A match therefore
        ' shows case-insensitive text comparison and date comparison against DtoN values.
        Globale.CreaRsAdo("SELECT * FROM BOLLET WHERE NRO_DOC = " & Globale.T2DB("l'ordine 'a'") &
                          " AND DATA_REG <= " & Globale.DtoN("03/02/2026") & " AND DATA_REG > " & Globale.DtoN("02/02/2026"), 2)
        Assert.AreEqual(1, Globale.dtAdo.Rows.Count)
        ' The double quotes in the written value come back as single quotes.
        Assert.AreEqual("L'ordine 'A'", Globale.DBT2T(Globale.dtAdo, 0, "NRO_DOC"))
        Assert.AreEqual(New DateTime(2026, 2, 3), Globale.dtAdo.Rows(0)("DATA_REG"))
        ' una data #MM/dd/yyyy# è letta con il mese prima
        Globale.CreaRsAdo("SELECT NRO_REG FROM BOLLET WHERE DATA_REG = #02/03/2026#", 2)
        Assert.AreEqual(1, Globale.dtAdo.Rows.Count)
    End Sub

    <Test>
    Public Sub RollbackAnnullaLaScrittura()
        ' The insert is visible inside the transaction, and after the rollback the same query
        ' finds nothing.
        Globale.DbTrIni(2)
        Globale.DbAgg("INSERT INTO TAB_BAN_PAG (CODICE, DESCRIZIONE) VALUES (""B1"", ""BANCA"")", 2)
        Globale.CreaRsAdo("SELECT * FROM TAB_BAN_PAG WHERE CODICE = ""B1""", 2)
        Assert.AreEqual(1, Globale.dtAdo.Rows.Count)
        Globale.DbTrRollback(2)
        Globale.CreaRsAdo("SELECT * FROM TAB_BAN_PAG WHERE CODICE = ""B1""", 2)
        Assert.AreEqual(0, Globale.dtAdo.Rows.Count)
    End Sub

    <Test>
    Public Sub NumeratoreContaEFinisceAlMassimo()
        ' This NUMERA row has year 2030, code PROVA, current value 0 and maximum 3. IncrNumAdo
        ' takes year and code concatenated as its key.
        oAmb.Esegui(2, "INSERT INTO NUMERA VALUES (""2030"", ""PROVA"", ""Prova"", 0, 3)")
        Assert.AreEqual(1, Globale.IncrNumAdo("2030PROVA"))
        Assert.AreEqual(2, Globale.IncrNumAdo("2030PROVA"))
        ' Worked example: 0 becomes 1, then 2. The next value would reach the maximum 3, so 0
        ' comes back instead.
        Assert.AreEqual(0, Globale.IncrNumAdo("2030PROVA"))
        ' An unknown key also gives 0 and sets SqlCode to 100.
        Assert.AreEqual(0, Globale.IncrNumAdo("2030NESSUNO"))
        Assert.AreEqual(100, Globale.SqlCode)
    End Sub

    <Test>
    Public Sub ParametriScrittiERiletti()
        Assert.AreEqual("", Globale.LeggiParametro("PROVA", "CHIAVE"))
        Globale.ScriviParametro("PROVA", "CHIAVE", "uno")
        Globale.ScriviParametro("PROVA", "CHIAVE", "due")
        ' The second write replaces the first, and section and key are matched regardless of case.
        Assert.AreEqual("due", Globale.LeggiParametro("prova", "chiave"))
    End Sub

    <Test>
    Public Sub TabellaMancanteDaIlCodiceDiJet()
        ' Reset first, so the -900 can only come from the next call.
        Globale.SqlCode = 0
        ' With True as the third argument the missing table is reported through SqlCode. With
        ' False it raises an ExternalException carrying the code checked below.
        Globale.CreaRsAdo("SELECT * FROM NON_ESISTE", 2, True)
        Assert.AreEqual(-900, Globale.SqlCode)
        Dim ex = Assert.Catch(Of Runtime.InteropServices.ExternalException)(Sub() Globale.CreaRsAdo("SELECT * FROM NON_ESISTE", 2, False))
        Assert.AreEqual(-2147217865, ex.ErrorCode)
    End Sub

    <Test>
    Public Sub JoinQualificaIColonneRipetute()
        oAmb.Esegui(2, "INSERT INTO BOLLET (ANNO, NRO_REG, CLIENTE) VALUES (""2027"", 7, 3)",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, IDRIGA, MARCA, QTA_VEND) VALUES (""2027"", 7, 11, ""ABC"", 2)")
        Globale.CreaRsAdo("SELECT * FROM BOLLET AS A INNER JOIN BOLLED AS B ON A.ANNO = B.ANNO AND A.NRO_REG = B.NRO_REG WHERE A.CLIENTE = 3", 2)
        ' Columns present in both tables are read with their alias prefix. IDRIGA exists only in
        ' BOLLED and is read bare.
        Assert.AreEqual(7, Globale.dbN2N(Globale.dtAdo, 0, "A.NRO_REG"))
        Assert.AreEqual("2027", Globale.DBT2T(Globale.dtAdo, 0, "B.ANNO"))
        Assert.AreEqual(11, Globale.dbN2N(Globale.dtAdo, 0, "IDRIGA"))
        ' testo unito con + e MID
        Globale.CreaRsAdo("SELECT MID(B.MARCA, 2, 2) + ' ' + A.ANNO AS X FROM BOLLET AS A INNER JOIN BOLLED AS B ON A.ANNO = B.ANNO", 2)
        Assert.AreEqual("BC 2027", Globale.DBT2T(Globale.dtAdo, 0, "X"))
    End Sub

    <Test>
    Public Sub TabellaEsportataInXmlSiReimporta()
        oAmb.Esegui(2, "INSERT INTO TAB_BAN_PAG (CODICE, DESCRIZIONE) VALUES (""X1"", ""BANCA & C."")")
        Dim sFile As String = Path.Combine(oAmb.Cartella, "banche.xml")
        ' ExpTable2XML reports success. After the row is deleted, the import must recreate it
        ' exactly once with the & intact.
        Assert.IsTrue(Globale.ExpTable2XML("2", "TAB_BAN_PAG", "SELECT * FROM TAB_BAN_PAG WHERE CODICE = ""X1""", sFile))
        oAmb.Esegui(2, "DELETE FROM TAB_BAN_PAG WHERE CODICE = ""X1""")
        Globale.ImpTableFromXML("2", "TAB_BAN_PAG", sFile)
        Assert.AreEqual("1|X1|BANCA & C.", AmbienteProva.Sqlite3(oAmb.CartellaDati & "CONTAB01.MDB", "SELECT COUNT(*), CODICE, DESCRIZIONE FROM TAB_BAN_PAG WHERE CODICE = 'X1'"))
    End Sub

    ' con SQL Server: l'istruzione convertita (apici, LIKE con %) è quella eseguita; le date in italiano
    <Test>
    Public Sub ConversioniPerSqlServer()
        Dim s As String = "UPDATE T SET A = ""l'x"" WHERE B LIKE ""AB*"""
        ' ControllaStmt rewrites the string in place: double quotes become single, the inner
        ' apostrophe is doubled and the * wildcard becomes %.
        Globale.ControllaStmt(s)
        Assert.AreEqual("UPDATE T SET A = 'l''x' WHERE B LIKE 'AB%'", s)
        Try
            ' The connection globals are switched only inside Try and restored in Finally, so
            ' other tests keep the Access settings.
            Globale.gblConnectDB = "SQL"
            Globale.gblConnectDBlanguage = "ITALIAN"
            ' With an Italian SQL Server connection the date stays dd/MM/yyyy, wrapped in double
            ' quotes.
            Assert.AreEqual("""03/02/2026""", Globale.D2DB("03/02/2026"))
        Finally
            Globale.gblConnectDB = "ACCESS2000"
            Globale.gblConnectDBlanguage = ""
        End Try
    End Sub

    <Test>
    Public Sub IlLogCreaLaSuaCartella()
        ' The log path is global state, so it is saved here and restored afterwards.
        Dim sCartella As String = Globale.gblPathIniLOG
        Try
            Globale.gblPathIniLOG = Path.Combine(oAmb.Cartella, "LOGNUOVI") & "/"
            Globale.ScriviLOG("prova", Globale.LogMSG)
            ' The folder did not exist before; one write creates it with exactly one file.
            Assert.AreEqual(1, Directory.GetFiles(Globale.gblPathIniLOG).Length)
        Finally
            Globale.gblPathIniLOG = sCartella
        End Try
    End Sub
End Class
