' Exports delivery notes, read from the BOLLET header and BOLLED row tables, as one XML file per
' note and uploads each file over FTP into a folder named after the customer's VAT or fiscal code,
' then stamps the note as sent. On load the form fills the customer combo from a fixed list of
' enabled tax codes, reads the company tax code and tests the FTP connection. cmdCerca_Click runs
' the filtered query, fills the parallel vs* arrays and, for notes already sent, checks the server
' to set each row's status icon. C_Esporta_Click writes the XML for the checked rows into the
' local staging folder, uploads them and sets DATA_SPED. leggiParametriFtp_B2B refreshes the FTP
' settings before each connection, and a " " CustomFormat on the date pickers means no date
' filter.
Imports System.IO
Imports valvaNor.Utilities
Imports valvaNor
Public Class frmExpDDT

    ' Variabili generali
    Dim vCliAbilitati() As String
    ''' <summary>
    ''' Customer codes in the same order as vCliRsoc and the combo entries, with one spare slot left
    ''' at the end by CaricaClienti.
    ''' </summary>
    Dim vCliCod() As Int32
    Dim vCliRsoc() As String
    ''' <summary>
    ''' Selected customer code; 0 means none, and the search then covers every enabled customer.
    ''' </summary>
    Dim nCliente As Integer

    ' Vars Gestione XML e scarico
    Dim sFileDDT As String
    ''' <summary>
    ''' Local staging folder ending in a backslash, so file names are appended to it directly.
    ''' </summary>
    Dim sPathScarico As String
    Dim sFileZip As String

    ''' <summary>
    ''' Company VAT number, or its fiscal code when the VAT number is blank; it goes into every file
    ''' name and names the FTP test folder.
    ''' </summary>
    Dim sPartIvaSoc As String
    Dim sCodSocieta As String

    ' variabili per upload ftp
    Dim vsFileCheck() As String
    ''' <summary>
    ''' File names written by the export and, at the same index, the customer folder each one is
    ''' uploaded to.
    ''' </summary>
    Dim vsFileCreati() As String
    Dim vsPathClienti() As String
    ''' <summary>
    ''' Parallel arrays filled by cmdCerca, one entry per note found, where the index equals the
    ''' list row; C_Esporta rebuilds vsAnnoDDT and vsNroRegDDT from index 0 to hold only the
    ''' exported notes.
    ''' </summary>
    Dim vsAnnoDDT() As String
    Dim vsNroRegDDT() As String
    Dim vsDataRegDDT() As String
    Dim vsNroDocDDT() As String
    Dim vsDataDocDDT() As String
    Dim vsClienteDDT() As String
    Dim vsDataEspDDT() As String


    ' variabili per controllo connessione ftp
    Dim sServerFTP As String
    Dim sUteFTP As String
    Dim sPwdFTP As String
    Dim sPwdCryptFTP As String
    Dim sUsePassive As String
    Dim sPathB2B As String


    ''' <summary>
    ''' The FTP test runs last because it needs sPathScarico and sPartIvaSoc, which are set earlier
    ''' in this handler.
    ''' </summary>
    Private Sub frmExpDDT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Carico elenco clienti
        CaricaClienti()
        nCliente = 0

        ' Leggo i parametri di connessione FTP
        txtPathFtp.Text = "www.pelsavia.it/B2B/"

        ' Str adds a leading space to positive numbers, which is why the month handler trims this
        ' text.
        txtAnno.Text = Str(Year(Now))

        ' Inizializzo directory, file e server di scarico
        imgFtp.Image = ImageList2.Images(0)
        lblConnFtp.Text = "Verifica stato connessione FTP in corso ..."
        sPathScarico = Environ("USERPROFILE") & "\SpTmp\"
        ' Dir returns an empty string when the folder does not exist, so the folder is created
        ' only on first use.
        If Dir(sPathScarico, FileAttribute.Directory) = "" Then
            System.IO.Directory.CreateDirectory(sPathScarico)
        End If

        ' Inizializzo inde progress bar
        tsPb1.Visible = False
        tsLblFase.Text = ""

        ' Blocco la data di controllo
        txtDataDa.Format = DateTimePickerFormat.Custom
        txtDataDa.CustomFormat = " "
        txtDataA.Format = DateTimePickerFormat.Custom
        txtDataA.CustomFormat = " "

        ' Reperisco la partita iva della società
        sCodSocieta = Globale.GetMyIni("MAIN", "SOCIETA")

        sSQL = "SELECT * FROM SOCIETA  "
        sSQL = sSQL & " WHERE SOCIETA = " & T2DB(sCodSocieta)
        CreaRsAdo(sSQL, 2, False)

        ' When no company row is found, sPartIvaSoc keeps whatever value it already had.
        If dtAdo.Rows.Count > 0 Then
            sPartIvaSoc = DBT2T(dtAdo, 0, "PARTIVA")
            If sPartIvaSoc.Trim = "" Then
                sPartIvaSoc = DBT2T(dtAdo, 0, "COD_FIS")
            End If
        End If

        dtAdo.Dispose()

        ' Leggo i parametri di connessione FTP
        leggiParametriFtp_B2B()


    End Sub


    ''' <summary>
    ''' Builds the OR list of enabled tax codes and loads the matching active customers, ordered by
    ''' name, into the combo.
    ''' </summary>
    Public Sub CaricaClienti()

        ' Cerco i clienti abilitati al download degli ordini
        CercaClientiAbilitati()

        Dim sWhereCli As String = ""
        For i As Integer = 0 To vCliAbilitati.Count - 1
            If IsNumeric(vCliAbilitati(i)) Then
                sWhereCli = sWhereCli & " OR PART_IVA = " & T2DB(vCliAbilitati(i))
            Else
                sWhereCli = sWhereCli & " OR COD_FISC = " & T2DB(vCliAbilitati(i))
            End If
        Next

        ReDim vCliCod(0)
        ReDim vCliRsoc(0)

        Dim iCount As Integer
        iCount = 1

        sSQL = "SELECT CLIENTE , RAG_SOC1, RAG_SOC2 FROM ANAG_CLI "
        sSQL = sSQL & " WHERE OBSOLETO = 0 "

        If sWhereCli <> "" Then
            ' Mid from position 4 drops the leading " OR" so the list starts with the first
            ' condition.
            sSQL = sSQL & " AND (" & Mid(sWhereCli, 4) & ") "
        End If
        sSQL = sSQL & " ORDER BY RAG_SOC1 "

        CreaRsAdo(sSQL, 2, False)

        iCount = 0
        Do While iCount < dtAdo.Rows.Count

            ' Each pass keeps one slot beyond the filled one; with 3 rows UBound ends at 3,
            ' indexes 0 to 2 are filled, and the loop below adds 3 entries.
            ReDim Preserve vCliCod(iCount + 1)
            ReDim Preserve vCliRsoc(iCount + 1)

            vCliCod(iCount) = dtAdo.Rows(iCount).Item("CLIENTE")
            vCliRsoc(iCount) = dtAdo.Rows(iCount).Item("RAG_SOC1") & " " & dtAdo.Rows(iCount).Item("RAG_SOC2")
            iCount = iCount + 1
        Loop
        ' When no customer matches, UBound is 0 and this loop adds nothing.
        For iCount = 0 To UBound(vCliCod) - 1
            cmbCliente.Items.Add(vCliRsoc(iCount))
        Next

    End Sub


    Private Sub cmbCliente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCliente.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor

        ' A blank entry leaves nCliente as it was.
        If cmbCliente.SelectedItem.ToString.Trim = "" Then

        Else
            ' The combo order matches vCliCod, so the selected index maps straight to the customer
            ' code.
            nCliente = vCliCod(cmbCliente.SelectedIndex)
        End If

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Replaces the list with four fixed tax codes, with no database lookup.
    ''' </summary>
    Public Sub CercaClientiAbilitati()

        ReDim vCliAbilitati(-1)

        ReDim vCliAbilitati(3)
        vCliAbilitati(0) = "02846820047"
        vCliAbilitati(1) = "12300000000"
        vCliAbilitati(2) = "12300000001"
        vCliAbilitati(3) = "02723580045"

    End Sub


    ''' <summary>
    ''' Phase one writes an XML file for each checked row that still exists; phase two uploads the
    ''' files and stamps DATA_SPED only for those that uploaded.
    ''' </summary>
    Private Sub C_Esporta_Click(sender As Object, e As EventArgs) Handles C_Esporta.Click

        If lstDDT.CheckedItems.Count = 0 Then
            MsgBox("Selezionare almeno un DDT da esportare", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ReDim vsFileCreati(-1)
        ReDim vsPathClienti(-1)


        tsLblFase.Text = "Preparazione DDT selezionati per l'esportazione"
        tsPb1.Visible = True
        tsPb1.Value = 0
        ' One step per checked row plus one spare, so the bar never reaches its end during phase
        ' one.
        tsPb1.Maximum = lstDDT.CheckedItems.Count + 1
        Me.Refresh()

        Dim iNum As Integer = 0

        For Each lst As ListViewItem In lstDDT.CheckedItems

            tsPb1.Value = tsPb1.Value + 1

            Dim sAnno As String
            Dim sNumReg As String

            Dim sPartIvaCli As String
            Dim iCliente As Integer

            ' The row text is "year number" as built by cmdCerca: the first four characters are
            ' the year and the trimmed rest is the register number.
            sAnno = Mid(lst.Text, 1, 4)
            sNumReg = Trim(Mid(lst.Text, 5))

            sSQL = "SELECT * FROM BOLLET  "
            sSQL = sSQL & " WHERE ANNO = " & T2DB(sAnno)
            sSQL = sSQL & " AND NRO_REG = " & sNumReg
            CreaRsAdo(sSQL, 2, False)

            ' A note that no longer exists is skipped, so it gets no file, no upload and no stamp.
            If dtAdo.Rows.Count > 0 Then

                iAdo = 0
                ScriviLOG("MSG iado: " & iAdo.ToString & " row.count: " & dtAdo.Rows.Count, LogMSG)

                ' The name must match the one cmdCerca builds into vsFileCheck, or the status
                ' check will not find the uploaded file.
                sFileDDT = "DTV&" & DBT2T(dtAdo, iAdo, "ANNO") & "&" & _
                           dbN2T(dtAdo, iAdo, "NRO_REG", "0") & "&" & _
                           sPartIvaSoc & "&0.xml"

                iCliente = dbN2N(dtAdo, iAdo, "CLIENTE")

                Dim sCliente As String
                sPartIvaCli = ""
                sCliente = ""

                sSQL = "SELECT * FROM ANAG_CLI  "
                sSQL = sSQL & " WHERE CLIENTE = " & iCliente
                CreaRsAdo3(sSQL, 2)

                If dtAdo3.Rows.Count > 0 Then
                    sPartIvaCli = DBT2T(dtAdo3, 0, "PART_IVA")
                    sCliente = DBT2T(dtAdo3, 0, "RAG_SOC1") & " " & DBT2T(dtAdo3, 0, "RAG_SOC2")
                    ' Same rule as for the company: the VAT number first, then the fiscal code;
                    ' both stay blank if the customer row is missing.
                    If sPartIvaCli.Trim = "" Then
                        sPartIvaCli = DBT2T(dtAdo3, 0, "COD_FISC")
                    End If
                End If
                dtAdo3.Dispose()

                ' iNum advances only for notes that were found, so the four arrays stay aligned
                ' index by index.
                ReDim Preserve vsFileCreati(iNum)
                ReDim Preserve vsPathClienti(iNum)
                ReDim Preserve vsAnnoDDT(iNum)
                ReDim Preserve vsNroRegDDT(iNum)

                vsFileCreati(iNum) = sFileDDT
                vsPathClienti(iNum) = sPartIvaCli
                vsAnnoDDT(iNum) = DBT2T(dtAdo, iAdo, "ANNO")
                vsNroRegDDT(iNum) = dbN2T(dtAdo, iAdo, "NRO_REG", "0")

                iNum = iNum + 1

                Dim wr As IO.StreamWriter
                ' This StreamWriter overload replaces any existing file and writes UTF-8, matching
                ' the XML declaration.
                wr = New System.IO.StreamWriter(sPathScarico & sFileDDT)
                wr.WriteLine("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""no"" ?>")
                wr.WriteLine("<dataroot>")
                wr.WriteLine("<NUM_DOC>" & DBT2T(dtAdo, iAdo, "NRO_DOC") & "</NUM_DOC>")
                wr.WriteLine("<DATA_DOC>" & DB2DATE(dtAdo, iAdo, "DATA_DOC") & "</DATA_DOC>")

                wr.WriteLine("<dettagli>")

                ' The BOLLED rows of the same year and register number, in NRIGA order, become the
                ' RIGA elements.
                sSQL = "SELECT * FROM BOLLED "
                sSQL = sSQL & " WHERE ANNO = " & T2DB(DBT2T(dtAdo, iAdo, "ANNO"))
                sSQL = sSQL & " AND   NRO_REG = " & dbN2T(dtAdo, iAdo, "NRO_REG", "0")
                sSQL = sSQL & " ORDER BY NRIGA "
                CreaRsAdo2(sSQL, 2)

                Dim sMarca As String
                Dim sArt As String
                Dim sCodIva As String
                Dim sDesc_Art As String
                Dim sNdec As String

                iAdo2 = 0
                Do While iAdo2 < dtAdo2.Rows.Count

                    wr.WriteLine("<RIGA>")

                    sMarca = DBT2T(dtAdo2, iAdo2, "MARCA")
                    sArt = DBT2T(dtAdo2, iAdo2, "ARTICOLO")

                    ' "&" is written as "&amp;" in codes and descriptions, so the XML stays valid
                    wr.WriteLine("<MARCA>" & Replace(sMarca, "&", "&amp;") & "</MARCA>")
                    wr.WriteLine("<ART>" & Replace(sArt, "&", "&amp;") & "</ART>")

                    sDesc_Art = DBT2T(dtAdo2, iAdo2, "DESCRI")
                    sDesc_Art = Replace(sDesc_Art, "&", "&amp;")
                    ' Angle brackets in descriptions are turned into "-" instead of being escaped.
                    sDesc_Art = Replace(sDesc_Art, "<", "-")
                    sDesc_Art = Replace(sDesc_Art, ">", "-")
                    wr.WriteLine("<DESC>" & sDesc_Art & "</DESC>")
                    wr.WriteLine("<UN_MIS>" & DBT2T(dtAdo2, iAdo2, "UN_MIS") & "</UN_MIS>")
                    wr.WriteLine("<QTA>" & dbN2T(dtAdo2, iAdo2, "QTA", "0") & "</QTA>")

                    ' The last argument of dbN2T comes from the row's NDEC for the two price
                    ' fields and is a fixed "2" for the discounts and the net.
                    sNdec = DBT2T(dtAdo2, iAdo2, "NDEC")

                    wr.WriteLine("<PREZZO>" & dbN2T(dtAdo2, iAdo2, "PREZZO", sNdec) & "</PREZZO>")
                    wr.WriteLine("<SC1>" & dbN2T(dtAdo2, iAdo2, "SCONTO", "2") & "</SC1>")
                    wr.WriteLine("<SC2>" & dbN2T(dtAdo2, iAdo2, "SCONTO2", "2") & "</SC2>")
                    wr.WriteLine("<SC3>" & dbN2T(dtAdo2, iAdo2, "SCONTO3", "2") & "</SC3>")
                    wr.WriteLine("<PREZZO_SC>" & dbN2T(dtAdo2, iAdo2, "PREZZO_UNIT_SC", sNdec) & "</PREZZO_SC>")
                    wr.WriteLine("<NETTO>" & dbN2T(dtAdo2, iAdo2, "NETTO", "2") & "</NETTO>")

                    sCodIva = DBT2T(dtAdo2, iAdo2, "CODIVA")

                    ' The row's VAT code is turned into its rate; an unknown code gives an IVA
                    ' element holding a single space.
                    SQL = "SELECT ALIQUOTA FROM TAB_PERIVA WHERE CODICE = " & T2DB(sCodIva)
                    CreaRsAdo3(SQL, 1)
                    If dtAdo3.Rows.Count > 0 Then
                        wr.WriteLine("<IVA>" & dbN2T(dtAdo3, 0, "ALIQUOTA", "0") & "</IVA>")
                    Else
                        wr.WriteLine("<IVA> </IVA>")
                    End If
                    dtAdo3.Dispose()

                    ' dati sull'articolo
                    If sMarca.Trim <> "" And sArt.Trim <> "" And Mid(sArt, 1, 1) <> "#" Then

                        ' The brand description stays empty when the brand code has no row in
                        ' TAB_MARCHE.
                        Dim sMarcaDesc, sArtDesc As String
                        sSQL = "SELECT * FROM TAB_MARCHE WHERE CODICE = " & T2DB(sMarca)
                        CreaRsAdo3(sSQL, 2)
                        If dtAdo3.Rows.Count > 0 Then
                            sMarcaDesc = DBT2T(dtAdo3, 0, "DESCRIZIONE")
                        Else
                            sMarcaDesc = ""
                        End If
                        dtAdo3.Dispose()

                        sSQL = "SELECT * FROM ARTICOLI WHERE MARCA = " & T2DB(sMarca) & " AND ARTICOLO = " & T2DB(sArt)
                        CreaRsAdo3(sSQL, 2)
                        If dtAdo3.Rows.Count > 0 Then
                            wr.WriteLine("<DATI_ART>")

                            wr.WriteLine("<DESC_MARCA>" & Replace(sMarcaDesc, "&", "&amp;") & "</DESC_MARCA>")
                            wr.WriteLine("<COD_BARRE>" & DBT2T(dtAdo3, 0, "COD_BARRE") & "</COD_BARRE>")

                            sArtDesc = DBT2T(dtAdo3, 0, "DESC_ART")
                            sArtDesc = Replace(sArtDesc, "&", "&amp;")
                            sArtDesc = Replace(sArtDesc, "<", "-")
                            sArtDesc = Replace(sArtDesc, ">", "-")
                            wr.WriteLine("<DESC_ART>" & sArtDesc & "</DESC_ART>")

                            wr.WriteLine("<UNITA_MIS>" & DBT2T(dtAdo3, 0, "UNITA_MIS") & "</UNITA_MIS>")
                            wr.WriteLine("<UNITA_MIS2>" & DBT2T(dtAdo3, 0, "UNITA_MIS2") & "</UNITA_MIS2>")
                            wr.WriteLine("<RAPPORTO>" & dbN2T(dtAdo3, 0, "RAPPORTO", 5) & "</RAPPORTO>")
                            wr.WriteLine("<UNITA_MIS3>" & DBT2T(dtAdo3, 0, "UNITA_MIS3") & "</UNITA_MIS3>")
                            wr.WriteLine("<PESO_SPECIF>" & dbN2T(dtAdo3, 0, "PESO_SPECIF", 5) & "</PESO_SPECIF>")
                            wr.WriteLine("<PEZZI_CONF>" & dbN2T(dtAdo3, 0, "PEZZI_CONF", "0") & "</PEZZI_CONF>")
                            wr.WriteLine("<NUM_DEC>" & DBT2T(dtAdo3, 0, "NUM_DEC") & "</NUM_DEC>")
                            wr.WriteLine("<CONTO>" & DBT2T(dtAdo3, 0, "CONTO") & "</CONTO>")
                            ' Boolean flags are written as -1 for true and 0 for false.
                            wr.WriteLine("<OBSOLETO>" & IIf(DB2B(dtAdo3, 0, "NON_USARE"), "-1", "0") & "</OBSOLETO>")
                            wr.WriteLine("<FITOFARM>" & IIf(DB2B(dtAdo3, 0, "FITOFARM"), "-1", "0") & "</FITOFARM>")
                            wr.WriteLine("<FITONREG>" & DBT2T(dtAdo3, 0, "FITONREG") & "</FITONREG>")
                            wr.WriteLine("<FITODREG>" & DB2DATE(dtAdo3, 0, "FITODREG") & "</FITODREG>")
                            wr.WriteLine("<PRODUTTORE>" & dbN2T(dtAdo3, 0, "FORNITORE", "0") & "</PRODUTTORE>")
                            ' The article's own VAT code gives a second IVA element inside
                            ' DATI_ART, separate from the one taken from the row's CODIVA.
                            sCodIva = DBT2T(dtAdo3, 0, "COD_IVA")
                            ' dtAdo3 is released before CreaRsAdo3 is called again to read the
                            ' rate.
                            dtAdo3.Dispose()
                            sSQL = "SELECT ALIQUOTA FROM TAB_PERIVA WHERE CODICE = " & T2DB(sCodIva)
                            CreaRsAdo3(sSQL, 1)
                            If dtAdo3.Rows.Count > 0 Then
                                wr.WriteLine("<IVA>" & dbN2T(dtAdo3, 0, "ALIQUOTA", "0") & "</IVA>")
                            Else
                                wr.WriteLine("<IVA> </IVA>")
                            End If
                            dtAdo3.Dispose()
                            wr.WriteLine("</DATI_ART>")
                        Else
                            dtAdo3.Dispose()
                        End If
                    End If

                    wr.WriteLine("</RIGA>")
                    iAdo2 += 1
                Loop
                dtAdo2.Dispose()

                wr.WriteLine("</dettagli>")
                wr.WriteLine("</dataroot>")


                ' Close flushes the file to disk, which must happen before the upload phase reads
                ' it.
                wr.Close()

            End If

        Next


        ' Invio dei file to the cloud di B2B
        tsLblFase.Text = "Upload DDT nel Cloud"
        tsPb1.Visible = True
        tsPb1.Value = 0
        ' If no file was written, the empty array has UBound -1, so the bar maximum is 0 and the
        ' loop below does not run.
        tsPb1.Maximum = UBound(vsFileCreati) + 1
        Me.Refresh()

        ' Leggo i parametri di connessione FTP
        leggiParametriFtp_B2B()

        Globale.ScriviLOG("MSG - apertuta connessione FTP ", Globale.LogMSG)
        Dim oFtp As New FTP.FTPclient(sServerFTP, sUteFTP, sPwdFTP)

        For i As Integer = 0 To UBound(vsFileCreati)
            Globale.ScriviLOG("MSG - FPT creazione cartella " & sPathB2B & vsPathClienti(i), Globale.LogMSG)
            ' The customer folder is requested before each upload, once per file even when several
            ' files share the same folder.
            oFtp.FtpCreateDirectory(sPathB2B & vsPathClienti(i))
            Globale.ScriviLOG("MSG - FPT upload file " & sPathScarico & vsFileCreati(i), Globale.LogMSG)
            ' Only a successful upload stamps today's date in its own transaction; a failed one
            ' leaves DATA_SPED empty, so the note shows again under the to-export filter.
            If oFtp.Upload(sPathScarico & vsFileCreati(i), sPathB2B & vsPathClienti(i) & "/" & vsFileCreati(i)) Then

                Globale.ScriviLOG("MSG - FPT upload completato - Agg DDT per satato invio: " & vsAnnoDDT(i) & " " & vsNroRegDDT(i), Globale.LogMSG)
                sSQL = "UPDATE BOLLET SET DATA_SPED = " & D2DB(Format(Now(), "dd/MM/yyyy"))
                sSQL = sSQL & " WHERE ANNO = " & T2DB(vsAnnoDDT(i))
                sSQL = sSQL & " AND   NRO_REG = " & vsNroRegDDT(i)
                DbTrIni(2)
                DbAgg(sSQL, 2)
                DbTrCommit(2)

            End If
            tsPb1.Value = tsPb1.Value + 1
        Next
        Globale.ScriviLOG("MSG - Upload file terminato ", Globale.LogMSG)

        tsLblFase.Text = ""
        tsPb1.Visible = False
        Me.Refresh()

        Me.Cursor = Cursors.Default

        MsgBox("Esportazione terminata correttamente")


    End Sub


    Private Sub chkUploadFtp_CheckedChanged(sender As Object, e As EventArgs) Handles chkUploadFtp.CheckedChanged
        If chkUploadFtp.Checked Then
            txtPathFtp.Enabled = True
        Else
            txtPathFtp.Enabled = False
        End If
    End Sub

    ' Seleziono le dtae in base al mese scelto
    Private Sub cmbMese_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMese.SelectedIndexChanged
        ' Mono legge il testo con il formato in uso: col formato vuoto " " darebbe eccezione
        txtDataDa.Format = DateTimePickerFormat.Short
        txtDataA.Format = DateTimePickerFormat.Short
        ' The strings are day/month/year and are parsed by the picker; setting them fires
        ' ValueChanged, which clears the blank sentinel.
        If cmbMese.SelectedItem = "Gennaio" Then
            txtDataDa.Text = "01/01/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/01/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Febbraio" Then
            txtDataDa.Text = "01/02/" & Trim(txtAnno.Text)
            ' February ends the day before 1 March, so leap years give the 29th with no leap-year
            ' check.
            txtDataA.Text = "01/03/" & Trim(txtAnno.Text)
            txtDataA.Text = txtDataA.Value.AddDays(-1.0)
        ElseIf cmbMese.SelectedItem = "Marzo" Then
            txtDataDa.Text = "01/03/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/03/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Aprile" Then
            txtDataDa.Text = "01/04/" & Trim(txtAnno.Text)
            txtDataA.Text = "30/04/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Maggio" Then
            txtDataDa.Text = "01/05/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/05/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Giugno" Then
            txtDataDa.Text = "01/06/" & Trim(txtAnno.Text)
            txtDataA.Text = "30/06/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Luglio" Then
            txtDataDa.Text = "01/07/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/07/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Agosto" Then
            txtDataDa.Text = "01/08/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/08/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Settembre" Then
            txtDataDa.Text = "01/09/" & Trim(txtAnno.Text)
            txtDataA.Text = "30/09/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Ottobre" Then
            txtDataDa.Text = "01/10/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/10/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Novembre" Then
            txtDataDa.Text = "01/11/" & Trim(txtAnno.Text)
            txtDataA.Text = "30/11/" & Trim(txtAnno.Text)
        ElseIf cmbMese.SelectedItem = "Dicembre" Then
            txtDataDa.Text = "01/12/" & Trim(txtAnno.Text)
            txtDataA.Text = "31/12/" & Trim(txtAnno.Text)
        End If
    End Sub


    ''' <summary>
    ''' Builds the filtered query, fills the parallel arrays, checks already-sent notes on the
    ''' server and rebuilds the list with its columns.
    ''' </summary>
    Private Sub cmdCerca_Click(sender As Object, e As EventArgs) Handles cmdCerca.Click

        ' Inizializzo variabili
        Me.Cursor = Cursors.WaitCursor
        Dim iCount As Integer

        ReDim vsAnnoDDT(-1)
        ReDim vsNroRegDDT(-1)
        ReDim vsDataRegDDT(-1)
        ReDim vsNroDocDDT(-1)
        ReDim vsDataDocDDT(-1)
        ReDim vsClienteDDT(-1)
        ReDim vsDataEspDDT(-1)
        ReDim vsFileCheck(-1)
        ReDim vsPathClienti(-1)

        Dim sPartIvaCli As String
        Dim sFileDDT As String
        Dim sWhereCli As String = ""

        ' Controllo in base ai filtri cosa c'è da esportare
        tsPb1.Visible = True
        tsLblFase.Text = "Lettura archivio in base ai filtri impostati"
        Me.Refresh()
        iCount = 0


        ' The join supplies the customer name and tax codes; "1 = 1" lets every later filter begin
        ' with AND.
        sSQL = "SELECT * FROM BOLLET A INNER JOIN ANAG_CLI C ON C.CLIENTE = A.CLIENTE  "
        sSQL = sSQL & " WHERE 1 = 1 "
        If nCliente <> 0 Then
            sSQL = sSQL & " AND A.CLIENTE = " & nCliente
        Else

            ' With no customer chosen, each enabled code is matched against both PART_IVA and
            ' COD_FISC.
            For iCount = 0 To vCliAbilitati.Count - 1
                sWhereCli = sWhereCli & " OR  C.PART_IVA = " & T2DB(vCliAbilitati(iCount))
                sWhereCli = sWhereCli & " OR  C.COD_FISC = " & T2DB(vCliAbilitati(iCount))
            Next

            ' Mid from position 5 drops the leading " OR " so the bracket starts with the first
            ' condition.
            sSQL = sSQL & "AND (" & Mid(sWhereCli, 5) & ")"
        End If


        ' A date filter applies only when the picker no longer shows the blank " " sentinel.
        If (txtDataDa.Text <> "" And txtDataDa.CustomFormat <> " ") Then
            sSQL = sSQL & " AND A.DATA_REG >= " & DtoN(Format(txtDataDa.Value, "dd/MM/yyyy"))
        End If
        If (txtDataA.Text <> "" And txtDataA.CustomFormat <> " ") Then
            sSQL = sSQL & " AND A.DATA_REG <= " & DtoN(Format(txtDataA.Value, "dd/MM/yyyy"))
        End If

        If txtDalNumero.Text <> "" Then
            ' Val reads the leading number and Fix truncates it: "12abc" gives 12 and "abc" gives
            ' 0.
            sSQL = sSQL & " AND A.NRO_REG >= " & Fix(Val(txtDalNumero.Text))
        End If

        If txtAlNumero.Text <> "" Then
            sSQL = sSQL & " AND A.NRO_REG <= " & Fix(Val(txtAlNumero.Text))
        End If

        ' Restricts the search to notes never sent, which are the ones with no DATA_SPED.
        If rbDDTdaExp.Checked Then
            sSQL = sSQL & " AND A.DATA_SPED IS NULL "
        End If

        CreaRsAdo(sSQL, 2, False)

        iCount = 0
        iAdo = 0
        tsPb1.Maximum = dtAdo.Rows.Count
        tsPb1.Value = 0

        ' iCount and iAdo advance together, so each array index mirrors a query row.
        Do While iAdo < dtAdo.Rows.Count

            ReDim Preserve vsAnnoDDT(iCount)
            ReDim Preserve vsNroRegDDT(iCount)
            ReDim Preserve vsDataRegDDT(iCount)
            ReDim Preserve vsNroDocDDT(iCount)
            ReDim Preserve vsDataDocDDT(iCount)
            ReDim Preserve vsClienteDDT(iCount)
            ReDim Preserve vsDataEspDDT(iCount)

            vsAnnoDDT(iCount) = DBT2T(dtAdo, iAdo, "ANNO")
            vsNroRegDDT(iCount) = dbN2T(dtAdo, iAdo, "NRO_REG", "0")
            vsDataRegDDT(iCount) = DB2DATE(dtAdo, iAdo, "DATA_REG")
            vsNroDocDDT(iCount) = DBT2T(dtAdo, iAdo, "NRO_DOC")
            vsDataDocDDT(iCount) = DB2DATE(dtAdo, iAdo, "DATA_DOC")
            vsClienteDDT(iCount) = DBT2T(dtAdo, iAdo, "RAG_SOC1") & " " & DBT2T(dtAdo, iAdo, "RAG_SOC2")
            vsDataEspDDT(iCount) = DB2DATE(dtAdo, iAdo, "DATA_SPED")


            ' Cerco codice partita IVA cliente (il file ha il nome dato dall'esportazione)
            sFileDDT = "DTV&" & DBT2T(dtAdo, iAdo, "ANNO") & "&" & _
                       dbN2T(dtAdo, iAdo, "NRO_REG", "0") & "&" & _
                       sPartIvaSoc & "&0.xml"

            ' Same VAT-then-fiscal-code rule as C_Esporta, so the folder checked is the one the
            ' file was uploaded to.
            sPartIvaCli = DBT2T(dtAdo, iAdo, "PART_IVA")
            If sPartIvaCli.Trim = "" Then
                sPartIvaCli = DBT2T(dtAdo, iAdo, "COD_FISC")
            End If

            ReDim Preserve vsFileCheck(iCount)
            ReDim Preserve vsPathClienti(iCount)

            vsFileCheck(iCount) = sFileDDT
            vsPathClienti(iCount) = sPartIvaCli

            iCount = iCount + 1
            iAdo = iAdo + 1
            tsPb1.Value = tsPb1.Value + 1
        Loop
        dtAdo.Dispose()

        lstDDT.Items.Clear()
        lstDDT.Columns.Clear()

        ' Leggo i parametri di connessione FTP
        leggiParametriFtp_B2B()
        Globale.ScriviLOG("MSG - apertuta connessione FTP per controllo", Globale.LogMSG)
        ' A single client serves every existence check in the loop below.
        Dim oFtp As New FTP.FTPclient(sServerFTP, sUteFTP, sPwdFTP)

        Dim lst_item As ListViewItem
        Dim sFileToCheck As String
        iCount = 0

        tsLblFase.Text = "Lettura terminata, verifica stato dei DDT già esportati "
        Me.Refresh()
        tsPb1.Value = 0
        ' With no results UBound is -1, so the maximum becomes 0 and the loop ends at once.
        tsPb1.Maximum = UBound(vsAnnoDDT) + 1

        Do Until iCount > UBound(vsAnnoDDT)

            ' C_Esporta splits this text again, so the year must fill exactly the first four
            ' characters.
            lst_item = New ListViewItem(vsAnnoDDT(iCount) & " " & vsNroRegDDT(iCount))
            lst_item.SubItems.Add(vsDataRegDDT(iCount))
            lst_item.SubItems.Add(vsNroDocDDT(iCount))
            lst_item.SubItems.Add(vsDataDocDDT(iCount))
            lst_item.SubItems.Add(vsClienteDDT(iCount))
            lst_item.SubItems.Add(vsDataEspDDT(iCount))

            ' A blank DATA_SPED means the note was never sent, so its row gets no icon and no
            ' server check.
            If vsDataEspDDT(iCount) <> "" Then

                ' Only notes already sent are checked. A file under ELAB/, where the customer's
                ' import moves it, shows green (image 1), one still in the customer folder shows
                ' image 0, and one in neither place shows red (image 2).
                sFileToCheck = sPathB2B & vsPathClienti(iCount) & "/ELAB/" & vsFileCheck(iCount)
                If oFtp.FtpFileExists(sFileToCheck) Then
                    lst_item.ImageIndex = 1
                    lst_item.ForeColor = System.Drawing.Color.DarkGreen
                Else
                    sFileToCheck = sPathB2B & vsPathClienti(iCount) & "/" & vsFileCheck(iCount)
                    If oFtp.FtpFileExists(sFileToCheck) Then
                        lst_item.ImageIndex = 0
                    Else
                        lst_item.ImageIndex = 2
                        lst_item.ForeColor = System.Drawing.Color.Red
                    End If

                End If

            End If
            lstDDT.Items.Add(lst_item)
            iCount = iCount + 1
            tsPb1.Value = tsPb1.Value + 1
        Loop

        lstDDT.Columns.Add("Anno Num.reg", 100, HorizontalAlignment.Left)
        lstDDT.Columns.Add("Data reg", 70, HorizontalAlignment.Center)
        lstDDT.Columns.Add("Num.doc", 60, HorizontalAlignment.Center)
        lstDDT.Columns.Add("Data doc", 70, HorizontalAlignment.Center)
        lstDDT.Columns.Add("Cliente", 200, HorizontalAlignment.Left)
        lstDDT.Columns.Add("Esport. il", 70, HorizontalAlignment.Center)

        Me.Cursor = Cursors.Default
        tsLblFase.Text = ""
        tsPb1.Visible = False
        Me.Refresh()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles pctPulisciDate.Click
        ' Restores the " " sentinel, so both date filters are dropped from the next search.
        ' (Value = Now is what Text = "" does on Windows; Mono's DateTimePicker refuses an empty Text.)
        txtDataDa.Value = Now
        ' Setting Value first fires ValueChanged, which switches to Short format; the sentinel is
        ' written afterwards so that it is the setting that stays.
        txtDataDa.Format = DateTimePickerFormat.Custom
        txtDataDa.CustomFormat = " "

        txtDataA.Value = Now
        txtDataA.Format = DateTimePickerFormat.Custom
        txtDataA.CustomFormat = " "
    End Sub

    ''' <summary>
    ''' Any user change of date leaves the sentinel state: CustomFormat becomes "2", so cmdCerca
    ''' applies the date filter.
    ''' </summary>
    Private Sub txtDataDa_ValueChanged(sender As Object, e As EventArgs) Handles txtDataDa.ValueChanged
        txtDataDa.Format = DateTimePickerFormat.Short
        txtDataDa.CustomFormat = 2
    End Sub

    Private Sub txtDataA_ValueChanged(sender As Object, e As EventArgs) Handles txtDataA.ValueChanged
        txtDataA.Format = DateTimePickerFormat.Short
        txtDataA.CustomFormat = 2
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles cmdChkAll.Click
        ' Ticks every row so C_Esporta exports them all.
        For Each lst As ListViewItem In lstDDT.Items
            lst.Checked = True
        Next
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles cmdChkDeselAll.Click
        For Each lst As ListViewItem In lstDDT.Items
            lst.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Loads the FTP settings from the ini file, writing defaults for missing keys, then tests the
    ''' link by uploading a file holding the current time, downloading it back and comparing its
    ''' first line. Image 1 means missing settings, 2 a working link, 3 a failure.
    ''' </summary>
    Public Sub leggiParametriFtp_B2B()

        Dim sDtActual As String
        Dim sDtMsg As String

        ScriviLOG("MSG - apertuta connessione FTP per verifica iniziale", LogMSG)
        sServerFTP = Globale.GetMyIni("CONNESSIONE", "FTPSERVER_B2B")
        If sServerFTP = "" Then
            Globale.WriMyIni("CONNESSIONE", "FTPSERVER_B2B", "")
        End If

        sUteFTP = Globale.GetMyIni("CONNESSIONE", "FTPUTENTE_B2B")
        If sUteFTP = "" Then
            Globale.WriMyIni("CONNESSIONE", "FTPUTENTE_B2B", "")
        End If

        Dim spEnc As New spEncrypt
        sPwdCryptFTP = Globale.GetMyIni("CONNESSIONE", "FTPPWDCRYPT_B2B")
        ' When only the plain password key is set, it is encrypted, stored under the encrypted
        ' key, and the plain key is blanked; later runs decrypt the stored value.
        If sPwdCryptFTP = "" Then
            sPwdFTP = Globale.GetMyIni("CONNESSIONE", "FTPPWD_B2B")
            If sPwdFTP = "" Then
                Globale.WriMyIni("CONNESSIONE", "FTPPWDCRYPT_B2B", " ")
                Globale.WriMyIni("CONNESSIONE", "FTPPWD_B2B", " ")
            Else
                sPwdCryptFTP = spEnc.encryptString(sPwdFTP)
                Globale.WriMyIni("CONNESSIONE", "FTPPWDCRYPT_B2B", sPwdCryptFTP)
                Globale.WriMyIni("CONNESSIONE", "FTPPWD_B2B", "")
            End If
        Else
            sPwdFTP = spEnc.decryptString(sPwdCryptFTP)
        End If

        sUsePassive = Globale.GetMyIni("CONNESSIONE", "FTPUSEPASSIVE")
        If sUsePassive = "" Then
            Globale.WriMyIni("CONNESSIONE", "FTPUSEPASSIVE", "SI")
        End If
        ' "S" is normalised to "SI"; when the key was missing, the value stays empty for this run
        ' even though "SI" is saved.
        sUsePassive = UCase(sUsePassive)
        If sUsePassive = "S" Then
            sUsePassive = "SI"
        End If

        sPathB2B = Globale.GetMyIni("CONNESSIONE", "FTPPATH_B2B")
        ' With no path key, a built-in default is used and saved back to the ini file.
        If sPathB2B = "" Then
            sPathB2B = "pelsavia.it/B2B/"
            Globale.WriMyIni("CONNESSIONE", "FTPPATH_B2B", sPathB2B)
        End If

        ' Valorizzo i parametri di connessione
        If sServerFTP.Trim = "" Or sUteFTP.Trim = "" Or sPwdFTP.Trim = "" Then
            imgFtp.Image = ImageList2.Images(1)
            lblConnFtp.Text = "Mancano i parametri di collegamento nel CONT.ini (sez. FTPSERVER_B2B)"
        Else

            ' creo file temporaneo con data corrente
            sDtActual = Now

            Dim sw As New System.IO.StreamWriter(sPathScarico & "TestFTP.TXT")
            sw.WriteLine(sDtActual)
            sw.Close()

            ' porvo a fare upload del test
            Dim oFtp As New FTP.FTPclient(sServerFTP, sUteFTP, sPwdFTP)

            Try
                Globale.ScriviLOG("MSG - FPT creazione cartella per test " & sPathB2B & sPartIvaSoc, Globale.LogMSG)
                ' The test folder is named after the company's tax code under sPathB2B.
                oFtp.FtpCreateDirectory(sPathB2B & sPartIvaSoc)

                Dim nTentativi As Integer = 0
                ' Up to three existence checks; a leftover test file is deleted and the loop stops
                ' early.
                Do While nTentativi < 3
                    If oFtp.FtpFileExists(sPathB2B & sPartIvaSoc & "/TestFTP.TXT") Then
                        oFtp.FtpDelete(sPathB2B & sPartIvaSoc & "/TestFTP.TXT")
                        nTentativi = 3
                    Else
                        nTentativi = nTentativi + 1
                    End If
                Loop

                Globale.ScriviLOG("MSG - FPT Upload file per test " & sPathB2B & sPartIvaSoc, Globale.LogMSG)
                If oFtp.Upload(sPathScarico & "TestFTP.TXT", sPathB2B & sPartIvaSoc & "/TestFTP.TXT") Then

                    Globale.ScriviLOG("MSG - FPT Download file per test " & sPathB2B & sPartIvaSoc, Globale.LogMSG)
                    ' Removes the previous downloaded copy so the comparison reads only the new
                    ' download.
                    If Dir(sPathScarico & "TestFTP_Read.TXT") <> "" Then
                        Kill(sPathScarico & "TestFTP_Read.TXT")
                    End If
                    oFtp.Download(sPathB2B & sPartIvaSoc & "/TestFTP.TXT", sPathScarico & "TestFTP_Read.TXT", False)

                    Dim sr As New System.IO.StreamReader(sPathScarico & "TestFTP_Read.TXT")
                    sDtMsg = sr.ReadLine()
                    sr.Close()

                    ' A matching line shows that both the upload and the download worked.
                    If sDtMsg = sDtActual Then
                        imgFtp.Image = ImageList2.Images(2)
                        lblConnFtp.Text = "Connessione FTP OK (" & sServerFTP & ")"
                    Else
                        imgFtp.Image = ImageList2.Images(3)
                        lblConnFtp.Text = "Connessione FTP non presente  (" & sServerFTP & ")"
                    End If

                Else
                    imgFtp.Image = ImageList2.Images(3)
                    lblConnFtp.Text = "Connessione FTP non presente  (" & sServerFTP & ")"
                End If
                ' The remote test file is removed whatever the outcome of the comparison.
                If oFtp.FtpFileExists(sPathB2B & sPartIvaSoc & "/TestFTP.TXT") Then
                    oFtp.FtpDelete(sPathB2B & sPartIvaSoc & "/TestFTP.TXT")
                End If
                Globale.ScriviLOG("MSG - FPT Test ok " & sPathB2B & sPartIvaSoc, Globale.LogMSG)
            Catch ex As Exception
                ' Any exception raised during the test sets the failure icon and logs the message.
                imgFtp.Image = ImageList2.Images(3)
                lblConnFtp.Text = "Connessione FTP non presente  (" & sServerFTP & ")"
                ScriviLOG("MSG - FPT Test NON ok " & sPathB2B & sPartIvaSoc, LogMSG)
                ScriviLOG("MSG - FPT errore: " & ex.Message, LogMSG)
            End Try
        End If

    End Sub

End Class
