Imports System.IO.Compression
Imports System.Xml

' FrmImport, cartella locale: ogni tracciato riconosciuto dalla scansione diventa un XML DTV e
' l'originale va in ORIG\<tracciato>; l'elenco legge i nomi DTV.
<TestFixture>
Public Class TestImportazione
    Private oAmb As AmbienteProva

    <OneTimeSetUp>
    Public Sub Prepara()
        oAmb = New AmbienteProva()
        ' Position i gives supplier i+1, and that code is the last number in each expected XML
        ' name. The two layouts whose names end in &5 share supplier 5.
        Dim vPiva() As String = {"01786630044", "00582110045", "00526610019", "01743040063", "00689730133", "00607500048", "00539530048", "08888888888", "09876543210"}
        For i As Integer = 0 To vPiva.Length - 1
            oAmb.Esegui(2, "INSERT INTO ANAG_FOR (FORNITORE, RAG_SOC1, PART_IVA) VALUES (" & (i + 1) & ", ""FORNITORE " & (i + 1) & """, """ & vPiva(i) & """)")
        Next
        ' Only supplier 8 is linked to a layout here.
        oAmb.Esegui(2, "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES (8, ""ARGODDT"")")
        Using f As New CalteVia.FrmImport
            ' Called once before any test, on a form that is never shown.
            f.VerificaTracciatiCliFor()
        End Using
    End Sub

    ' riga a larghezza fissa: coppie (colonna, da 1, e testo)
    Private Shared Function Riga(ByVal ParamArray vCampi() As Object) As String
        ' Starts from a 300-character line of spaces, copies each text at its 1-based column and
        ' trims trailing spaces. Example: Riga(1, "T", 2, "0001234") gives T0001234. Text reaching
        ' past column 300 makes CopyTo throw.
        Dim vCar(299) As Char
        For i As Integer = 0 To vCar.Length - 1
            vCar(i) = " "c
        Next
        For i As Integer = 0 To vCampi.Length - 1 Step 2
            CStr(vCampi(i + 1)).CopyTo(0, vCar, CInt(vCampi(i)) - 1, CStr(vCampi(i + 1)).Length)
        Next
        Return New String(vCar).TrimEnd()
    End Function

    Private Shared Function Campi(ByVal nCampi As Integer, ByVal ParamArray vValori() As Object) As String
        ' Creates nCampi empty fields, then fills them from pairs of 0-based index and value,
        ' joined with semicolons. Example: Campi(3, 1, "x") gives ";x;".
        Dim v(nCampi - 1) As String
        For i As Integer = 0 To v.Length - 1
            v(i) = ""
        Next
        For i As Integer = 0 To vValori.Length - 1 Step 2
            v(CInt(vValori(i))) = CStr(vValori(i + 1))
        Next
        Return String.Join(";", v)
    End Function

    Private Shared Function Contenuto(ByVal sTracciato As String) As String()
        ' Gives sample file lines for each layout, each with a known article code. The Else branch
        ' serves the last test case.
        Select Case sTracciato
            Case "BIESSE"
                Return {Riga(1, "T", 2, "0001234", 9, "15/12/26", 17, "01786630044"),
                        Riga(1, "C", 2, "0001234", 9, "ART001", 24, "Tubo & raccordo", 54, "NR", 57, "2,00", 65, "10,00", 96, "20,00", 107, "22")}
            Case "IDG"
                Return {Riga(1, "HDBOL", 22, "B123", 42, "2026-12-15"),
                        Riga(3, "ABC", 6, "ART002", 22, "Valvola", 93, "5,50", 111, "22", 116, "3", 134, "PZ")}
            Case "ELETROGR01"
                Return {"Des.Tipo Docum.;Num.Documento;Data Docum.;Numero Rifer.;Data Rifer.;Altro",
                        Campi(50, 0, "Documento di trasporto", 1, "E77", 2, "15/12/2026", 31, "ABC", 32, "ART003", 33, "MET003", 34, "Cavo",
                              35, "MT", 36, "10", 37, "1,5", 38, "0", 39, "0", 40, "0", 45, "1,5", 46, "15", 49, "22")}
            Case "DEMO"
                Return {Riga(1, "C", 41, "DOC000000123", 53, "20261215"),
                        Riga(1, "D", 141, "ABC", 144, "ART004", 173, "Lampada", 208, "NR", 216, "00000300", 228, "00000012500", 242, "1000", 246, "0000000003375", 264, "22"),
                        Riga(1, "D", 141, "ABC", 144, "ART014", 173, "Omaggio", 208, "NR")}
            Case "SACCHI"
                Return {Riga(1, "XX", 4, "D", 6, "20260000123", 17, "20261215", 25, "0001", 39, "ABC", 42, "ART005", 59, "Raccordo", 119, "PZ",
                             121, "00000004", 129, "000", 132, "00000002", 140, "50000")}
            Case "SACCHI2025"
                Return {"Numero DDT;Numero consegna;Codice Destinazione Merce;Descrizione Destinazione Merce;Filiale;Tipo di consegna;Data Documento;numero riga;Numero Protocollo;Codice Articolo;Descrizione Articolo;Unita di misura dell'articolo;Quantita consegnata;Valore netto",
                        "12345;1;D1;Destinazione;F1;T;20251215;1;P1;ABCART009;Tubo rame;MT;12.5;40.00"}
            Case "EMMEPI"
                Return {"BH testata",
                        Riga(1, "BD", 3, "M100", 23, "15/12/2026", 36, "ABC", 39, "ART006", 69, "Interruttore & presa", 169, "ABC", 172, "ABC", 175, "MET006",
                             205, "PZ", 207, "2", 222, "7,5", 237, "0", 255, "7,5", 270, "15", 285, "22")}
            Case "IDROCENTRO"
                Return {Riga(1, "01", 13, "20261215", 21, "000000045", 30, "IDRO"),
                        Riga(1, "02", 7, "ART007", 22, "Rubinetto", 52, "NR", 54, "0000003", 61, "00", 63, "00000000010", 74, "00000", 92, "22", 140, "00000000030", 151, "00"), ""}
            Case Else ' ARGO
                Return {"ARGO FORNITURE SRL", "Documento N. : A-55", "Data   : 15/12/2026", "Destinatario: AZIENDA DI PROVA",
                        "Vettore/Articolo  Descrizione           UM  Quantita  Prezzo   Importo  IVA",
                        "----------------  --------------------  --  --------  -------  -------  ---",
                        "ART008            Staffa zincata        PZ  4         2,50     10,00    22", ""}
        End Select
    End Function

    Private Function NuovaCartella() As String
        ' Each call makes a fresh GUID-named folder, so each scan sees only the file written for
        ' it.
        Dim s As String = Path.Combine(oAmb.Cartella, "imp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(s)
        Return s
    End Function

    Private Shared Sub Scansione(ByVal sCartella As String)
        ' The form is created but not shown, and AnalizzapathLocale is called directly on the
        ' typed path.
        Using f As New CalteVia.FrmImport
            f.TxtPathLocale.Text = sCartella
            f.AnalizzapathLocale()
        End Using
    End Sub

    ''' <summary>
    ''' Arguments are the layout, the file name written, the expected DTV name and the expected
    ''' first article. One expected name has an empty date slot, and two have no date slot at all.
    ''' </summary>
    <TestCase("BIESSE", "bs.txt", "DTV&2026&0001234&&01786630044&1.xml", "ART001")>
    <TestCase("IDG", "idg_bol_1.txt", "DTV&2026&B123&15-12-2026&00582110045&2.xml", "ART002")>
    <TestCase("ELETROGR01", "eg.csv", "DTV&2026&E77&15-12-2026&00526610019&3.xml", "ART003")>
    <TestCase("DEMO", "DDT_DOC000000123.txt", "DTV&2026&DOC000000123&15-12-2026&01743040063&4.xml", "ART004")>
    <TestCase("SACCHI", "sacchi.txt", "DTV&2026&0000123&00689730133&5.xml", "ART005")>
    <TestCase("SACCHI2025", "sacchi2025.csv", "DTV&2025&12345&00689730133&5.xml", "ART009")>
    <TestCase("EMMEPI", "emmepi.txt", "DTV&2026&M100&15-12-2026&00607500048&6.xml", "ART006")>
    <TestCase("IDROCENTRO", "idro.txt", "DTV&2026&000000045&00539530048&7.xml", "ART007")>
    <TestCase("ARGO", "argo.txt", "DTV&2026&A-55&15-12-2026&08888888888&8.xml", "ART008")>
    Public Sub OgniTracciatoDiventaUnXmlDtv(ByVal sTracciato As String, ByVal sFile As String, ByVal sXml As String, ByVal sArticolo As String)
        Dim sCartella As String = NuovaCartella()
        File.WriteAllLines(Path.Combine(sCartella, sFile), Contenuto(sTracciato))
        Scansione(sCartella)

        Dim oXml As New XmlDocument
        oXml.Load(Path.Combine(sCartella, sXml))
        Assert.AreEqual(sArticolo, oXml.GetElementsByTagName("RIGA")(0)("ART").InnerText.Trim())
        ' ogni riga ha il suo articolo (una riga vuota in fondo al file non ne aggiunge una)
        Assert.IsFalse(oXml.GetElementsByTagName("ART").Cast(Of XmlNode)().Any(Function(n) n.InnerText.Trim() = ""))
        ' Originals of the 2025 CSV layout are archived in the same ORIG folder as the older
        ' fixed-width layout.
        Dim sOrig As String = If(sTracciato = "SACCHI2025", "SACCHI", sTracciato)
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "ORIG", sOrig, sFile)), "originale in ORIG/" & sOrig)
        ' The original is moved out of the scanned folder, not copied.
        Assert.IsFalse(File.Exists(Path.Combine(sCartella, sFile)))
    End Sub

    <Test>
    Public Sub LoZipSiApreEIlTestoSiConverte()
        Dim sCartella As String = NuovaCartella()
        ' The zip holds one upper-case entry with the same lines as the first fixed-width case.
        ' Closing the archive writes it to disk before the scan.
        Using z As ZipArchive = ZipFile.Open(Path.Combine(sCartella, "bolle.zip"), ZipArchiveMode.Create)
            Using w As New StreamWriter(z.CreateEntry("BS.TXT").Open())
                For Each s As String In Contenuto("BIESSE")
                    w.WriteLine(s)
                Next
            End Using
        End Using
        Scansione(sCartella)
        ' The archive itself goes to ORIG, and its extracted entry goes to the layout's subfolder.
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "ORIG", "bolle.zip")))
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "ORIG", "BIESSE", "BS.TXT")))
        Dim oXml As New XmlDocument
        oXml.Load(Path.Combine(sCartella, "DTV&2026&0001234&&01786630044&1.xml"))
        ' The & from the source text is escaped in the XML and reads back as &.
        Assert.AreEqual("Tubo & raccordo", oXml.GetElementsByTagName("DESC")(0).InnerText.Trim())
    End Sub

    <Test>
    Public Sub ElencoLeggeITreNomiDtvEIPdf()
        Using f As New CalteVia.FrmImport
            ' Three DTV names, one without a date and one prefixed with #, and a PDF.
            f.CaricaElencoFile(New List(Of String) From {"/x/DTV&2026&0001234&15-12-2026&01786630044&1.xml", "/x/DTV&2026&0000123&00689730133&5.xml",
                                                          "/x/#DTV&2026&77&09876543210&0.xml", "/x/bolla.pdf"}, "LOCAL")
            Dim dt As DataTable = CType(f.dgDoc.DataSource, DataTable)
            ' The supplier is found from the VAT number in the name. Rows without one show a
            ' placeholder text, removed here so they compare as empty.
            Assert.AreEqual({"FORNITORE 1", "FORNITORE 5", "FORNITORE 9", ""}, dt.AsEnumerable().Select(Function(r) r("Fornitore").ToString().Replace("Scegli il fornitore", "")).ToArray())
            Assert.AreEqual({"BSDDT", "SACCHIDDT", "", ""}, dt.AsEnumerable().Select(Function(r) r("Trac").ToString()).ToArray())
            ' The # prefix marks a downloaded file as FTP, and the PDF gets *LOCAL.
            Assert.AreEqual({"LOCAL", "LOCAL", "FTP", "*LOCAL"}, dt.AsEnumerable().Select(Function(r) r("Modalita").ToString()).ToArray())
            Assert.AreEqual({"01786630044", "00689730133", "09876543210", ""}, dt.AsEnumerable().Select(Function(r) r("PivaFornitore").ToString()).ToArray())
            ' Number and date are read from the first name's fields, and PathFile is its directory
            ' part.
            Assert.AreEqual("N. 0001234 del 15/12/2026", dt.Rows(0)("Riferimenti"))
            Assert.AreEqual("/x", dt.Rows(0)("PathFile"))
        End Using
    End Sub

    <Test>
    Public Sub LaCartellaSceltaVieneLettaEdElencata()
        Dim sCartella As String = NuovaCartella()
        File.WriteAllText(Path.Combine(sCartella, "bolla.pdf"), "")
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.FrmImport
            f.Show()
            f.TxtPathLocale.Text = sCartella
            ' PictureBox has no PerformClick, so the protected Control.OnClick is invoked by
            ' reflection to raise its Click event.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.PictureBox4, {EventArgs.Empty})
            Dim dt As DataTable = CType(f.dgDoc.DataSource, DataTable)
            ' A folder holding only a PDF still gives one listed row, pointing at that folder.
            Assert.AreEqual({sCartella}, dt.AsEnumerable().Select(Function(r) r("PathFile").ToString()).ToArray())
        End Using
    End Sub

    <Test>
    Public Sub VerificaXmlProteggeLaEcommercialeUnaVolta()
        Using f As New CalteVia.FrmImport
            ' Worked example: the bare & becomes &amp; and the existing &amp; is left alone. < >
            ' and quotes are untouched, and the ChrW(1) control character is removed.
            Assert.AreEqual("A &amp; B &amp; C <x> ""y""", f.VerificaXml("A & B &amp; C <x> ""y""" & ChrW(1)))
            ' un elemento vuoto (DESC di una riga senza descrizione) resta testo vuoto
            Assert.AreEqual("", CalteVia.CalteViaGlobal.xmlT2T(""))
        End Using
    End Sub
End Class
