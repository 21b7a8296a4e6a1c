Imports System.Xml

' Importa di un DDT fornitore: frmImpDDT scrive bolla, righe, movimenti e giacenze in una transazione
' e archivia il file in ELAB\<tracciato>.
<TestFixture>
Public Class TestImportaDDT
    ''' <summary>
    ''' The import runs once in Importa, and the tests only query what it left in the database and
    ''' on disk.
    ''' </summary>
    Private oAmb As AmbienteProva
    Private sCartella As String
    Private vMessaggi As List(Of String)

    <OneTimeSetUp>
    Public Sub Importa()
        ' Adds an extra ini section that sets the purchase delivery note type.
        oAmb = New AmbienteProva("[DDT_ACQUISTO]" & vbLf & "TIPO_DDT=DA" & vbLf)
        ' Supplier 1 has the VAT number found in the file name and is linked to layout BSDDT. X77
        ' starts at 5 pieces with supplier code FORN-77, and SC1 starts at 10.
        oAmb.Esegui(2, "INSERT INTO ANAG_FOR (FORNITORE, RAG_SOC1, PART_IVA) VALUES (1, ""BIESSE"", ""01786630044"")",
                       "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES (1, ""BSDDT"")",
                       "INSERT INTO TAB_MARCHE (CODICE, DESCRIZIONE, OBSOLETO) VALUES (""ABC"", ""MARCA ABC"", 0)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, DESC_ART, NON_USARE, ESISTENZA, DISPONIBILE) VALUES (""ABC"", ""X77"", ""Articolo 77"", 0, 5, 5)",
                       "INSERT INTO ARTICOLI (MARCA, ARTICOLO, DESC_ART, NON_USARE, ESISTENZA, DISPONIBILE) VALUES (""ABC"", ""SC1"", ""Da scartare"", 0, 10, 10)",
                       "INSERT INTO ARTICOLI_FORN (MARCA, ARTICOLO, FORNITORE, ART_FORN) VALUES (""ABC"", ""X77"", 1, ""FORN-77"")")
        sCartella = Path.Combine(oAmb.Cartella, "import")
        Directory.CreateDirectory(sCartella)
        Dim sFile As String = Path.Combine(sCartella, "DTV&2026&77&15-12-2026&01786630044&1.xml")
        File.WriteAllText(sFile, "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?><dataroot><NUM_DOC>77</NUM_DOC><DATA_DOC>15/12/2026</DATA_DOC><dettagli>" &
                          Riga("ABC", "NUOVO1", "Articolo nuovo", "3", "2,00") & Riga("ABC", "SC1", "Da scartare", "4", "1,00") & Riga("XYZ", "FORN-77", "Dal fornitore", "2", "5,00") &
                          "</dettagli></dataroot>")
        ' Passes four pipe-separated fields to frmImpDDT: LOCAL, supplier 1, the file path and the
        ' layout code matching TAB_TRA_CLIFOR.
        Globale.sGblCommarea = "LOCAL|1|" & sFile & "|BSDDT"
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.frmImpDDT
            f.Show()
            RispostaMessaggi.AttivaMaschera(f)
            ' The grid has one row per RIGA element in the file.
            Assert.AreEqual(3, f.dgDDT.Rows.Count)
            ' NUOVO1 is not in ARTICOLI, so its row is proposed for insertion.
            Assert.AreEqual("Inserisci", f.dgDDT.Rows(0).Cells("Azione").Value)
            ' per un articolo da inserire la descrizione si può scrivere
            f.dgDDT.CurrentCell = f.dgDDT.Rows(0).Cells("DescArtART")
            ' BeginEdit returning True shows that a new article's description cell can be edited.
            Assert.IsTrue(f.dgDDT.BeginEdit(True))
            f.dgDDT.EndEdit()
            f.dgDDT.Rows(1).Cells("Azione").Value = "Scarta"
            ' The third line's code FORN-77 under brand XYZ is resolved through ARTICOLI_FORN to
            ' X77.
            Assert.AreEqual("X77", f.dgDDT.Rows(2).Cells("ArticoloART").Value)
            f.c_Import.PerformClick()
            ' Keeps the message texts shown while the form ran, for the first test to check.
            vMessaggi = oRisposte.Testi
        End Using
    End Sub

    Private Shared Function Riga(ByVal sMarca As String, ByVal sArt As String, ByVal sDesc As String, ByVal sQta As String, ByVal sPrezzo As String) As String
        ' Builds one RIGA element, inserting the values as given without XML escaping.
        Return "<RIGA><MARCA>" & sMarca & "</MARCA><ART>" & sArt & "</ART><DESC>" & sDesc & "</DESC><UN_MIS>NR</UN_MIS><QTA>" & sQta & "</QTA><PREZZO>" & sPrezzo &
               "</PREZZO><SC1></SC1><SC2></SC2><SC3></SC3><PREZZO_SC></PREZZO_SC><NETTO></NETTO><IVA>22</IVA><DATI_ART/><DATI_ART_METEL></DATI_ART_METEL></RIGA>"
    End Function

    Private Shared Function Valore(ByVal sSql As String) As Object
        Globale.CreaRsAdo(sSql, 2)
        ' Returns the first column of the first row, or Nothing when the result is empty.
        Return If(Globale.dtAdo.Rows.Count = 0, Nothing, Globale.dtAdo.Rows(0)(0))
    End Function

    <Test>
    Public Sub ScriveIlDdtAggiornaLeGiacenzeEArchiviaIlFile()
        Assert.Contains("Import terminato", vMessaggi)
        Assert.AreEqual("77", Valore("SELECT NRO_DOC FROM BOLLET_A WHERE FORNITORE = 1"))
        ' The discarded line is still written as a BOLLED_A row, but only the two kept lines
        ' produce stock movements.
        Assert.AreEqual(3, Valore("SELECT COUNT(*) FROM BOLLED_A"))
        Assert.AreEqual(2, Valore("SELECT COUNT(*) FROM MOVMAG"))
        ' The new article is created with the 3 received pieces as its stock.
        Assert.AreEqual(3D, Valore("SELECT ESISTENZA FROM ARTICOLI WHERE ARTICOLO = ""NUOVO1"""))
        ' The file is archived in a subfolder of ELAB and is gone from the import folder.
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "ELAB", "BIESSE", "DTV&2026&77&15-12-2026&01786630044&1.xml")))
        Assert.IsFalse(File.Exists(Path.Combine(sCartella, "DTV&2026&77&15-12-2026&01786630044&1.xml")))
    End Sub

    <Test>
    Public Sub LaRigaScartataNonToccaLaGiacenza()
        Assert.AreEqual(10D, Valore("SELECT ESISTENZA FROM ARTICOLI WHERE ARTICOLO = ""SC1"""))
        Assert.AreEqual(0, Valore("SELECT COUNT(*) FROM MOVMAG WHERE ARTICOLO = ""SC1"""))
    End Sub

    <Test>
    Public Sub ArticoloTrovatoColCodiceDelFornitore()
        ' 5 in stock plus 2 received gives 7.
        Assert.AreEqual(7D, Valore("SELECT ESISTENZA FROM ARTICOLI WHERE ARTICOLO = ""X77"""))
        Assert.AreEqual("X77", Valore("SELECT ARTICOLO FROM BOLLED_A WHERE DESCRI = ""Dal fornitore"""))
    End Sub
End Class
