' Converts supplier delivery-note text files into XML files in the temporary folder, one XML per
' document, each with the same layout: dataroot, NUM_DOC, DATA_DOC, then one RIGA per detail line
' inside dettagli. Each routine reads the whole input into a shared array (vRecDEMO or vRecSACCHI)
' before writing anything. It looks up the supplier's VAT number and code through the transcoding
' table, and both go into the output name, which starts with DTV& and ends with VAT&supplier.xml.
' The DEMO reader handles one fixed-width document whose first line is the header. The SACCHI
' readers split one file into several documents, fixed-width or semicolon-separated, whenever the
' document key changes between consecutive lines.
Imports valvaNor.Globale

Partial Public Class FrmImport
    Inherits Form

    ''' <summary>
    ''' Reads a single-document fixed-width file: element 0 carries the header (number and date) and
    ''' every later element is one detail line. All of them are written to one XML file.
    ''' </summary>
    Sub LeggiFileDEMO(ByVal spNomeFile As String)
        Dim idFileDOC As Integer
        Dim cRigheDoc As Integer
        Dim sRigaDOC As String
        Dim scRigaDet As String
        Dim sTESTA As String
        Dim nRec As Decimal
        Dim dDATA_DOC As String
        Dim sNUM_DOC As String
        Dim sPart_Iva As String
        Dim sDescLen As String
        Dim nQta As Decimal
        Dim nPrezzoUnitario As Decimal
        Dim nPrezzoSCONTATO As Decimal
        Dim nNetto As Decimal
        Dim nDATA_DOC As Date
        Dim idFileDias As Integer
        Dim nFornitore As Long

        ' Finds the supplier linked to the transcoding code DEMODDT; CreaRsAdo is expected to fill
        ' the shared dtAdo that the next lines read, and only the first row is used.
        ssql = " SELECT PART_IVA, A.FORNITORE FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql += " WHERE B.COD_TRA = " & T2DB("DEMODDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count > 0 Then
            sPart_Iva = DBT2T(dtAdo, 0, "PART_IVA")
            nFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            ' With no linked supplier the name still gets a VAT part of eleven zeros and a
            ' supplier code of 0.
            sPart_Iva = "00000000000"
            nFornitore = 0
        End If
        dtAdo.Dispose()

        idFileDOC = FreeFile()
        FileOpen(idFileDOC, spNomeFile, OpenMode.Input)
        ' ReDim to -1 leaves an empty array, and each line grows it by one with Preserve, so after
        ' the loop the count equals the number of lines read.
        ReDim vRecDEMO(-1)
        cRigheDoc = 0
        Do While Not EOF(idFileDOC)
            ReDim Preserve vRecDEMO(cRigheDoc)
            vRecDEMO(cRigheDoc) = LineInput(idFileDOC)
            cRigheDoc += 1
        Loop
        FileClose(idFileDOC)

        sRigaDOC = ""

        idFileDOC = FreeFile()
        ' The header holds the date as yyyyMMdd at columns 53-60 and it is rebuilt as dd-MM-yyyy;
        ' e.g. 20240315 becomes 15-03-2024. At least one line is needed, because element 0 is read
        ' unconditionally.
        dDATA_DOC = Mid(vRecDEMO(0), 59, 2) & "-" & Mid(vRecDEMO(0), 57, 2) & "-" & Mid(vRecDEMO(0), 53, 4)

        sNUM_DOC = Mid(vRecDEMO(0), 41, 12)

        ' Mid(dDATA_DOC, 7, 4) takes the year back out of the dd-MM-yyyy string, so with number
        ' 000000001234 the name becomes DTV&2024&000000001234&15-03-2024&VAT&supplier.xml.
        Dim sNomeFile As String = "DTV&" & Mid(dDATA_DOC, 7, 4) & "&" & sNUM_DOC & "&" & dDATA_DOC & "&" & sPart_Iva & "&" & Trim(Str(nFornitore)) & ".xml"

        FileOpen(idFileDOC, PercorsoFileTemp(sPathFileTemp, sNomeFile), OpenMode.Output)
        sRigaDOC = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>"
        Print(idFileDOC, sRigaDOC)
        sRigaDOC = "<dataroot>"
        Print(idFileDOC, sRigaDOC)
        sRigaDOC = "<NUM_DOC>" & sNUM_DOC & "</NUM_DOC>"
        Print(idFileDOC, sRigaDOC)
        ' The date is written with slashes, e.g. 15/03/2024.
        sRigaDOC = "<DATA_DOC>" & dDATA_DOC.Replace("-", "/") & "</DATA_DOC>"
        Print(idFileDOC, sRigaDOC)
        sRigaDOC = "<dettagli>"
        Print(idFileDOC, sRigaDOC)
        ' Detail lines start at index 1 because index 0 is the header already used above.
        cRigheDoc = 1
        Do While cRigheDoc < vRecDEMO.Count
            sRigaDOC = "<RIGA>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<MARCA>" & Mid(vRecDEMO(cRigheDoc), 141, 3).Trim & "</MARCA>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<ART>" & Mid(vRecDEMO(cRigheDoc), 144, 29).Trim & "</ART>"
            Print(idFileDOC, sRigaDOC)
            ' VerificaXml processes the description first, then any remaining angle brackets
            ' become " -" and "-" so they cannot open or close a tag.
            sDescLen = VerificaXml(Mid(vRecDEMO(cRigheDoc), 173, 35).Trim)
            sDescLen = Replace(sDescLen, "<", " -")
            sDescLen = Replace(sDescLen, ">", "-")
            sRigaDOC = "<DESC>" & sDescLen & "</DESC>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<UN_MIS>" & Mid(vRecDEMO(cRigheDoc), 208, 2).Trim & "</UN_MIS>"
            Print(idFileDOC, sRigaDOC)
            ' Quantity is stored as an integer in hundredths at columns 216-223; "00000250" gives
            ' 250 and then 2.5.
            nRec = Val(Mid(vRecDEMO(cRigheDoc), 216, 8).Trim)
            nQta = nRec / 100
            sRigaDOC = "<QTA>" & N2TP(nQta, 2) & "</QTA>"
            Print(idFileDOC, sRigaDOC)
            ' Price is in thousandths at columns 228-238, e.g. 12500 is written with three
            ' decimals as 12.5.
            nRec = Val(Mid(vRecDEMO(cRigheDoc), 228, 11).Trim)
            sRigaDOC = "<PREZZO>" & N2TP(nRec / 1000, 3) & "</PREZZO>"
            Print(idFileDOC, sRigaDOC)
            ' The discount at columns 242-245 is in hundredths (1050 gives 10.5); Arr receives it
            ' with 0 as second argument and N2TP prints it with no decimals. SC2 and SC3 stay
            ' empty.
            nRec = Val(Mid(vRecDEMO(cRigheDoc), 242, 4).Trim)
            nRec = Arr(nRec / 100, 0, 5)
            sRigaDOC = "<SC1>" & N2TP(nRec, 0) & "</SC1>" ' Sconti su singola Riga
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<SC2></SC2>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<SC3></SC3>"
            Print(idFileDOC, sRigaDOC)
            ' Net amount is in hundredths at columns 246-258; the discounted unit price is net
            ' divided by quantity, e.g. 1234.50 / 2.5 = 493.8, written with four decimals.
            nRec = Val(Mid(vRecDEMO(cRigheDoc), 246, 13).Trim)
            nNetto = nRec / 100
            ' A zero quantity (also a blank or short line) writes 0 instead of dividing.
            nPrezzoSCONTATO = If(nQta = 0, 0, nNetto / nQta)
            sRigaDOC = "<PREZZO_SC>" & N2T(nPrezzoSCONTATO, 4) & "</PREZZO_SC>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<NETTO>" & N2T(nNetto, 2) & "</NETTO>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<IVA>" & Mid(vRecDEMO(cRigheDoc), 264, 2).Trim & "</IVA>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<DATI_ART/>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "<DATI_ART_METEL>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "</DATI_ART_METEL>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "</RIGA>"
            Print(idFileDOC, sRigaDOC)
            cRigheDoc += 1
        Loop

        ' FreeFile returned a nonzero number when the output was opened, so this block closes the
        ' dettagli and dataroot tags and the file.
        If idFileDOC Then
            sRigaDOC = "</dettagli>"
            Print(idFileDOC, sRigaDOC)
            sRigaDOC = "</dataroot>"
            Print(idFileDOC, sRigaDOC)
            FileClose(idFileDOC)
        End If

    End Sub


    ''' <summary>
    ''' Reads a fixed-width file that may hold several documents; each run of consecutive lines with
    ''' the same 11-character key at columns 6-16 becomes its own XML file, so lines of one document
    ''' must be adjacent.
    ''' </summary>
    Sub LeggiFileSACCHI(ByVal spNomeFile As String)
        Dim idFileDOC As Integer
        Dim cRigheDoc As Integer
        Dim sRigaDOC As String
        Dim scRigaDet As String
        Dim sTESTA As String
        Dim nRec As Decimal
        Dim dDATA_DOC As String
        Dim sNUM_DOC As String
        Dim sPart_Iva As String
        Dim sDescLen As String
        Dim nQta As Decimal
        Dim nPrezzoUnitario As Decimal
        Dim nPrezzoSCONTATO As Decimal
        Dim nNetto As Decimal
        Dim nDATA_DOC As Date
        Dim idFileDias As Integer
        Dim nFornitore As Long
        Dim sToldo As String

        idFileDOC = FreeFile()
        FileOpen(idFileDOC, spNomeFile, OpenMode.Input)
        ' The shared array is emptied first, so no line of a previous file is left in it.
        ReDim vRecSACCHI(-1)
        ' cRigheDoc starts from its default of 0 here, so the first line goes to index 0.
        Do While Not EOF(idFileDOC)
            ReDim Preserve vRecSACCHI(cRigheDoc)
            vRecSACCHI(cRigheDoc) = LineInput(idFileDOC)
            cRigheDoc += 1
        Loop
        FileClose(idFileDOC)

        ' Same supplier lookup as the DEMO reader but for transcoding code SACCHIDDT, with the
        ' same eleven-zero and 0 fallback.
        ssql = " SELECT PART_IVA, A.FORNITORE FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql += " WHERE B.COD_TRA = " & T2DB("SACCHIDDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count > 0 Then
            sPart_Iva = DBT2T(dtAdo, 0, "PART_IVA")
            nFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            sPart_Iva = "00000000000"
            nFornitore = 0
        End If
        dtAdo.Dispose()

        sTESTA = ""
        sToldo = ""
        ' sRigaDOC is reused to hold the previous line's key; starting it empty makes the first
        ' line always open a new file.
        sRigaDOC = ""
        cRigheDoc = 0
        ' 0 marks that no output file is open yet, so the first key change has nothing to close.
        idFileDOC = 0
        Do While cRigheDoc < vRecSACCHI.Count
            ' The key is read from every line, and a change against the previous line starts a new
            ' document.
            sToldo = Mid(vRecSACCHI(cRigheDoc), 6, 11)
            If sToldo <> sRigaDOC Then
                If idFileDOC Then
                    sTESTA = "</dettagli>"
                    Print(idFileDOC, sTESTA)
                    sTESTA = "</dataroot>"
                    Print(idFileDOC, sTESTA)
                    FileClose(idFileDOC)
                End If

                idFileDOC = FreeFile()

                ' The key is split as a 4-character part and a 7-character part; key 2024A000123
                ' gives DTV&2024&A000123&VAT&supplier.xml.
                Dim sNomeFile As String = "DTV&" & Mid(sToldo, 1, 4) & "&" & Mid(sToldo, 5, 7) & "&" & sPart_Iva & "&" & Trim(Str(nFornitore)) & ".xml"

                FileOpen(idFileDOC, PercorsoFileTemp(sPathFileTemp, sNomeFile), OpenMode.Output)
                sTESTA = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<dataroot>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<NUM_DOC>" & sToldo & "</NUM_DOC>"
                Print(idFileDOC, sTESTA)

                ' The date comes from columns 17-24 as yyyyMMdd of the line that starts the
                ' document and is written as dd/MM/yyyy.
                sTESTA = "<DATA_DOC>" & Mid(vRecSACCHI(cRigheDoc), 23, 2) & "/" & Mid(vRecSACCHI(cRigheDoc), 21, 2) & "/" & Mid(vRecSACCHI(cRigheDoc), 17, 4) & "</DATA_DOC>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<dettagli>"
                Print(idFileDOC, sTESTA)
            End If


            sTESTA = "<RIGA>"
            Print(idFileDOC, sTESTA)
            ' Brand, unit and the quantity and price parts are copied untrimmed, so their padding
            ' reaches the XML.
            sTESTA = "<MARCA>" & Mid(vRecSACCHI(cRigheDoc), 39, 3) & "</MARCA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<ART>" & Trim(Mid(vRecSACCHI(cRigheDoc), 42, 17)) & "</ART>"
            Print(idFileDOC, sTESTA)
            sDescLen = VerificaXml(Mid(vRecSACCHI(cRigheDoc), 59, 60))
            ' Unlike the DEMO reader, a "<" becomes "-" here, not " -".
            sDescLen = Replace(sDescLen, "<", "-")
            sDescLen = Replace(sDescLen, ">", "-")
            sTESTA = "<DESC>" & sDescLen & "</DESC>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<UN_MIS>" & Mid(vRecSACCHI(cRigheDoc), 119, 2) & "</UN_MIS>"
            Print(idFileDOC, sTESTA)
            ' Quantity is rebuilt as integer part, comma, three decimals: "00000012" and "500"
            ' give "00000012,500".
            sTESTA = "<QTA>" & Mid(vRecSACCHI(cRigheDoc), 121, 8) & "," & Mid(vRecSACCHI(cRigheDoc), 129, 3) & "</QTA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<PREZZO>" & Mid(vRecSACCHI(cRigheDoc), 132, 8) & "," & Mid(vRecSACCHI(cRigheDoc), 140, 5) & "</PREZZO>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC1></SC1>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC2></SC2>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC3></SC3>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<PREZZO_SC></PREZZO_SC>"
            Print(idFileDOC, sTESTA)
            ' The same text pieces are converted to numbers so the net amount is quantity times
            ' unit price, e.g. 12.5 × 3.2 = 40, passed to Arr with "2" and written by N2TP with
            ' two decimals.
            nQta = TP2N(Mid(vRecSACCHI(cRigheDoc), 121, 8) & "," & Mid(vRecSACCHI(cRigheDoc), 129, 3), "3")
            nPrezzoUnitario = TP2N(Mid(vRecSACCHI(cRigheDoc), 132, 8) & "," & Mid(vRecSACCHI(cRigheDoc), 140, 5), "5")
            nNetto = Arr((nQta * nPrezzoUnitario), "2", "5")

            sTESTA = "<NETTO>" & N2TP(nNetto, "2") & "</NETTO>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<IVA></IVA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<DATI_ART/>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<DATI_ART_METEL>"
            Print(idFileDOC, sTESTA)
            ' Brand and article are repeated inside DATI_ART_METEL, the article trimmed as in ART.
            sTESTA = "<SIGLA_MET>" & Mid(vRecSACCHI(cRigheDoc), 39, 3) & "</SIGLA_MET>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<CODICE_MET>" & Trim(Mid(vRecSACCHI(cRigheDoc), 42, 17)) & "</CODICE_MET>"
            Print(idFileDOC, sTESTA)
            sTESTA = "</DATI_ART_METEL>"
            Print(idFileDOC, sTESTA)
            sTESTA = "</RIGA>"
            Print(idFileDOC, sTESTA)

            ' Remembering the key after writing the line lets the next iteration detect where the
            ' document ends.
            sRigaDOC = sToldo
            cRigheDoc += 1
        Loop

        ' After the last line the document still open gets its closing tags; with an empty file
        ' idFileDOC stays 0 and nothing is written.
        If idFileDOC Then
            sTESTA = "</dettagli>"
            Print(idFileDOC, sTESTA)

            sTESTA = "</dataroot>"
            Print(idFileDOC, sTESTA)
            FileClose(idFileDOC)
        End If

    End Sub

    ''' <summary>
    ''' Reads a semicolon-separated export whose first line names the columns. It groups consecutive
    ''' lines by year plus DDT number into XML files like the fixed-width SACCHI reader, but has no
    ''' price and takes the net value as given.
    ''' </summary>
    Sub LeggiFileSACCHI2025(ByVal spNomeFile As String)
        Dim idFileDOC As Integer
        Dim cRigheDoc As Integer
        Dim sRigaDOC As String
        Dim scRigaDet As String
        Dim sTESTA As String
        Dim nRec As Decimal
        Dim dDATA_DOC As String
        Dim sNUM_DOC As String
        Dim sPart_Iva As String
        Dim sDescLen As String
        Dim nPrezzoUnitario As Decimal
        Dim nPrezzoSCONTATO As Decimal
        Dim nNetto As Decimal
        Dim nDATA_DOC As Date
        Dim idFileDias As Integer
        Dim nFornitore As Long
        Dim sToldo As String
        Dim n, m As Integer
        Dim vSpl() As String
        Dim sXML_Data As String
        Dim sXML_Toldo As String
        Dim sXML_TOLDO_OLD As String
        Dim nDATA As Integer
        Dim nTOLDO As Integer
        Dim nMARCA As Integer
        Dim nART_DESCRIZ As Integer
        Dim nARTICOLO As Integer
        Dim nUM_MISURA As Integer
        Dim nQTa As Integer
        Dim nImposta As Integer
        Dim sqta As String
        Dim snetto As String

        idFileDOC = FreeFile()
        FileOpen(idFileDOC, spNomeFile, OpenMode.Input)
        ReDim vRecSACCHI(-1)
        Do While Not EOF(idFileDOC)
            ReDim Preserve vRecSACCHI(cRigheDoc)
            vRecSACCHI(cRigheDoc) = LineInput(idFileDOC)
            cRigheDoc += 1
        Loop
        FileClose(idFileDOC)

        ssql = " SELECT PART_IVA, A.FORNITORE FROM ANAG_FOR AS A INNER JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
        ssql += " WHERE B.COD_TRA = " & T2DB("SACCHIDDT")
        CreaRsAdo(ssql, 2, False)
        If dtAdo.Rows.Count > 0 Then
            sPart_Iva = DBT2T(dtAdo, 0, "PART_IVA")
            nFornitore = dbN2N(dtAdo, 0, "FORNITORE")
        Else
            sPart_Iva = "00000000000"
            nFornitore = 0
        End If
        dtAdo.Dispose()

        sTESTA = ""
        sXML_TOLDO_OLD = ""
        sXML_Toldo = ""
        ReDim vSpl(-1)
        ' Column positions are found by exact header text; a header that does not match leaves its
        ' index at the default 0, so that field is then read from the first column.
        vSpl = Split(vRecSACCHI(0), ";")
        For n = 0 To vSpl.Count - 1
            If vSpl(n) = "Data Documento" Then nDATA = n
            If vSpl(n) = "Numero DDT" Then nTOLDO = n
            If vSpl(n) = "Codice Articolo" Then nMARCA = n
            If vSpl(n) = "Descrizione Articolo" Then nART_DESCRIZ = n
            If vSpl(n) = "Unita di misura dell'articolo" Then nUM_MISURA = n
            If vSpl(n) = "Quantita consegnata" Then nQTa = n
            If vSpl(n) = "Valore netto" Then nImposta = n
        Next

        cRigheDoc = 1
        idFileDOC = 0
        Do While cRigheDoc < vRecSACCHI.Count
            ReDim vSpl(-1)
            vSpl = Split(vRecSACCHI(cRigheDoc), ";")
            ' The key joins the first four characters of the date (the year) with the DDT number,
            ' e.g. 20240315 and 456 give 2024456, so equal numbers in different years start
            ' different files.
            sXML_TOLDO_OLD = Mid(vSpl(nDATA), 1, 4) & vSpl(nTOLDO)
            If sXML_TOLDO_OLD <> sXML_Toldo Then
                If idFileDOC Then
                    sTESTA = "</dettagli>"
                    Print(idFileDOC, sTESTA)
                    sTESTA = "</dataroot>"
                    Print(idFileDOC, sTESTA)
                    FileClose(idFileDOC)
                End If

                idFileDOC = FreeFile()

                ' Mid from position 5 takes everything after the year, so the number part of the
                ' name has whatever length the DDT number has.
                Dim sNomeFile As String = "DTV&" & Mid(sXML_TOLDO_OLD, 1, 4) & "&" & Mid(sXML_TOLDO_OLD, 5) & "&" & sPart_Iva & "&" & Trim(Str(nFornitore)) & ".xml"

                FileOpen(idFileDOC, PercorsoFileTemp(sPathFileTemp, sNomeFile), OpenMode.Output)
                sTESTA = "<?xml version=""1.0"" encoding=""ISO-8859-1"" standalone=""no"" ?>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<dataroot>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<NUM_DOC>" & vSpl(nTOLDO) & "</NUM_DOC>"
                Print(idFileDOC, sTESTA)
                ' Date Documento is expected as yyyyMMdd and is written as dd/MM/yyyy.
                sTESTA = "<DATA_DOC>" & Mid(vSpl(nDATA), 7, 2) & "/" & Mid(vSpl(nDATA), 5, 2) & "/" & Mid(vSpl(nDATA), 1, 4) & "</DATA_DOC>"
                Print(idFileDOC, sTESTA)
                sTESTA = "<dettagli>"
                Print(idFileDOC, sTESTA)
            End If

            sTESTA = "<RIGA>"
            Print(idFileDOC, sTESTA)
            ' Codice Articolo carries the brand in its first three characters and the article code
            ' in the rest, e.g. ABC12345 gives brand ABC and article 12345.
            sTESTA = "<MARCA>" & Mid(vSpl(nMARCA), 1, 3) & "</MARCA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<ART>" & Trim(Mid(vSpl(nMARCA), 4)) & "</ART>"
            Print(idFileDOC, sTESTA)
            sXML_Data = VerificaXml(vSpl(nART_DESCRIZ))
            sXML_Data = Replace(sXML_Data, "<", "-")
            sXML_Data = Replace(sXML_Data, ">", "-")
            sTESTA = "<DESC>" & sXML_Data & "</DESC>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<UN_MIS>" & vSpl(nUM_MISURA) & "</UN_MIS>"
            Print(idFileDOC, sTESTA)
            ' Dots become commas so the quantity uses a decimal comma like the fixed-width format;
            ' "12.500" is written as "12,500".
            sqta = Replace(vSpl(nQTa), ".", ",")
            sTESTA = "<QTA>" & sqta & "</QTA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<PREZZO></PREZZO>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC1></SC1>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC2></SC2>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SC3></SC3>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<PREZZO_SC></PREZZO_SC>"
            Print(idFileDOC, sTESTA)
            ' The Valore netto column is copied as the net amount with the same dot-to-comma
            ' change, without any calculation.
            snetto = Replace(vSpl(nImposta), ".", ",")
            sTESTA = "<NETTO>" & snetto & "</NETTO>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<IVA></IVA>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<DATI_ART/>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<DATI_ART_METEL>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<SIGLA_MET>" & Mid(vSpl(nMARCA), 1, 3) & "</SIGLA_MET>"
            Print(idFileDOC, sTESTA)
            sTESTA = "<CODICE_MET>" & Trim(Mid(vSpl(nMARCA), 4)) & "</CODICE_MET>"
            Print(idFileDOC, sTESTA)
            sTESTA = "</DATI_ART_METEL>"
            Print(idFileDOC, sTESTA)
            sTESTA = "</RIGA>"
            Print(idFileDOC, sTESTA)

            sXML_Toldo = sXML_TOLDO_OLD
            cRigheDoc += 1
        Loop

        ' Closes the last document left open by the loop; with only a header line no file is
        ' opened and this is skipped.
        If idFileDOC Then
            sTESTA = "</dettagli>"
            Print(idFileDOC, sTESTA)

            sTESTA = "</dataroot>"
            Print(idFileDOC, sTESTA)
            FileClose(idFileDOC)
        End If

    End Sub


End Class
