Imports System.Xml

' Scambio B2B per FTP: frmExpDDT carica i DDT di vendita nella cartella del cliente, FrmImport
' scarica quelli della società come #DTV.
<TestFixture>
Public Class TestB2B
    Private oFtp As ServerFtp
    Private oAmb As AmbienteProva

    <OneTimeSetUp>
    Public Sub Prepara()
        oFtp = New ServerFtp()
        ' The FTP server is started first, so the ini given to AmbienteProva carries its port and
        ' credentials.
        oAmb = New AmbienteProva(oFtp.Ini())
    End Sub

    <OneTimeTearDown>
    Public Sub Chiudi()
        ' Stops the pyftpdlib process.
        oFtp.Dispose()
    End Sub

    <Test>
    Public Sub EsportaIlDdtNellaCartellaDelCliente()
        ' Customer 20's VAT number becomes the remote folder under B2B. The first line's
        ' description contains & to exercise XML escaping.
        oAmb.Esegui(2, "INSERT INTO ANAG_CLI (CLIENTE, RAG_SOC1, PART_IVA, OBSOLETO) VALUES (20, ""CLIENTE B"", ""12300000000"", 0)",
                       "INSERT INTO BOLLET (ANNO, NRO_REG, CLIENTE, NRO_DOC, DATA_REG) VALUES (""2026"", 3, 20, ""3"", " & Globale.DtoN("10/11/2026") & ")",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, NRIGA, MARCA, ARTICOLO, DESCRI, QTA, PREZZO, NDEC) VALUES (""2026"", 3, 1, ""ABC"", ""TUBO1"", ""Tubo & raccordo"", 3, 4.5, ""2"")",
                       "INSERT INTO BOLLED (ANNO, NRO_REG, NRIGA, MARCA, ARTICOLO, QTA, PREZZO, NDEC) VALUES (""2026"", 3, 2, ""ABC"", ""RAC1"", 2, 1.25, ""2"")")
        Using oRisposte As New RispostaMessaggi, f As New CalteVia.frmExpDDT
            f.Show()
            f.cmdCerca.PerformClick()
            ' Only the one delivery note inserted above is found.
            Assert.AreEqual(1, f.lstDDT.Items.Count)
            f.lstDDT.Items(0).Checked = True
            f.C_Esporta.PerformClick()

            Dim oXml As New XmlDocument
            ' The exported file is read straight from the server's root folder under B2B/<customer
            ' VAT>. Its name is built from year 2026 and register number 3.
            oXml.Load(Path.Combine(oFtp.Cartella, "B2B", "12300000000", "DTV&2026&3&01234567890&0.xml"))
            Assert.AreEqual(2, oXml.GetElementsByTagName("RIGA").Count)
            Assert.AreEqual("Tubo & raccordo", oXml.GetElementsByTagName("DESC")(0).InnerText)
            Globale.CreaRsAdo("SELECT DATA_SPED FROM BOLLET WHERE NRO_REG = 3", 2)
            ' A successful export stamps DATA_SPED with today's date.
            Assert.AreEqual(Date.Today, Globale.dtAdo.Rows(0)("DATA_SPED"))

            ' il DDT spedito e non ancora importato dal cliente risulta in attesa (immagine 0)
            f.rbDDTTutti.Checked = True
            f.cmdCerca.PerformClick()
            Assert.AreEqual(0, f.lstDDT.Items(0).ImageIndex)
            ' importato dal cliente (il suo frmImpDDT lo sposta in ELAB/) risulta verde
            Dim sCliente As String = Path.Combine(oFtp.Cartella, "B2B", "12300000000")
            ' The file is moved into ELAB directly on the server folder, and the next search must
            ' then show image 1.
            Directory.CreateDirectory(Path.Combine(sCliente, "ELAB"))
            File.Move(Path.Combine(sCliente, "DTV&2026&3&01234567890&0.xml"), Path.Combine(sCliente, "ELAB", "DTV&2026&3&01234567890&0.xml"))
            f.cmdCerca.PerformClick()
            Assert.AreEqual(1, f.lstDDT.Items(0).ImageIndex)

            ' il mese scelto limita la ricerca alle date di registrazione di quel mese
            f.txtAnno.Text = "2026"
            ' DATA_REG is 10/11/2026, so October finds nothing and November finds the one note.
            f.cmbMese.SelectedItem = "Ottobre"
            f.cmdCerca.PerformClick()
            Assert.AreEqual(0, f.lstDDT.Items.Count)
            f.cmbMese.SelectedItem = "Novembre"
            f.cmdCerca.PerformClick()
            Assert.AreEqual(1, f.lstDDT.Items.Count)
        End Using
    End Sub

    <Test>
    Public Sub ScaricaIDdtDellaSocietaConIlCancelletto()
        Dim sRemota As String = Path.Combine(oFtp.Cartella, "B2B", "01234567890")
        Directory.CreateDirectory(sRemota)
        ' The file sits under the company's own VAT folder and is named without #.
        File.WriteAllText(Path.Combine(sRemota, "DTV&2026&9&09999999999&0.xml"), "<dataroot/>")
        Dim sLocale As String = Path.Combine(oAmb.Cartella, "cloud")
        Directory.CreateDirectory(sLocale)
        ' il primo avvio cifra la password in chiaro dell'ini; il secondo la decifra per collegarsi
        Using f As New CalteVia.FrmImport
            f.Show()
        End Using
        ' After the first run the plain password is emptied in the ini and an encrypted value is
        ' stored in its place.
        Assert.AreEqual("", Globale.GetMyIni("CONNESSIONE", "FTPPWD"))
        Assert.AreNotEqual("", Globale.GetMyIni("CONNESSIONE", "FTPPWDCRYPT"))
        Using f As New CalteVia.FrmImport
            f.Show()
            f.TxtPathLocale.Text = sLocale
            ' Downloading into the local folder adds # in front of the file name, and the listed
            ' row is marked as coming from FTP.
            f.C_VerificaFtp.PerformClick()
            Assert.IsTrue(File.Exists(Path.Combine(sLocale, "#DTV&2026&9&09999999999&0.xml")))
            Assert.AreEqual("FTP", CType(f.dgDoc.DataSource, DataTable).Rows(0)("Modalita"))
        End Using
    End Sub
End Class
