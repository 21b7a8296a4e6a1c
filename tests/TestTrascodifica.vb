Imports System.Xml

' DDT in PDF: il file va al servizio di trascodifica (qui il suo sostituto in stubs/) e torna come
' XML DTV; la lista dei fornitori si filtra sulla prima colonna.
<TestFixture>
Public Class TestTrascodifica
    ''' <summary>
    ''' State shared by the fixture's tests: the environment, the service process and the import
    ''' folder where the PDF is dropped and the XML appears.
    ''' </summary>
    Private oAmb As AmbienteProva
    Private oServizio As Process
    Private sCartella As String

    <OneTimeSetUp>
    Public Sub Prepara()
        ' Port 0 lets the system pick a free loopback port; the listener is stopped right away so
        ' the service can bind that port, and another process could take it in between.
        Dim oLibera As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oLibera.Start()
        Dim nPorta As Integer = CType(oLibera.LocalEndpoint, Net.IPEndPoint).Port
        oLibera.Stop()
        Dim sServizio As String = Path.Combine(AmbienteProva.CartellaRepo(), "stubs", "ServizioTrascodifica", "bin", "Debug", "net10.0", "ServizioTrascodifica.dll")
        ' Starts the service through dotnet with the port and credentials as arguments; standard
        ' output is redirected so the next line can wait on it.
        oServizio = Process.Start(New ProcessStartInfo("dotnet", """" & sServizio & """ " & nPorta & " utente segreta") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the service writes its first line; without this wait the first request
        ' could reach a port nobody listens on yet.
        oServizio.StandardOutput.ReadLine()
        ' The INI section points the transcoding URL at the chosen port, with the same user and
        ' password given to the service on its command line.
        oAmb = New AmbienteProva("[TRASCODIFICA]" & vbLf & "URL=http://127.0.0.1:" & nPorta & vbLf & "UTENTE=utente" & vbLf & "PASSWORD=segreta" & vbLf)
        sCartella = Path.Combine(oAmb.Cartella, "import")
        Directory.CreateDirectory(sCartella)
        ' Stores the import folder as parameter PATH_SCARICO_FILE of IMPORT_DDTACQ, so code that
        ' reads that parameter works in the test's folder.
        Globale.ScriviParametro("IMPORT_DDTACQ", "PATH_SCARICO_FILE", sCartella)
        ' Both suppliers are linked to code "File PDF"; 1234 carries the VAT number later passed
        ' to fChiamaTrascodificaPDF, and both rows feed the supplier list test.
        oAmb.Esegui(2, "INSERT INTO ANAG_FOR (FORNITORE, CODICE2, RAG_SOC1, RAG_SOC2, PART_IVA) VALUES (1234, ""ARGO"", ""ARGO"", ""SRL"", ""08888888888"")",
                       "INSERT INTO ANAG_FOR (FORNITORE, CODICE2, RAG_SOC1, RAG_SOC2, PART_IVA) VALUES (77, ""ROS"", ""ROSSI"", ""SPA"", ""07777777777"")",
                       "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES (1234, ""File PDF"")",
                       "INSERT INTO TAB_TRA_CLIFOR (CLI_FOR, COD_TRA) VALUES (77, ""File PDF"")")
    End Sub

    <OneTimeTearDown>
    Public Sub Chiudi()
        ' Ends the service process started in Prepara, so its port is released when the fixture
        ' finishes.
        oServizio.Kill()
    End Sub

    <Test>
    Public Sub IlPdfTornaComeXmlDtvEVaInOrig()
        ' The PDF holds a supplier line, a DDT number, a date and two article lines; the second
        ' contains an ampersand, which must come back intact in DESC.
        File.WriteAllBytes(Path.Combine(sCartella, "bolla.pdf"),
                           CreaPdf({"ARGO FORNITURE SRL", "DDT N. 55", "Data 15/12/2026", "ART008 Staffa zincata 4 2,50", "ART009 Vite & dado 10 0,20"}))
        ' con la password rifiutata dal servizio la funzione dà False e il PDF resta dov'è
        Globale.WriMyIni("TRASCODIFICA", "PASSWORD", "sbagliata")
        ' RispostaMessaggi is alive while the form works; its Testi list holds the message texts,
        ' as TestVendite reads it.
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.FrmImport
            f.Show()
            Assert.IsFalse(f.fChiamaTrascodificaPDF(sCartella, "bolla.pdf", "08888888888", "ARGO", "01234"))
        End Using
        ' The right password is written back before the second form is built; the check after it
        ' proves the failed call left the PDF in the import folder.
        Globale.WriMyIni("TRASCODIFICA", "PASSWORD", "segreta")
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "bolla.pdf")))
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.FrmImport
            f.Show()
            ' con un token scaduto l'invio fallisce una volta; il successivo chiede un token nuovo
            GetType(CalteVia.FrmImport).GetField("sToken", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, "scaduto")
            ' Both calls use the same form and the same arguments, so this False then True
            ' sequence also requires the failed send not to move the PDF.
            Assert.IsFalse(f.fChiamaTrascodificaPDF(sCartella, "bolla.pdf", "08888888888", "ARGO", "01234"))
            Assert.IsTrue(f.fChiamaTrascodificaPDF(sCartella, "bolla.pdf", "08888888888", "ARGO", "01234"))
        End Using
        Dim oXml As New XmlDocument
        ' The XML name joins with & the prefix DTV, the year, the DDT number, the date with
        ' dashes, the VAT number and the last argument; any change in that scheme breaks this
        ' Load.
        oXml.Load(Path.Combine(sCartella, "DTV&2026&55&15-12-2026&08888888888&01234.xml"))
        Assert.AreEqual({"ART008", "ART009"}, oXml.GetElementsByTagName("ART").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
        Assert.AreEqual("Vite & dado", oXml.GetElementsByTagName("DESC")(1).InnerText)
        ' On success the PDF moves to ORIG, under a subfolder named after the fourth argument,
        ' "ARGO", and is gone from the import folder.
        Assert.IsTrue(File.Exists(Path.Combine(sCartella, "ORIG", "ARGO", "bolla.pdf")))
        Assert.IsFalse(File.Exists(Path.Combine(sCartella, "bolla.pdf")))
    End Sub

    <Test>
    Public Sub IlJsonProteggeVirgoletteEBarre()
        ' The expected strings show Add keeps insertion order, RetString escapes a quote as \" and
        ' a backslash as \\, and after Clear only {} is left.
        Dim j As New CalteVia.clsJson
        j.Add("username", "u")
        j.Add("password", "a""b\c")
        Assert.AreEqual("{""username"":""u"",""password"":""a\""b\\c""}", j.RetString())
        j.Clear()
        Assert.AreEqual("{}", j.RetString())
    End Sub

    <Test>
    Public Sub LaListaFornitoriCercaSullaPrimaColonnaNumerica()
        ' ReDim with bound 7 makes eight slots and only 0 to 6 are filled below; these global
        ' arrays give frmListTab its columns, formats and headings.
        ReDim Globale.V1_listcampi(7), Globale.V1_listchr(7), Globale.V1_listdes(7)
        Dim vCampi() As String = {"FORNITORE", "CODICE2", "RAG_SOC1", "PART_IVA", "COD_FISC", "INDIRIZZO_LEG", "CITTA_LEG"}
        ' Each format pairs with the field at the same index; the first, "05N", goes with
        ' FORNITORE, the numeric column the search box is expected to filter on.
        Dim vFormati() As String = {"05N", "07C", "35S", "11C", "15C", "30C", "30K"}
        For i As Integer = 0 To 6
            Globale.V1_listcampi(i) = vCampi(i)
            Globale.V1_listchr(i) = vFormati(i)
            Globale.V1_listdes(i) = vCampi(i)
        Next
        ' The join keeps only suppliers linked to "File PDF", and ORDER BY RAG_SOC1 puts ARGO
        ' before ROSSI; the third column joins RAG_SOC1 and RAG_SOC2 with a space.
        Globale.sSQLpass = " SELECT A.FORNITORE, A.CODICE2, A.RAG_SOC1 + ' ' + A.RAG_SOC2, A.PART_IVA, A.COD_FISC, A.INDIRIZZO_LEG, A.CITTA_LEG " &
                           " FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR WHERE B.COD_TRA = ""File PDF"" ORDER BY A.RAG_SOC1 "
        ' il testo passato va nella casella già all'apertura
        Using f As New valvaNor.frmListTab With {.sCercaPass = "ARGO", .sTipoDbPass = 2}
            ' With "ARGO" preset, both suppliers still appear, so the preset text does not filter
            ' out ROSSI at opening; row 0 shows "ARGO SRL".
            f.Show()
            Assert.AreEqual(2, f.DgListTab.Rows.Count)
            Assert.AreEqual("ARGO SRL", f.DgListTab.Rows(0).Cells(2).Value)
            ' Setting the text filters the grid right away; "1234" keeps only supplier 1234, whose
            ' first cell stays a number.
            f.txtCerca.Text = "1234"
            Assert.AreEqual(1, f.DgListTab.Rows.Count)
            Assert.AreEqual(1234, f.DgListTab.Rows(0).Cells(0).Value)
            ' un numero con la virgola decimale
            f.txtCerca.Text = "1234,0"
            ' "1234,0" still keeps one row, so the search reads the text as a number with comma
            ' decimals, not as a string.
            Assert.AreEqual(1, f.DgListTab.Rows.Count)
        End Using
    End Sub
End Class
