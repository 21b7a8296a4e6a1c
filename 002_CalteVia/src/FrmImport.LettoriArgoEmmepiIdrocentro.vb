' Converts supplier delivery-note files in three layouts into XML files in the sPathFileTemp
' folder, all in one structure: dataroot, NUM_DOC, DATA_DOC and a dettagli block with one RIGA per
' item line. The three layouts are a column-aligned printed report, fixed-width records grouped by
' document number, and a fixed-width header followed by detail records. Each reader first finds
' the supplier's VAT number and code through TAB_TRA_CLIFOR using its own transcoding code,
' falling back to "00000000000" and 0, and puts both in the output file name built by
' PercorsoFileTemp. The readers share the ssql and dtAdo state filled by CreaRsAdo, and each one
' disposes dtAdo before its next query. Descriptions pass through VerificaXml, and then "<" and
' ">" become "-".
Imports valvaNor
Imports valvaNor.Globale
Imports System.IO.Compression

Partial Public Class FrmImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lines of the last EmmePI file read; the array is rebuilt on each call and keeps its contents
    ''' after the method returns.
    ''' </summary>
    Private vRecEMMEPI() As String
    ''' <summary>
    ''' Non-blank lines of the last IDROCENTRO file read; the array is rebuilt on each call and
    ''' keeps its contents after the method returns.
    ''' </summary>
    Private vRecIDROCENTRO() As String

    ''' <summary>
    ''' Joins a folder and a bare file name with "\"; the readers build names from file data such as
    ''' document numbers, so this is the single point where the name is checked.
    ''' </summary>
    Private Shared Function PercorsoFileTemp(ByVal sCartella As String, ByVal sNomeFile As String) As String
        ' A name carrying any directory part, such as "x\y.xml", differs from its GetFileName
        ' result "y.xml", so it is refused before any file is opened.
        If sNomeFile <> System.IO.Path.GetFileName(sNomeFile) Then
            Throw New System.IO.IOException("Nome file non valido: " + sNomeFile)
        End If
        Return sCartella + "\" + sNomeFile
    End Function

    ''' <summary>
    ''' Testo sicuro come contenuto di un elemento XML: "&" diventa "&amp;" una sola volta (un riferimento
    ''' già scritto, come "&amp;", resta com'è) e i caratteri che XML non ammette si tolgono. "<", ">" e
    ''' le virgolette restano: li sostituiscono i chiamanti.
    ''' </summary>
    Public Function VerificaXml(ByVal spTesto As String) As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To Len(spTesto) - 1
            Dim c As Char = spTesto(i)
            ' Example: "A&B &amp; C" gives "A&amp;B &amp; C", because the second "&" already
            ' starts a reference that the pattern recognises.
            If c = "&"c AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(spTesto.Substring(i), "^&(amp|lt|gt|quot|apos|#\d+|#x[0-9A-Fa-f]+);") Then
                sb.Append("&amp;")
            ElseIf System.Xml.XmlConvert.IsXmlChar(c) Then
                sb.Append(c)
            ElseIf i + 1 < spTesto.Length AndAlso System.Xml.XmlConvert.IsXmlSurrogatePair(spTesto(i + 1), c) Then
                sb.Append(c).Append(spTesto(i + 1))
                i += 1
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Legge il DDT stampato come resoconto (tracciato ARGO, descritto nel README): riga 2 "...: numero",
    ''' riga 3 "Data   : gg/mm/aaaa", riga 5 le intestazioni delle colonne (inizia con "Vettore/"),
    ''' riga 6 i trattini che fissano inizio e larghezza di ogni colonna, poi una riga per articolo fino
    ''' a una riga vuota o di trattini. Scrive lo stesso XML DTV degli altri lettori; True se l'ha scritto.
    ''' </summary>
    Public Function LeggiFileARGO(ByVal spNomeFile As String) As Boolean
        Dim fn As Integer
        Dim vRighe As New List(Of String)
        Dim zParIva As String
        Dim zFornitore As Long
        '
        fn = FreeFile()
        FileOpen(fn, spNomeFile, OpenMode.Input)
        Do While Not EOF(fn)
            vRighe.Add(LineInput(fn))
        Loop
        FileClose(fn)
        If vRighe.Count < 7 Then Return False
        ' With no ":" on the line, InStr returns 0 and Mid starts at 1, so the whole trimmed line
        ' is taken as the number.
        Dim sNumDoc As String = Trim(Mid(vRighe(1), InStr(vRighe(1), ":") + 1))
        Dim sDataDoc As String = Trim(Mid(vRighe(2), InStr(vRighe(2), ":") + 1))
        If sNumDoc = "" Or Not IsDate(sDataDoc) Then Return False
        ' The date is normalised to dd/MM/yyyy, so characters 7 to 10 hold the year when the file
        ' name is built below.
        sDataDoc = Format(CDate(sDataDoc), "dd/MM/yyyy")
        '
        ' colonne: ogni gruppo di trattini della riga 6, con il campo dell'intestazione che gli sta sopra
        Dim vColonne As New List(Of System.Text.RegularExpressions.Match)
        Dim vCampi As New List(Of String)
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(vRighe(5), "-+")
            vColonne.Add(m)
            vCampi.Add(CampoARGO(UCase(Trim(Mid(vRighe(4), m.Index + 1, m.Length)))))
        Next
        Dim nFine As Integer = 6
        ' Item lines run from index 6 up to the first blank line, the first dash line, or the end
        ' of the file.
        Do While nFine < vRighe.Count AndAlso Trim(vRighe(nFine)) <> "" AndAlso Not Trim(vRighe(nFine)).StartsWith("---")
            nFine += 1
        Loop
        ' No item lines means no XML is written.
        If nFine = 6 Then Return False
        '
        ssql = " SELECT PART_IVA, A.FORNITORE FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql = ssql + " WHERE B.COD_TRA = ?"
        ' The query keeps a "?" placeholder, and "ARGODDT" is passed alongside it; the other two
        ' readers put their code into the SQL text through T2DB instead.
        CreaRsAdo(ssql, 2, False, "ARGODDT")
        If dtAdo.Rows.Count > 0 Then
            zParIva = DBT2T(dtAdo, 0, "PART_IVA")
            zFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            zParIva = "00000000000"
            zFornitore = 0
        End If
        dtAdo.Dispose()
        '
        fn = FreeFile()
        ' Example: number 123 with supplier 0 gives "DTV&<year>&123&<dd-MM-yyyy>&<VAT
        ' number>&0.xml". Trim removes the leading space that Str gives to non-negative numbers.
        FileOpen(fn, PercorsoFileTemp(sPathFileTemp, "DTV&" + Mid(sDataDoc, 7, 4) + "&" + sNumDoc + "&" + sDataDoc.Replace("/", "-") + "&" + zParIva + "&" + Trim(Str(zFornitore)) + ".xml"), OpenMode.Output)
        Print(fn, "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>")
        Print(fn, "<dataroot>")
        Print(fn, "<NUM_DOC>" + sNumDoc + "</NUM_DOC>")
        Print(fn, "<DATA_DOC>" + sDataDoc + "</DATA_DOC>")
        Print(fn, "<dettagli>")
        For i As Integer = 6 To nFine - 1
            Dim vValori As New Dictionary(Of String, String)
            For c As Integer = 0 To vColonne.Count - 1
                ' If several columns map to the same field, the rightmost one wins. Columns mapped
                ' to "" are stored under the empty key and never printed. A line shorter than a
                ' column yields "" for it.
                vValori(vCampi(c)) = Trim(Mid(vRighe(i), vColonne(c).Index + 1, vColonne(c).Length))
            Next
            Print(fn, "<RIGA>")
            ' Fields are always written in this fixed order. CampoARGO never returns PREZZO_SC,
            ' SC2 or SC3, so those elements are always empty here.
            For Each sCampo As String In {"MARCA", "ART", "DESC", "UN_MIS", "QTA", "PREZZO", "SC1", "SC2", "SC3", "PREZZO_SC", "NETTO", "IVA"}
                Dim sValore As String = ""
                vValori.TryGetValue(sCampo, sValore)
                ' Only the description goes through VerificaXml and the "<"/">" replacement; the
                ' other values are written as read.
                If sCampo = "DESC" Then sValore = Replace(Replace(VerificaXml(sValore), "<", "-"), ">", "-")
                Print(fn, "<" + sCampo + ">" + sValore + "</" + sCampo + ">")
            Next
            Print(fn, "<DATI_ART/>")
            Print(fn, "<DATI_ART_METEL>")
            Print(fn, "</DATI_ART_METEL>")
            Print(fn, "</RIGA>")
        Next
        Print(fn, "</dettagli>")
        Print(fn, "</dataroot>")
        FileClose(fn)
        Return True
    End Function

    ' campo dell'XML DTV per l'intestazione di una colonna del tracciato ARGO ("" se non serve)
    Private Shared Function CampoARGO(ByVal sIntestazione As String) As String
        If sIntestazione.Contains("DESC") Then Return "DESC"
        If sIntestazione.Contains("MARCA") Then Return "MARCA"
        If sIntestazione.Contains("IVA") Then Return "IVA"
        If sIntestazione.Contains("QUANT") Or sIntestazione.Contains("QTA") Or sIntestazione.Contains("Q.TA") Then Return "QTA"
        If sIntestazione.Contains("PREZZO") Then Return "PREZZO"
        If sIntestazione.Contains("IMPORTO") Or sIntestazione.Contains("NETTO") Then Return "NETTO"
        ' Every heading starting with "SC" maps to SC1, so with several discount columns only the
        ' last one is kept.
        If sIntestazione.StartsWith("SC") Then Return "SC1"
        If sIntestazione = "UM" Or sIntestazione.Contains("U.M") Or sIntestazione.Contains("MIS") Then Return "UN_MIS"
        If sIntestazione.Contains("ART") Or sIntestazione.Contains("COD") Or sIntestazione.StartsWith("VETTORE/") Then Return "ART"
        Return ""
    End Function

    ''' <summary>
    ''' Reads a fixed-width file where each non-header record is one item line, and opens a new XML
    ''' file whenever the document number changes; records carry their own document number and date.
    ''' </summary>
    Public Sub LeggiFileEmmePI(ByVal spNomeFile As String)
        Dim fn As Integer
        Dim xCodCnd As String = ""
        Dim NumeroDoc As String
        Dim m As Integer
        Dim XMarca As String
        Dim XArt As String
        Dim XDesc As String
        Dim XUMisura As String
        Dim XQuant As String
        Dim XPr As Decimal
        Dim XSc1 As Decimal
        Dim XSc2 As Decimal
        Dim XSc3 As Decimal
        Dim XPScont As Decimal
        Dim XNetto As Decimal
        Dim XAliIva As Decimal
        Dim iva1 As Integer
        Dim aIvaCod() As String
        Dim aIvaVal() As Decimal
        Dim sDescriDoc As String = ""
        Dim zNumeroDoc As String
        Dim zParIva As String
        Dim zFornitore As String
        Dim xData As String = ""
        '
        ssql = " Select PART_IVA, A.FORNITORE  FROM ANAG_FOR As A INNER JOIN TAB_TRA_CLIFOR As B On A.FORNITORE = B.CLI_FOR "
        ssql = ssql + " WHERE B.COD_TRA = " + T2DB("EMMEPIDDT")
        ' Same supplier lookup as the ARGO reader, with the code "EMMEPIDDT" embedded in the SQL
        ' text.
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count > 0 Then
            zParIva = DBT2T(dtAdo, 0, "PART_IVA")
            zFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            zParIva = "00000000000"
            zFornitore = 0
        End If
        dtAdo.Dispose()
        '
        ReDim aIvaCod(-1)
        ReDim aIvaVal(-1)
        ssql = " Select CODICE, ALIQUOTA FROM TAB_PERIVA "
        ssql += " WHERE ALIQUOTA <> 0 "
        CreaRsAdo(ssql, 1, False)
        iva1 = 0
        While iva1 < dtAdo.Rows.Count
            ReDim Preserve aIvaCod(iva1)
            ReDim Preserve aIvaVal(iva1)
            aIvaCod(iva1) = DBT2T(dtAdo, iva1, "CODICE")
            aIvaVal(iva1) = dbN2N(dtAdo, iva1, "ALIQUOTA")
            iva1 += 1
        End While
        dtAdo.Dispose()
        '
        fn = FreeFile()
        FileOpen(fn, spNomeFile, OpenMode.Input)
        ' The whole file is loaded first; the loop below walks the array by index so it can skip
        ' records with GoTo.
        ReDim vRecEMMEPI(-1)
        m = 0
        Do While Not EOF(fn)
            ReDim Preserve vRecEMMEPI(m)
            vRecEMMEPI(m) = LineInput(fn)
            m += 1
        Loop
        FileClose(fn)
        '
        zNumeroDoc = ""
        sDescriDoc = ""
        m = 0
        fn = 0
        While m < vRecEMMEPI.Count()
            ' Blank records and records starting with "BH" produce no output.
            If Trim(vRecEMMEPI(m)) = "" Or Trim(Mid(vRecEMMEPI(m), 1, 2)) = "BH" Then
                GoTo vaiavanti
            End If
            '
            NumeroDoc = Trim(Mid(vRecEMMEPI(m), 3, 20))
            ' Only consecutive records with the same number share a file; fn = 0 marks that no
            ' file is open yet, since FreeFile never returns 0.
            If NumeroDoc <> zNumeroDoc Then
                If fn <> 0 Then
                    sDescriDoc = "</dettagli>"
                    Print(fn, sDescriDoc)
                    sDescriDoc = "</dataroot>"
                    Print(fn, sDescriDoc)
                    FileClose(fn)
                End If
                fn = FreeFile()
                ' Characters 23 to 32 hold the date; after "/" becomes "-", Mid(xData, 7, 4) is
                ' the year only when the date is written day first with a four-digit year.
                xData = Trim(Mid(vRecEMMEPI(m), 23, 10))
                xData = xData.Replace("/", "-")
                xCodCnd = "DTV&" + Mid(xData, 7, 4) + "&" + NumeroDoc.Trim + "&" + xData + "&" + zParIva + "&" + Trim(Str(zFornitore)) + ".xml"
                '
                FileOpen(fn, PercorsoFileTemp(sPathFileTemp, xCodCnd), OpenMode.Output)
                '
                sDescriDoc = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>"
                Print(fn, sDescriDoc)
                sDescriDoc = "<dataroot>"
                Print(fn, sDescriDoc)
                sDescriDoc = "<NUM_DOC>" + NumeroDoc.Trim + "</NUM_DOC>"
                Print(fn, sDescriDoc)
                sDescriDoc = "<DATA_DOC>" + xData.Trim + "</DATA_DOC>"
                Print(fn, sDescriDoc)
                sDescriDoc = "<dettagli>"
                Print(fn, sDescriDoc)
                zNumeroDoc = NumeroDoc
            End If
            sDescriDoc = "<RIGA>"
            Print(fn, sDescriDoc)
            '
            XMarca = Trim(Mid(vRecEMMEPI(m), 36, 3))
            sDescriDoc = "<MARCA>" + XMarca + "</MARCA>"
            Print(fn, sDescriDoc)
            '
            XArt = Trim(Mid(vRecEMMEPI(m), 39, 30))
            sDescriDoc = "<ART>" + XArt + "</ART>"
            Print(fn, sDescriDoc)
            '
            XDesc = VerificaXml(Trim(Mid(vRecEMMEPI(m), 69, 100)))
            ' After VerificaXml ("&" escaped), "<" and ">" become "-" so a description cannot open
            ' or close an element.
            XDesc = Replace(XDesc, "<", "-")
            XDesc = Replace(XDesc, ">", "-")
            sDescriDoc = "<DESC>" + XDesc + "</DESC>"
            Print(fn, sDescriDoc)
            '
            XUMisura = Trim(Mid(vRecEMMEPI(m), 205, 2))
            sDescriDoc = "<UN_MIS>" + XUMisura + "</UN_MIS>"
            Print(fn, sDescriDoc)
            '
            XQuant = Trim(Mid(vRecEMMEPI(m), 207, 15))
            sDescriDoc = "<QTA>" + XQuant + "</QTA>"
            Print(fn, sDescriDoc)
            '
            XPr = TP2N(Trim(Mid(vRecEMMEPI(m), 222, 15)), "5")
            XSc1 = TP2N(Trim(Mid(vRecEMMEPI(m), 237, 6)), "2")
            XSc2 = TP2N(Trim(Mid(vRecEMMEPI(m), 243, 6)), "2")
            XSc3 = TP2N(Trim(Mid(vRecEMMEPI(m), 249, 6)), "2")
            XPScont = TP2N(Trim(Mid(vRecEMMEPI(m), 255, 15)), "5")
            XNetto = TP2N(Trim(Mid(vRecEMMEPI(m), 270, 15)), "2")
            sDescriDoc = "<PREZZO>" + N2T(XPr, "5") + "</PREZZO>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<SC1>" + N2T(XSc1, "2") + "</SC1>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<SC2>" + N2T(XSc2, "2") + "</SC2>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<SC3>" + N2T(XSc3, "2") + "</SC3>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<PREZZO_SC>" + N2T(XPScont, "5") + "</PREZZO_SC>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<NETTO>" + N2T(XNetto, "5") + "</NETTO>"
            Print(fn, sDescriDoc)
            '
            XAliIva = TP2N(Trim(Mid(vRecEMMEPI(m), 285, 5)), "2")
            ' Linear search for the first table entry equal to the line's rate. A rate of 0 can
            ' never match, because zero rates were excluded, so it is written as "00"; an
            ' unmatched 4 becomes "04".
            JJ = 0
            Dim l As Boolean = False
            While JJ < aIvaVal.Count() And l = False
                If XAliIva = aIvaVal(JJ) Then
                    l = True
                Else
                    JJ += 1
                End If
            End While
            If l = True Then
                sDescriDoc = "<IVA>" + aIvaCod(JJ) + "</IVA>"
            Else
                sDescriDoc = "<IVA>" + Format(XAliIva, "00") + "</IVA>"
            End If
            Print(fn, sDescriDoc)
            sDescriDoc = "<DATI_ART/>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<DATI_ART_METEL>"
            Print(fn, sDescriDoc)
            ' METEL sigla, brand and code come from 169 to 171, 172 to 174 and 175 to 201.
            sDescriDoc = "<SIGLA_MET>" + Trim(Mid(vRecEMMEPI(m), 169, 3)) + "</SIGLA_MET>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<MARCHIO_MET>" + Trim(Mid(vRecEMMEPI(m), 172, 3)) + "</MARCHIO_MET>"
            Print(fn, sDescriDoc)
            sDescriDoc = "<CODICE_MET>" + Trim(Mid(vRecEMMEPI(m), 175, 27)) + "</CODICE_MET>"
            Print(fn, sDescriDoc)
            sDescriDoc = "</DATI_ART_METEL>"
            Print(fn, sDescriDoc)
            '
            sDescriDoc = "</RIGA>"
            Print(fn, sDescriDoc)
' Skipped records land here, so the index still advances and the loop ends.
vaiavanti:
            m += 1
        End While
        ' Closes the last document; if the file had only header or blank records, no XML was
        ' created.
        If fn <> 0 Then
            sDescriDoc = "</dettagli>"
            Print(fn, sDescriDoc)
            sDescriDoc = "</dataroot>"
            Print(fn, sDescriDoc)
            FileClose(fn)
        End If

    End Sub


    ''' <summary>
    ''' Reads a fixed-width file whose first or second record, marked "01", is the document header
    ''' and whose remaining records are item lines; the whole input produces a single XML file.
    ''' </summary>
    Public Sub LeggiFileIDROCENTRO(ByVal spNomeFile As String)
        Dim spTestoAtt As String
        Dim fn As Integer
        Dim ztestoDes As String
        Dim ztesto As String
        Dim i As Integer
        Dim xCodCnd As String
        Dim zParIva As String
        Dim zFornitore As Long
        '
        ReDim vRecIDROCENTRO(-1)
        fn = FreeFile()
        FileOpen(fn, spNomeFile, OpenMode.Input)
        Do While Not EOF(fn)
            spTestoAtt = LineInput(fn)
            If Trim(spTestoAtt) <> "" Then
                ReDim Preserve vRecIDROCENTRO(i)
                vRecIDROCENTRO(i) = spTestoAtt
                i += 1
            End If
        Loop
        FileClose(fn)
        '
        spTestoAtt = ""
        '
        ssql = " SELECT PART_IVA, A.FORNITORE FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql = ssql + " WHERE B.COD_TRA = " + T2DB("IDRODDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count > 0 Then
            zParIva = DBT2T(dtAdo, 0, "PART_IVA")
            zFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            zParIva = "00000000000"
            zFornitore = 0
        End If
        dtAdo.Dispose()
        '
        Dim inizio As Integer
        ' The header is taken at index 0 or 1, whichever starts with "01"; if neither does,
        ' reading starts at 0 and record 0 is treated as the header anyway.
        If Mid(vRecIDROCENTRO(0), 1, 2) = "01" Then
            inizio = 0
        ElseIf Mid(vRecIDROCENTRO(1), 1, 2) = "01" Then
            inizio = 1
        Else
            inizio = 0
        End If
        '

        fn = 0
        i = inizio
        While i < vRecIDROCENTRO.Count()
            ' The header holds a yyyymmdd date at 13 to 20 and the document number at 21 to 29;
            ' these join into year (first 4 chars) plus number (next 9).
            ztestoDes = Mid(vRecIDROCENTRO(i), 13, 4) + Mid(vRecIDROCENTRO(i), 21, 9)

            ' Only the header index opens a file, so everything after it goes into that one
            ' document.
            If i = inizio Then
                If fn <> 0 Then
                    spTestoAtt = "</dettagli>"
                    Print(fn, spTestoAtt)
                    spTestoAtt = "</dataroot>"
                    Print(fn, spTestoAtt)
                    FileClose(fn)

                End If
                fn = FreeFile()
                ' Unlike the other readers, this name has no date segment: "DTV&<year>&<9-char
                ' number>&<VAT number>&<supplier>.xml". The number is not trimmed.
                xCodCnd = "DTV&" + Mid(ztestoDes, 1, 4) + "&" + Mid(ztestoDes, 5, 9) + "&" + zParIva + "&" + Trim(Str(zFornitore)) + ".xml"

                FileOpen(fn, PercorsoFileTemp(sPathFileTemp, xCodCnd), OpenMode.Output)
                '
                spTestoAtt = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>"
                Print(fn, spTestoAtt)
                spTestoAtt = "<dataroot>"
                Print(fn, spTestoAtt)
                spTestoAtt = "<NUM_DOC>" + Mid(ztestoDes, 5, 9) + "</NUM_DOC>"
                Print(fn, spTestoAtt)
                ' Rebuilds dd/MM/yyyy from the yyyymmdd characters at 13 to 20.
                spTestoAtt = "<DATA_DOC>" + Mid(vRecIDROCENTRO(i), 19, 2) + "/" + Mid(vRecIDROCENTRO(i), 17, 2) + "/" + Mid(vRecIDROCENTRO(i), 13, 4) + "</DATA_DOC>"
                Print(fn, spTestoAtt)
                spTestoAtt = "<dettagli>"
                Print(fn, spTestoAtt)

                ' Moves past the header in the same iteration, so the code below already writes
                ' the first detail record.
                i += 1
            End If

            spTestoAtt = "<RIGA>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<MARCA>" + "IDC" + "</MARCA>"
            Print(fn, spTestoAtt)
            ' Detail layout: article 7 to 21, description 22 to 51, unit 52 to 53, quantity 54 to
            ' 62, price 63 to 78, VAT code 92 to 93, net amount 140 to 152. The brand is always
            ' "IDC".
            spTestoAtt = "<ART>" + Trim(Mid(vRecIDROCENTRO(i), 7, 15)) + "</ART>"
            Print(fn, spTestoAtt)
            ztesto = VerificaXml(Mid(vRecIDROCENTRO(i), 22, 30))
            ztesto = Replace(ztesto, "<", "-")
            ztesto = Replace(ztesto, ">", "-")
            ' Double quotes in the description become two apostrophes.
            ztesto = Replace(ztesto, """", "''")
            ztesto = Replace(ztesto, "°", "°")
            spTestoAtt = "<DESC>" + ztesto + "</DESC>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<UN_MIS>" + Mid(vRecIDROCENTRO(i), 52, 2) + "</UN_MIS>"
            Print(fn, spTestoAtt)
            ' Quantity and price have an implied decimal point; a comma is inserted between the
            ' integer part (54 to 60, 63 to 73) and the decimals (61 to 62, 74 to 78), and the
            ' result is written with no further formatting.
            spTestoAtt = "<QTA>" + Mid(vRecIDROCENTRO(i), 54, 7) + "," + Mid(vRecIDROCENTRO(i), 61, 2) + "</QTA>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<PREZZO>" + Mid(vRecIDROCENTRO(i), 63, 11) + "," + Mid(vRecIDROCENTRO(i), 74, 5) + "</PREZZO>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<SC1></SC1>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<SC2></SC2>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<SC3></SC3>"
            Print(fn, spTestoAtt)
            Dim qta As Decimal = TP2N(Mid(vRecIDROCENTRO(i), 54, 7) + "," + Mid(vRecIDROCENTRO(i), 61, 2), "2")
            Dim netto As Decimal = TP2N(Mid(vRecIDROCENTRO(i), 140, 11) + "," + Mid(vRecIDROCENTRO(i), 151, 2), "2")
            ' The discounted unit price is derived as net amount divided by quantity and rounded
            ' with Arr; for a quantity read as 4 and a net amount read as 10 it is 2.5. A zero
            ' quantity gives 0 instead of dividing.
            Dim prezzosc As Decimal = If(qta = 0, 0, Arr(netto / qta, "5", "5"))
            spTestoAtt = "<PREZZO_SC>" + N2T(prezzosc, "5") + "</PREZZO_SC>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<NETTO>" + Mid(vRecIDROCENTRO(i), 140, 11) + "," + Mid(vRecIDROCENTRO(i), 151, 2) + "</NETTO>"
            Print(fn, spTestoAtt)
            ' The VAT code is copied straight from the record, with no lookup in TAB_PERIVA.
            spTestoAtt = "<IVA>" + Mid(vRecIDROCENTRO(i), 92, 2) + "</IVA>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<DATI_ART/>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<DATI_ART_METEL>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<SIGLA_MET></SIGLA_MET>"
            Print(fn, spTestoAtt)
            spTestoAtt = "<CODICE_MET></CODICE_MET>"
            Print(fn, spTestoAtt)
            spTestoAtt = "</DATI_ART_METEL>"
            Print(fn, spTestoAtt)
            spTestoAtt = "</RIGA>"
            Print(fn, spTestoAtt)

            i += 1
        End While
        ' Closes the single document opened at the header.
        If fn <> 0 Then
            spTestoAtt = "</dettagli>"
            Print(fn, spTestoAtt)
            spTestoAtt = "</dataroot>"
            Print(fn, spTestoAtt)
            FileClose(fn)

        End If

    End Sub

End Class
