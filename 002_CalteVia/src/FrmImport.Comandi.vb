' Handles the import form's commands. Selected documents can be archived into a CANC subfolder.
' DTV XML documents can be downloaded from an FTP folder. A PDF can be sent to a transcoding web
' service, with the returned XML saved in its place, and the current grid row can be passed to the
' sales or DDT import dialog. The PDF path starts with a click on the Fornitore cell, where a
' supplier is picked from a list, then goes through fChiamaTrascodificaPDF and its fChiamaAPI
' calls, and ends with a rescan of the local folder. Shared state includes sToken, kept across
' calls until an upload returns an empty object, and sPathFileTemp, which C_VerificaFtp sets to
' the local folder. sGblCommarea carries the row's parameters, separated by pipes, into the dialog
' opened next.
Imports System.IO
Imports System.IO.Compression
Imports Newtonsoft.Json
Imports valvaNor
Imports valvaNor.Globale
Partial Public Class FrmImport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the delivered-goods check as a modal dialog and waits until it closes.
    ''' </summary>
    Private Sub cmdVerificaVendite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVerificaVendite.Click

        Dim FrmVerifConsegnato As New FrmVerificaConsegnato

        FrmVerifConsegnato.ShowDialog()
    End Sub

    ''' <summary>
    ''' Gathers one description for each distinct MARCA-ART pair from every XML file in ELAB\IDG
    ''' under the local path, keeping the first occurrence. It then writes that description into
    ''' each ARTICOLI row selected by DESC_ART = T2DB(""), matching the row through its
    ''' MARCAFORN-ARTIFORN pair.
    ''' </summary>
    Private Sub cmdVerifDescArt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVerifDescArt.Click
        Dim sNomeFile_DttvXML() As String
        Dim iInd As Integer
        Dim iOrd As Integer
        Dim iUpd As Integer
        Dim XMLdoc As New System.Xml.XmlDocument
        Dim rigaNode As System.Xml.XmlNode
        Dim RigaNodelist As System.Xml.XmlNodeList
        Dim sMdl As String
        Dim sArt As String
        Dim sDesc As String
        Dim sMdlART1 As String
        Dim sPathFileTemp As String


        Dim sMDL_reale As String
        Dim sART_reale As String
        Dim sDESC_reale As String

        sMDL_reale = ""
        sART_reale = ""
        sDESC_reale = ""
        ReDim sNomeFile_DttvXML(-1)

        Dim sMdl_it() As String
        Dim sArt_it() As String
        Dim sDesc_it() As String
        Dim sMdlART() As String


        ' The four parallel arrays start with upper bound -1 and grow together by one slot per new
        ' key, so one index addresses the same entry in each.
        ReDim sMdlART(-1)

        ReDim sMdl_it(-1)
        ReDim sArt_it(-1)
        ReDim sDesc_it(-1)


        sPathFileTemp = TxtPathLocale.Text & "\ELAB\IDG\"

        sNomeFile_DttvXML = Directory.GetFiles(sPathFileTemp, "*.xml")
        For iInd = 0 To sNomeFile_DttvXML.Count - 1
            ' The label shows the zero-based index against the last index: with three files it
            ' runs from "Prep 0 di 2" to "Prep 2 di 2".
            cmdVerifDescArt.Text = "Prep " & iInd.ToString() & " di " & (sNomeFile_DttvXML.Count - 1).ToString()
            Dim fs As New FileStream(sNomeFile_DttvXML(iInd), FileMode.Open, FileAccess.Read)
            ' the file is closed once read, also when it is not valid XML
            Try
                ' The same XmlDocument is reused, and Load replaces its content with each file in
                ' turn.
                XMLdoc.Load(fs)
            Finally
                fs.Close()
            End Try
            RigaNodelist = XMLdoc.GetElementsByTagName("RIGA")

            For Each rigaNode In RigaNodelist
                Me.Refresh()

                ' Each RIGA element must have MARCA, ART and DESC children, since InnerText is
                ' read from each without a check.
                sMdl = rigaNode("MARCA").InnerText.Trim()
                sArt = xmlT2T(rigaNode("ART").InnerText.Trim())
                sDesc = xmlT2T(rigaNode("DESC").InnerText.Trim())

                sMDL_reale = Trim(sMdl)
                sART_reale = Trim(sArt)
                sDESC_reale = Trim(sDesc)

                ' The key joins brand and article with a dash: MARCA "AB" and ART "123" give
                ' "AB-123".
                sMdlART1 = sMDL_reale & "-" & sART_reale
                iUpd = sMdlART.ToList().IndexOf(sMdlART1)

                ' A key already present keeps its first description; later rows with the same pair
                ' add nothing.
                If iUpd < 0 Then
                    ' The new slot's index is the current count, so an entry appended when the
                    ' arrays hold 3 items goes to index 3.
                    iUpd = sMdl_it.Count
                    ReDim Preserve sMdl_it(iUpd)
                    ReDim Preserve sArt_it(iUpd)
                    ReDim Preserve sDesc_it(iUpd)
                    ReDim Preserve sMdlART(iUpd)
                    sMdl_it(iUpd) = sMdl
                    sArt_it(iUpd) = sArt
                    sDesc_it(iUpd) = sDesc
                    sMdlART(iUpd) = sMdlART1
                End If
            Next
        Next

        ssql = "SELECT * FROM ARTICOLI" & _
                " WHERE DESC_ART = " & T2DB("")
        ' The selected rows are then read back through dtAdo.
        Call CreaRsAdo(ssql, 2, False)
        iOrd = 0
        If dtAdo.Rows.Count > 0 Then
            For iInd = 0 To dtAdo.Rows.Count - 1
                ' The supplier's brand and article are trimmed and joined with a dash, exactly
                ' like the XML key, so the two sides can match.
                sMdlART1 = DBT2T(dtAdo, iInd, "MARCAFORN").Trim() & "-" & DBT2T(dtAdo, iInd, "ARTIFORN").Trim()
                iUpd = sMdlART.ToList().IndexOf(sMdlART1)
                If iUpd >= 0 Then
                    ' The update addresses the article by its own MARCA and ARTICOLO, not by the
                    ' supplier pair used for matching.
                    ssql = "UPDATE ARTICOLI SET DESC_ART = " & T2DB(sDesc_it(iUpd))
                    ssql = ssql & " WHERE MARCA = " & T2DB(DBT2T(dtAdo, iInd, "MARCA"))
                    ssql = ssql & " AND   ARTICOLO = " & T2DB(DBT2T(dtAdo, iInd, "ARTICOLO"))
                    Call DbAgg(ssql, 2)
                    ' iOrd counts only the rows actually updated, and the label compares it with
                    ' the total number of rows read.
                    iOrd = iOrd + 1
                End If
                cmdVerifDescArt.Text = "Agg " & iOrd.ToString() & " di " & dtAdo.Rows.Count.ToString
                Me.Refresh()
            Next
        End If
        MsgBox("Finito")
    End Sub

    ''' <summary>
    ''' Copies the file line by line to temp.xml in the user profile and deletes the original. It
    ''' then rewrites the original from that copy, turning each bare &amp; into &amp;amp;. Both
    ''' readers and writers must be closed before Kill and before the rewrite, or the files stay
    ''' locked.
    ''' </summary>
    Private Sub ReplaceSpecialChars(ByVal spNomeFile As String)

        Dim reader As StreamReader, writer As StreamWriter

        Dim sRiga As String
        Dim spStringa As String
        Dim iInd As Integer
        Dim sAppoggio As String
        Dim bEsci As Boolean

        ScriviLOG("Inizia verifica file: " & spNomeFile, LogMSG)

        sAppoggio = Environ("USERPROFILE") & "\temp.xml"


        ' An older temp.xml left by an earlier run is removed before the new copy is written.
        If Dir(sAppoggio) <> "" Then
            ScriviLOG("cancella tmp: " & sAppoggio, LogMSG)
            Kill(sAppoggio)
        End If

        ScriviLOG("Apre file in: " & spNomeFile, LogMSG)
        reader = New StreamReader(spNomeFile)

        ScriviLOG("Apre file out: " & sAppoggio, LogMSG)
        writer = New StreamWriter(sAppoggio)
        writer.AutoFlush = True

        While Not reader.EndOfStream
            sRiga = reader.ReadLine
            writer.WriteLine(sRiga)

        End While
        reader.Close()
        reader.Dispose()

        writer.Flush()
        writer.Close()
        writer.Dispose()

        ScriviLOG("cancella file orig: " & spNomeFile, LogMSG)
        ' From here until the rewrite finishes, the content exists only in the temp copy, which is
        ' left in place afterwards.
        Kill(spNomeFile)


        Dim fileRiscritto As StreamWriter
        fileRiscritto = New StreamWriter(spNomeFile)
        fileRiscritto.AutoFlush = True

        reader = New StreamReader(sAppoggio)

        Dim iCont As Long
        iCont = 0

        While Not reader.EndOfStream
            sRiga = reader.ReadLine

            bEsci = False
            ' The inner loop ends only when InStr finds no further & to the right of the last
            ' position.
            While Not bEsci
                spStringa = ""
                ' Searching resumes one character past the last & found, so the "amp;" just
                ' inserted is skipped. Example: "a & b" becomes "a &amp; b", while "a &amp; b"
                ' stays as it is.
                iInd = InStr(iInd + 1, sRiga, "&")
                If iInd > 0 Then
                    spStringa = "&amp;"
                    ' When at least five characters remain from the &, an existing "&amp;" is left
                    ' untouched: in "x&amp;", the & at position 2 reads as "&amp;" and is kept.
                    If Len(sRiga) >= iInd + 4 Then
                        If Mid(sRiga, iInd, 5) <> "&amp;" Then
                            sRiga = Mid(sRiga, 1, iInd - 1) & spStringa & Mid(sRiga, iInd + 1)
                        End If
                    Else
                        ' An & among the last four characters cannot begin "&amp;", so it is
                        ' always replaced: "a&b" becomes "a&amp;b".
                        sRiga = Mid(sRiga, 1, iInd - 1) & spStringa & Mid(sRiga, iInd + 1)
                    End If
                Else
                    bEsci = True
                End If

            End While
            fileRiscritto.WriteLine(sRiga)
            iCont = iCont + 1
        End While
        reader.Close()
        reader.Dispose()


        fileRiscritto.Flush()
        fileRiscritto.Close()
        fileRiscritto.Dispose()

        ScriviLOG("Fine verifica file", LogMSG)
    End Sub

    ''' <summary>
    ''' After confirmation, moves each checked grid file from the local folder into CANC by copying
    ''' and then deleting it. The list is then reloaded from the #DTV*.xml, DTV*.xml and *.pdf files
    ''' in sPathFileTemp.
    ''' </summary>
    Private Sub c_Archivia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_Archivia.Click
        Dim spNomeFile As String
        Dim iInd As Integer
        Dim sFileLista As List(Of String)
        Dim sListaFile() As String

        ScriviLOG("MSG - archiviazione files iniziata", LogMSG)
        ' Any answer other than No proceeds, and DefaultButton2 makes No the preselected choice.
        If MsgBox("Confermi l'archiviazione tutti i files selezionati?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, Text) <> vbNo Then

            If Dir(TxtPathLocale.Text & "\CANC", vbDirectory) = "" Then
                MkDir(TxtPathLocale.Text & "\CANC")
            End If


            For iInd = 0 To dgDoc.Rows.Count - 1
                If dgDoc.Rows.Item(iInd).Cells("Sel").Value = True Then

                    spNomeFile = dgDoc.Rows.Item(iInd).Cells(sColNomeFile).Value

                    ' If CANC already holds a file of that name, it is not overwritten, and the
                    ' local file is deleted without being copied.
                    If Dir(TxtPathLocale.Text & "\CANC\" & spNomeFile) = "" Then
                        FileCopy(TxtPathLocale.Text & "\" & spNomeFile,
                                 TxtPathLocale.Text & "\CANC\" & spNomeFile)
                    End If

                    ' The original is deleted only when CANC holds a file of that name, so a
                    ' failed copy leaves it in place.
                    If Dir(TxtPathLocale.Text & "\CANC\" & spNomeFile) <> "" Then
                        Kill(TxtPathLocale.Text & "\" & spNomeFile)
                    End If

                    ScriviLOG("MSG - archiviato file " & TxtPathLocale.Text & "\" & spNomeFile & " in " & TxtPathLocale.Text & "\CANC\" & spNomeFile, LogMSG)
                End If
            Next

            sFileLista = New List(Of String)
            sFileLista.Clear()

            ReDim sListaFile(-1)
            ' "#DTV" picks up the files C_VerificaFtp downloads with a "#" prefix, and "DTV" picks
            ' up the XML files fChiamaTrascodificaPDF writes. The three lists are appended in that
            ' order.
            sListaFile = Directory.GetFiles(sPathFileTemp, "#DTV*.xml")
            For iInd = 0 To sListaFile.Count - 1
                sFileLista.Add(sListaFile(iInd))
            Next

            ReDim sListaFile(-1)
            sListaFile = Directory.GetFiles(sPathFileTemp, "DTV*.xml")
            For iInd = 0 To sListaFile.Count - 1
                sFileLista.Add(sListaFile(iInd))
            Next


            ReDim sListaFile(-1)
            sListaFile = Directory.GetFiles(sPathFileTemp, "*.pdf")
            For iInd = 0 To sListaFile.Count - 1
                sFileLista.Add(sListaFile(iInd))
            Next

            CaricaElencoFile(sFileLista, "LOCAL")
            ScriviLOG("MSG - archiviazione files terminata", LogMSG)
        End If
    End Sub

    ' Importa: il documento della riga corrente va alla sua maschera d'importazione
    Private Sub c_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_Import.Click
        If dgDoc.CurrentRow Is Nothing Then Exit Sub
        Dim oRiga As DataGridViewRow = dgDoc.CurrentRow
        ' The cells are read with ToString, so an empty modality, file name or document type cell
        ' raises an error here.
        Dim sModalita As String = oRiga.Cells(sColModalita).Value.ToString()
        Dim sNomeFile As String = oRiga.Cells(sColNomeFile).Value.ToString()
        Dim sFile As String = oRiga.Cells(sColPathFile).Value & "\" & sNomeFile
        ' A modality starting with "*" marks a PDF not yet transcoded, the same test the Fornitore
        ' cell click uses.
        If sModalita.StartsWith("*") Then
            MsgBox("Il file PDF va prima trascodificato: fare clic sulla cella Fornitore della sua riga.", MsgBoxStyle.Exclamation, Me.Text)
        ElseIf oRiga.Cells(sColTipoDocumento).Value.ToString() = "VENDITE" Then
            ' The sales dialog receives "VAT number|full path" through sGblCommarea.
            sGblCommarea = oRiga.Cells(sColPivaFornitore).Value & "|" & sFile
            Dim frm As New frmImpVendite
            frm.ShowDialog()
        ElseIf oRiga.Cells(sColTipoDocumento).Value.ToString() = "DDT" Then
            ' The DDT file is rewritten in place first, so bare & characters no longer break the
            ' XML.
            ReplaceSpecialChars(sFile)
            ' il codice del fornitore è l'ultima parte del nome; se è 0 vale la partita iva
            Dim sFornitore As String = Path.GetFileNameWithoutExtension(sNomeFile).Split("&"c).Last()
            ' For a name ending "&00042", Val gives 42, which is used. A last part of "00000", or
            ' one without leading digits, gives 0, and the grid's VAT number is used instead.
            If Val(sFornitore) = 0 Then sFornitore = oRiga.Cells(sColPivaFornitore).Value.ToString()
            ' The DDT dialog receives four pipe-separated fields: modality, supplier, full path
            ' and the Trac column.
            sGblCommarea = sModalita & "|" & sFornitore & "|" & sFile & "|" & oRiga.Cells(sColTrac).Value.ToString()
            Dim frm As New frmImpDDT
            frm.ShowDialog()
            ' The local folder is rescanned after the dialog closes.
            AnalizzapathLocale()
        End If
    End Sub

    ' cloud: scarica i DTV della società da <FTPPATHB2B><P.IVA>/ nella cartella locale come "#"+nome
    Private Sub C_VerificaFtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C_VerificaFtp.Click
        Dim sCartellaRemota As String = sPathB2B & sPartIvaSoc & "/"
        ' The FTP client uses the server and credentials held in shared settings.
        Dim oFtp As New valvaNor.Utilities.FTP.FTPclient(sServerFTP, sUteFTP, sPwdFTP)
        Dim vScaricati As New List(Of String)
        MouseP(Me, 1)
        ' Sets the shared sPathFileTemp to the local folder; c_Archivia and fChiamaTrascodificaPDF
        ' read it later.
        sPathFileTemp = TxtPathLocale.Text
        For Each sNome As String In oFtp.FtpListDirectory(sCartellaRemota)
            ' Only names starting "DTV&" and ending ".xml" are taken, in any letter case.
            If sNome.StartsWith("DTV&", StringComparison.OrdinalIgnoreCase) And sNome.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                ScriviLOG("MSG - scarico da FTP " & sCartellaRemota & sNome, LogMSG)
                ' Each file is saved with a "#" prefix, and only downloads that report success are
                ' added to the list shown afterwards.
                If oFtp.Download(sCartellaRemota & sNome, sPathFileTemp & "\#" & sNome, True) Then vScaricati.Add(sPathFileTemp & "\#" & sNome)
            End If
        Next
        CaricaElencoFile(vScaricati, "FTP")
        lblAzione.Text = "Documenti scaricati dal cloud: " & vScaricati.Count.ToString()
        MouseP(Me, 0)
    End Sub

    Private Sub cmdVerifNA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVerifNA.Click
        Dim FrmVerifNA As New frmVerifNAzoo

        FrmVerifNA.ShowDialog()

    End Sub

    ''' <summary>
    ''' For a row whose modality starts with "*", a click on its Fornitore cell lets the user pick a
    ''' supplier from those linked to the "File PDF" code. The PDF is then transcoded, and the
    ''' folder is rescanned on success.
    ''' </summary>
    Private Sub dgDoc_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgDoc.CellContentClick
        Dim spCodiceBreve As String

        Dim iForn As Long
        Dim spIvaForn As String

        iForn = 0

        spIvaForn = ""

        If dgDoc.Columns(e.ColumnIndex).Name = "Fornitore" Then
            If Mid(dgDoc.Rows(e.RowIndex).Cells(sColModalita).Value, 1, 1) = "*" Then
                ssql = " SELECT A.FORNITORE, A.CODICE2, A.RAG_SOC1 + ' ' + A.RAG_SOC2, A.PART_IVA, A.COD_FISC, A.INDIRIZZO_LEG, A.CITTA_LEG "
                ssql = ssql & " FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
                ssql = ssql & " WHERE A.FORNITORE <> 99999 "
                ssql = ssql & " AND   B.COD_TRA = " & T2DB("File PDF")
                ssql = ssql & " ORDER BY A.RAG_SOC1 "

                ReDim vettRpt(0)
                ' V1_listcampi, V1_listchr and V1_listdes describe the list's columns by index;
                ' the three arrays must stay aligned.
                ReDim V1_listcampi(7)
                ReDim V1_listchr(7)
                ReDim V1_listdes(7)

                V1_listcampi(0) = "FORNITORE"
                V1_listchr(0) = "05N"
                V1_listdes(0) = "FORNITORE"

                V1_listcampi(1) = "CODICE2"
                V1_listchr(1) = "07C"
                V1_listdes(1) = "CODICE2"

                V1_listcampi(2) = "RAG_SOC1"
                V1_listchr(2) = "35S"
                V1_listdes(2) = "RAGIONE SOCIALE "

                V1_listcampi(3) = "PART_IVA"
                V1_listchr(3) = "11C"
                V1_listdes(3) = "P.IVA"

                V1_listcampi(4) = "COD_FISC"
                V1_listchr(4) = "15C"
                V1_listdes(4) = "C.FISC."


                V1_listcampi(5) = "INDIRIZZO_LEG"
                V1_listchr(5) = "30C"
                V1_listdes(5) = "SEDE LEGALE - INDIRIZZO"

                V1_listcampi(6) = "CITTA_LEG"
                V1_listchr(6) = "30K" & ssql
                V1_listdes(6) = "CITTA' "

                sSQLpass = ssql
                If ListTab("", 2, dgDoc.Left, dgDoc.Top, 0, NR2, "Lista FORNITORI", False) = True Then
                    ' After ListTab returns True, the same V1_listcampi slots hold the chosen
                    ' row's values: index 0 is the supplier number, 1 the short code, and 3 the
                    ' VAT number.
                    iForn = Val(V1_listcampi(0))
                    spIvaForn = V1_listcampi(3)
                    spCodiceBreve = V1_listcampi(1)

                    ' The short code names the ORIG subfolder the original PDF is moved into, so
                    ' transcoding cannot go ahead without it.
                    If Trim(spCodiceBreve) = "" Then
                        ScriviLOG("Il fornitore selezionato non ha il codice breve, necessario per la creazione delle cartelle dove copiare i file PDF originali dopo la trascodifica", LogMSG)
                        MsgBox("Il fornitore selezionato non ha il codice breve, necessario per la creazione delle cartelle dove copiare i file PDF originali dopo la trascodifica" & vbCr & vbCr & _
                               "Impostare il codice breve e ritentare l'operazione.", MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If

                    ' The VAT number is sent as the service's fileModel and becomes part of the
                    ' output file name.
                    If Trim(spIvaForn) = "" Then
                        ScriviLOG("Il fornitore selezionato non ha la partita iva, necessaria per la trascodifica del file PDF.", LogMSG)
                        MsgBox("Il fornitore selezionato non ha la partita iva, necessaria per la trascodifica del file PDF." & vbCr & vbCr & _
                               "Impostare la partita iva e ritentare l'operazione.", MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If

                    MouseP(Me, 1)
                    ' The supplier number is padded to five digits: 42 becomes "00042".
                    If fChiamaTrascodificaPDF(dgDoc.Rows(e.RowIndex).Cells(sColPathFile).Value,
                                           dgDoc.Rows(e.RowIndex).Cells(sColNomeFile).Value,
                                           spIvaForn,
                                           spCodiceBreve,
                                           Format(iForn, "00000")) Then
                        AnalizzapathLocale()
                    Else
                        ScriviLOG("Errori durante la trascodifica del file PDF: PathFile\NomeFile", LogMSG)
                        MsgBox("Errori durante la trascodifica del file PDF:  PathFile\NomeFile", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    MouseP(Me, 0)
                End If
            End If
        End If
    End Sub

    Private Sub FrmImport_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Any press on the form hides the button again. Only a right click within 10 pixels of the
        ' top-left corner shows it.
        cmdVerifDescArt.Visible = False
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X < 10 And e.Y < 10 Then
                cmdVerifDescArt.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends the PDF, encoded as base64, to the upload service with the supplier's VAT number as
    ''' model. The returned base64 content is written as an XML file whose name is rebuilt from the
    ''' returned file name. The PDF is then moved to sPathFileTemp\ORIG\&lt;short code&gt;. The
    ''' result is True only when the XML file exists after writing; every other path ends at
    ''' Errore_trasco with False.
    ''' </summary>
    Public Function fChiamaTrascodificaPDF(ByVal spPathFilePDF As String, ByVal spNomefilePDF As String, ByVal spPivaForn As String, ByVal spCodice2 As String, ByVal spCodForn As String) As Boolean

        Dim jData As clsJson = New clsJson
        Dim dResp As Newtonsoft.Json.Linq.JObject
        Dim spFileOut As String

        spFileOut = spPathFilePDF & "\" & spNomefilePDF

        Dim sDocNum As String

        sDocNum = ""

        Dim sDocData As String

        sDocData = ""

        Dim sDocAnno As String

        sDocAnno = ""


        ' indirizzo e credenziali del servizio dalla sezione TRASCODIFICA dell'ini
        sAPIurlServizio = GetMyIni("TRASCODIFICA", "URL")
        ' Each service setting falls back to a built-in value when its ini key is empty.
        If sAPIurlServizio = "" Then sAPIurlServizio = "https://api.trascodifica.example:443"
        sAPImetodoAutenticazione = "v1/auth"
        sAPImetodoUpload = "v1/upload"
        sAPIuser = GetMyIni("TRASCODIFICA", "UTENTE")
        If sAPIuser = "" Then sAPIuser = "<API_USER>"
        sAPIpassword = GetMyIni("TRASCODIFICA", "PASSWORD")
        If sAPIpassword = "" Then sAPIpassword = "<API_PASSWORD>"

        jData.Add("username", sAPIuser)
        jData.Add("password", sAPIpassword)

        ' se token vuoto seleziono autenticazione
        If sToken = "" Then

            ' If authentication fails, fChiamaAPI returns an empty object, and no token is read
            ' from it.
            dResp = fChiamaAPI(sAPIurlServizio & "/" & sAPImetodoAutenticazione, "", jData)
            sToken = CStr(dResp.SelectToken("data.token"))
        End If

        ScriviLOG("Gestione del file: " & spFileOut, LogMSG)


        If spFileOut <> "" Then

            ' A missing PDF goes straight to the False result without a log line.
            If Dir(spFileOut) <> "" Then

                Dim bytes() As Byte = IO.File.ReadAllBytes(spFileOut)

                Dim sResp As String
                Dim sSplitterNomeFile() As String

                ' The whole PDF is held in memory, first as bytes and then as a base64 string.
                Dim string_base64 As String = Convert.ToBase64String(bytes)

                jData.Clear()
                jData.Add("fileContent", string_base64)
                jData.Add("fileName", spNomefilePDF)
                jData.Add("fileType", "DDT")
                jData.Add("fileModel", spPivaForn)

                dResp = fChiamaAPI(sAPIurlServizio & "/" & sAPImetodoUpload, sToken, jData)
                ' a failed call (an expired token, say) returns an empty object: the token is
                ' dropped, so the next call authenticates again
                If dResp.Count = 0 Then sToken = ""

                string_base64 = CStr(dResp.SelectToken("fileContent"))
                ' con la risposta vuota di una chiamata fallita il nome resta "", non Nothing
                sResp = If(CStr(dResp.SelectToken("fileName")), "")


                ReDim sSplitterNomeFile(-1)
                ' The returned name is split on "&": "DTV" is expected first, then year, number
                ' and date. A DTV name must therefore have at least four parts.
                sSplitterNomeFile = sResp.Split("&")

                If sSplitterNomeFile(0) = "DTV" Then

                    If sSplitterNomeFile(1) <> "" And sSplitterNomeFile(2) <> "" And sSplitterNomeFile(3) <> "" Then
                        ' With all three fields present, "DTV&Y&N&D" becomes
                        ' "DTV&Y&N&D&<VAT>&<supplier number>.xml".
                        sResp = sSplitterNomeFile(0) & "&" & sSplitterNomeFile(1) & "&" & sSplitterNomeFile(2) & "&" & sSplitterNomeFile(3) & "&" & spPivaForn & "&" & spCodForn & ".xml"
                    Else
                        ' A missing year or date replaces both with today's date as dd-MM-yyyy and
                        ' the current year. A missing number is replaced by fixed text.
                        If sSplitterNomeFile(1) = "" Or sSplitterNomeFile(3) = "" Then
                            MsgBox("Non è stato possibile riconoscere la DATA documento all'interno del file PDF" & vbCr & vbCr & _
                                   "Viene forzata la data odierna", MsgBoxStyle.Exclamation, Me.Text)
                            sDocData = Format(Now(), "dd-MM-yyyy")
                            sDocAnno = Trim(Str(Year(Now)))
                        Else
                            sDocData = sSplitterNomeFile(3)
                            sDocAnno = sSplitterNomeFile(1)
                        End If
                        If sSplitterNomeFile(2) = "" Then
                            MsgBox("Non è stato possibile riconoscere il NUMERO documento all'interno del file PDF" & vbCr & vbCr & _
                                   "Viene forzata una dicitura fissa", MsgBoxStyle.Exclamation, Me.Text)
                            sDocNum = "Num.Doc non riconosciuto"
                        Else
                            sDocNum = sSplitterNomeFile(2)
                        End If
                        sResp = sSplitterNomeFile(0) & "&" & sDocAnno & "&" & sDocNum & "&" & sDocData & "&" & spPivaForn & "&" & spCodForn & ".xml"
                    End If

                Else
                    ' Any other type, including the empty name left by a failed call, is refused,
                    ' and no XML is written.
                    MsgBox("Tipo del documento PDF non gestito: " & sSplitterNomeFile(0) & vbCr & vbCr & "Il file PDF non viene trascodificato.", MsgBoxStyle.Exclamation, Me.Text)
                    sResp = ""
                End If

                If sResp <> "" Then

                    ' An XML file of the same name is deleted first. The code then processes
                    ' pending UI events once and waits two seconds before creating the new one.
                    If Dir(spPathFilePDF & "\" & sResp) <> "" Then
                        ScriviLOG("Trovato giè il file XML: " & spPathFilePDF & "\" & sResp & " lo cancella.", LogMSG)
                        Kill(spPathFilePDF & "\" & sResp)
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(2000)
                    End If

                    ScriviLOG("Creazione del file XML: " & spPathFilePDF & "\" & sResp, LogMSG)

                    Dim fs As System.IO.FileStream = IO.File.Create(spPathFilePDF & "\" & sResp)

                    ScriviLOG("Conversione da B64 a XML: ", LogMSG)
                    Dim converted() As Byte = Convert.FromBase64String(string_base64)
                    ScriviLOG("Scrittura file su disco", LogMSG)
                    fs.Write(converted, 0, converted.Length)

                    fs.Close()

                    ' Verifica se il file è stato creato
                    If Dir(spPathFilePDF & "\" & sResp) = "" Then
                        GoTo Errore_trasco
                    Else
                        ' MkDir creates only the last folder level, so ORIG must already exist
                        ' under sPathFileTemp.
                        If My.Computer.FileSystem.DirectoryExists(sPathFileTemp & "\" & "ORIG" & "\" & spCodice2) = False Then
                            MkDir(sPathFileTemp & "\" & "ORIG" & "\" & spCodice2)
                        End If

                        FileCopy(Path.Combine(spPathFilePDF, spNomefilePDF),
                                 Path.Combine(sPathFileTemp & "\" & "ORIG" & "\" & spCodice2, spNomefilePDF))

                        ' The PDF in the import folder is deleted only after its copy in ORIG is
                        ' confirmed.
                        If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp & "\" & "ORIG" & "\" & spCodice2, spNomefilePDF)) Then
                            Kill(Path.Combine(spPathFilePDF, spNomefilePDF))
                        End If

                        fChiamaTrascodificaPDF = True
                        Exit Function
                    End If

                Else
                    ScriviLOG("File non trascodificato perchè tipo documento non gestito: " & sSplitterNomeFile(0), LogMSG)

                End If
            End If
        Else
            ScriviLOG("Il file: " & spFileOut & " non è valido o non è stato trovato", LogMSG)
        End If

' Reached by GoTo when the XML file is missing after writing, and by falling through from every
' other unsuccessful path.
Errore_trasco:

        fChiamaTrascodificaPDF = False

    End Function

    ''' <summary>
    ''' POSTs the clsJson content as UTF-8 JSON, with a Bearer header when a token is given, and
    ''' parses the reply as a JObject. Any exception, such as a network failure, an HTTP error
    ''' status or a reply that is not a JSON object, is logged. An empty JObject is then returned,
    ''' so callers see Count = 0 or get Nothing from SelectToken.
    ''' </summary>
    Public Function fChiamaAPI(ByVal spUrlApi As String, ByVal spToken As String, ByVal jpJson As clsJson) As Newtonsoft.Json.Linq.JObject
        Dim request As System.Net.WebRequest
        Dim response As System.Net.WebResponse
        Dim reader As StreamReader
        Dim byteArray As Byte()
        Dim responseFromServer As String
        Dim sJson As String

        Dim dObj As Newtonsoft.Json.Linq.JObject = New Newtonsoft.Json.Linq.JObject

        Try

            request = System.Net.WebRequest.Create(spUrlApi)
            sJson = jpJson.RetString

            byteArray = System.Text.Encoding.UTF8.GetBytes(sJson)
            request.Method = "POST"

            If spToken <> "" Then
                request.Headers("Authorization") = "Bearer " & spToken
            End If

            request.ContentType = "application/json"
            ' The length is the UTF-8 byte count, which can exceed the character count for
            ' accented text.
            request.ContentLength = byteArray.Length

            ' The body must be written and its stream closed before GetResponse sends the request.
            Using dataStream2 As Stream = request.GetRequestStream()
                dataStream2.Write(byteArray, 0, byteArray.Length)
                dataStream2.Close()
            End Using

            response = request.GetResponse()

            Using dataStream3 As Stream = response.GetResponseStream()
                reader = New StreamReader(dataStream3)
                responseFromServer = reader.ReadToEnd()

                ' If parsing fails, control goes to the Catch, and dObj stays the empty object
                ' created at the start.
                dObj = Newtonsoft.Json.Linq.JObject.Parse(responseFromServer)
                ScriviLOG("Response API ricevuta da: " & spUrlApi, LogMSG)
            End Using

            response.Close()

        Catch ex As Exception
            ScriviLOG("Errore API: " & ex.Message, LogMSG)
        End Try

        Return dObj

    End Function


End Class
