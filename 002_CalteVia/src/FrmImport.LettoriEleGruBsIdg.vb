' Converts three supplier transport-document formats into XML files written under sPathFileTemp: a
' semicolon-separated file, a fixed-width file of T header and C detail records, and a fixed-width
' file of one header line followed by detail lines. Each method first finds the supplier's VAT
' number and code through TAB_TRA_CLIFOR by a fixed transfer code, and puts both into the output
' file name. Each method then reads the whole input into a shared array (vRecBS or vRecIDG) before
' writing anything. It emits dataroot documents holding NUM_DOC, DATA_DOC and a dettagli list of
' RIGA elements. Queries go through the shared ssql and dtAdo filled by CreaRsAdo, so each result
' is read and disposed before the next query is built.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO

Imports System.IO.Compression
Imports Newtonsoft.Json
Imports valvaNor.Globale
Imports gl = valvaNor.Globale

#End Region

Partial Public Class FrmImport
    Inherits Form

#Region "Documenti di Trasporto"

    ''' <summary>
    ''' Splits each line on semicolons, skips the first line, and starts a new XML file whenever
    ''' field 1 (the document number) differs from the previous line's, so lines of one document
    ''' must be consecutive to land in one file.
    ''' </summary>
    Sub LeggiFileEleGru01(spNomeFile As String)

        Dim vRec() As String
        Dim NumFileOut As Integer
        Dim I As Integer
        Dim spRec As String
        Dim spIns As String
        Dim spxml As String
        Dim spCodEle As String
        Dim spPartIVA As String
        Dim spIndice As Int64
        Dim spDataDoc As String
        Dim spDesc As String
        Dim nQta As Decimal
        Dim nSc1 As Decimal
        Dim nSc2 As Decimal
        Dim nSc3 As Decimal
        Dim nImporto As Decimal
        Dim nPrezzo As Decimal

        spCodEle = ""
        spIns = ""

        ' The supplier row is found by the transfer code EG01DDT; only the first row's PART_IVA
        ' and FORNITORE are used.
        ssql = " Select PART_IVA, A.FORNITORE FROM ANAG_FOR As A INNER JOIN TAB_TRA_CLIFOR As B On A.FORNITORE = B.CLI_FOR "
        ssql = ssql & " WHERE B.COD_TRA = " & T2DB("EG01DDT")
        CreaRsAdo(ssql, 2, False)

        If dtAdo.Rows.Count > 0 Then

            spPartIVA = DBT2T(dtAdo, 0, "PART_IVA")
            spIndice = Convert.ToInt64(dbN2N(dtAdo, 0, "FORNITORE"))

        Else    'aSsegno Valori fittizzi

            ' With no matching row the output is still written, with these placeholder values in
            ' the file name.
            spPartIVA = "00000000000"
            spIndice = 0

        End If
        dtAdo.Dispose()

        ' The input is loaded completely into vRecBS, growing it one line at a time with ReDim
        ' Preserve, and closed before any output file is opened.
        NumFileOut = FreeFile()
        FileOpen(NumFileOut, spNomeFile, OpenMode.Input)

        ReDim vRecBS(-1)
        I = 0
        While Not EOF(NumFileOut)

            ReDim Preserve vRecBS(I)
            vRecBS(I) = LineInput(NumFileOut)
            I = I + 1

        End While
        FileClose(NumFileOut)

        spCodEle = ""
        spIns = ""

        ' Starting at 1 skips the first input line; NumFileOut = 0 means no output file is open
        ' yet, which both closing blocks test.
        I = 1
        NumFileOut = 0
        While I < vRecBS.Count

            ReDim vRec(-1)
            vRec = vRecBS(I).Split(";")


            ' spCodEle starts empty, so the first data line opens a file unless its field 1 is
            ' empty; each later change closes the open document before opening the next.
            If vRec(1) <> spCodEle Then

                ' 23 9 2020 Inizio 
                If NumFileOut <> 0 Then

                    spIns = "</dettagli>"
                    Print(NumFileOut, spIns)
                    spIns = "</dataroot>"
                    Print(NumFileOut, spIns)
                    FileClose(NumFileOut)

                End If
                'Fine 

                NumFileOut = FreeFile()
                ' Slashes become dashes so the date can sit in a file name; for a date 12/03/2021,
                ' spDataDoc is 12-03-2021, Mid(...,7,4) gives 2021, and the name is
                ' DTV&2021&number&12-03-2021&VAT&code.xml.
                spDataDoc = vRec(2)
                spDataDoc = spDataDoc.Replace("/", "-")
                spxml = "DTV&" & Mid(spDataDoc, 7, 4) & "&" & vRec(1).Trim & "&" & spDataDoc & "&" & spPartIVA & "&" & Trim(Str(spIndice)) & ".xml"

                FileOpen(NumFileOut, sPathFileTemp & "\" & spxml, OpenMode.Output)
                ' Print appends no line break, so each XML file ends up as one long line; its
                ' structure rests only on the tags.
                spIns = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "ISO-8859-1" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & " ?>"
                Print(NumFileOut, spIns)

                spIns = "<dataroot>"
                Print(NumFileOut, spIns)

                ' NUM_DOC and DATA_DOC take the trimmed raw fields, so DATA_DOC keeps its slashes,
                ' unlike the file name.
                spIns = "<NUM_DOC>" & vRec(1).Trim & "</NUM_DOC>"
                Print(NumFileOut, spIns)

                spIns = "<DATA_DOC>" & vRec(2).Trim & "</DATA_DOC>"
                Print(NumFileOut, spIns)

                spIns = "<dettagli>"
                Print(NumFileOut, spIns)

                spCodEle = vRec(1)

            End If

            spIns = "<RIGA>"
            Print(NumFileOut, spIns)

            spIns = "<MARCA>" & vRec(31).Trim & "</MARCA>"
            Print(NumFileOut, spIns)

            spIns = "<ART>" & vRec(32).Trim & "</ART>"
            Print(NumFileOut, spIns)

            ' After VerificaXml, any remaining < or > becomes a dash, so a description cannot open
            ' or close an element.
            spDesc = VerificaXml(vRec(34).Trim)
            spDesc = Replace(spDesc, "<", "-")
            spDesc = Replace(spDesc, ">", "-")

            spIns = "<DESC>" & spDesc & "</DESC>"
            Print(NumFileOut, spIns)

            spIns = "<UN_MIS>" & vRec(35).Trim & "</UN_MIS>"
            Print(NumFileOut, spIns)

            spIns = "<QTA>" & vRec(36).Trim & "</QTA>"
            Print(NumFileOut, spIns)

            ' The three discounts in fields 38–40 decide where the prices come from.
            nSc1 = TP2N(vRec(38).Trim, 2)
            nSc2 = TP2N(vRec(39).Trim, 2)
            nSc3 = TP2N(vRec(40).Trim, 2)

            ' With no discount, the unit price is derived from the net amount in field 46 divided
            ' by the quantity in field 36: net 25.50 and quantity 3 give 8.50, written as both
            ' PREZZO and PREZZO_SC.
            If nSc1 = 0 And nSc2 = 0 And nSc3 = 0 Then

                nImporto = TP2N(vRec(46).Trim, 2)
                nQta = TP2N(vRec(36).Trim, 2)
                If nQta <> 0 Then

                    nPrezzo = nImporto / nQta
                    nPrezzo = Arr(nPrezzo, 2, 5)
                Else

                    ' A zero quantity would divide by zero, so the net amount itself is used as
                    ' the price.
                    nPrezzo = nImporto

                End If

                spIns = "<PREZZO>" & N2T(nPrezzo, 2) & "</PREZZO>"
                Print(NumFileOut, spIns)

                spIns = "<SC1>" & vRec(38).Trim & "</SC1>"
                Print(NumFileOut, spIns)

                spIns = "<SC2>" & vRec(39).Trim & "</SC2>"
                Print(NumFileOut, spIns)

                spIns = "<SC3>" & vRec(40).Trim & "</SC3>"
                Print(NumFileOut, spIns)

                spIns = "<PREZZO_SC>" & N2T(nPrezzo, 2) & "</PREZZO_SC>"
                Print(NumFileOut, spIns)

            Else

                ' With any discount, the list price (field 37) and discounted price (field 45) are
                ' copied as text without recalculation.
                spIns = "<PREZZO>" & vRec(37).Trim & "</PREZZO>"
                Print(NumFileOut, spIns)

                spIns = "<SC1>" & vRec(38).Trim & "</SC1>"
                Print(NumFileOut, spIns)

                spIns = "<SC2>" & vRec(39).Trim & "</SC2>"
                Print(NumFileOut, spIns)

                spIns = "<SC3>" & vRec(40).Trim & "</SC3>"
                Print(NumFileOut, spIns)

                spIns = "<PREZZO_SC>" & vRec(45).Trim & "</PREZZO_SC>"
                Print(NumFileOut, spIns)

            End If

            ' NETTO is always field 46, whichever price branch ran.
            spIns = "<NETTO>" & vRec(46).Trim & "</NETTO>"
            Print(NumFileOut, spIns)

            spIns = "<IVA>" & vRec(49).Trim & "</IVA>"
            Print(NumFileOut, spIns)


            ' DATI_ART stays empty; DATI_ART_METEL repeats the brand from field 31 and adds the
            ' code from field 33.
            spIns = "<DATI_ART/>"
            Print(NumFileOut, spIns)

            spIns = "<DATI_ART_METEL>"
            Print(NumFileOut, spIns)

            spIns = "<SIGLA_MET>" & vRec(31).Trim & "</SIGLA_MET>"
            Print(NumFileOut, spIns)

            spIns = "<CODICE_MET>" & vRec(33).Trim & "</CODICE_MET>"
            Print(NumFileOut, spIns)

            spIns = "</DATI_ART_METEL>"
            Print(NumFileOut, spIns)

            spIns = "</RIGA>"
            Print(NumFileOut, spIns)


            I = I + 1

        End While

        ' 23 9 2020 Inizio 
        If NumFileOut <> 0 Then

            ' The last open document is closed after the loop; if no data line opened a file,
            ' NumFileOut is still 0 and nothing is written.
            spIns = "</dettagli>"
            Print(NumFileOut, spIns)
            spIns = "</dataroot>"
            Print(NumFileOut, spIns)
            FileClose(NumFileOut)

        End If
        'Fine 


    End Sub

    ''' <summary>
    ''' Reads a fixed-width file where a line starting with T opens a new XML document and a line
    ''' starting with C adds a RIGA to it; lines starting with anything else are ignored.
    ''' </summary>
    Sub LeggiFileBS(spNomeFile As String)

        Dim NumFileOut As Integer
        Dim I As Integer
        Dim spRec As String
        Dim spIns As String
        Dim spxml As String
        Dim spCodEle As String
        Dim spPartIVA As String
        Dim spIndice As Int64
        Dim spDataDoc As String
        Dim spDesc As String

        NumFileOut = FreeFile()
        FileOpen(NumFileOut, spNomeFile, OpenMode.Input)
        ' emptied first, as in LeggiFileEleGru01, so no line of a previous file is left
        ReDim vRecBS(-1)
        I = 0

        While Not EOF(NumFileOut)

            ReDim Preserve vRecBS(I)
            vRecBS(I) = LineInput(NumFileOut)
            I = I + 1

        End While
        FileClose(NumFileOut)

        ' Same supplier lookup as LeggiFileEleGru01 but with the transfer code BSDDT; here it runs
        ' after the input is read, which changes nothing since the two steps share no state.
        ssql = " Select PART_IVA, A.FORNITORE FROM ANAG_FOR As A INNER JOIN TAB_TRA_CLIFOR As B On A.FORNITORE = B.CLI_FOR "
        ssql = ssql & " WHERE B.COD_TRA = " & T2DB("BSDDT")
        CreaRsAdo(ssql, 2, False)

        If dtAdo.Rows.Count > 0 Then

            spPartIVA = DBT2T(dtAdo, 0, "PART_IVA")
            spIndice = Convert.ToInt64(dbN2N(dtAdo, 0, "FORNITORE"))

        Else    'aSsegno Valori fittizzi

            spPartIVA = "00000000000"
            spIndice = 0

        End If
        dtAdo.Dispose()

        spIns = ""

        ' Unlike the semicolon format, no line is skipped: the loop starts at 0 and the record
        ' type is taken from the first character.
        I = 0
        NumFileOut = 0
        While I < vRecBS.Count
            If Mid(vRecBS(I), 1, 1) = "T" Then

                ' 23 9 2020 Inizio 
                If NumFileOut <> 0 Then

                    spIns = "</dettagli>"
                    Print(NumFileOut, spIns)
                    spIns = "</dataroot>"
                    Print(NumFileOut, spIns)
                    FileClose(NumFileOut)

                End If
                'Fine 

                NumFileOut = FreeFile()

                ' The header's DATA_DOC spans positions 9–16, so positions 15–16 are the last two
                ' digits of that date, prefixed with 20 to make the year; if positions 2–8 hold
                ' 0001234 and 15–16 hold 21, the name is DTV&2021&0001234&&VAT&code.xml, with an
                ' empty date slot.
                spxml = "DTV&20" & Mid(vRecBS(I), 15, 2) & "&" & Mid(vRecBS(I), 2, 7) & "&&" & spPartIVA & "&" & Trim(Str(spIndice)) & ".xml"

                FileOpen(NumFileOut, sPathFileTemp & "\" & spxml, OpenMode.Output)
                spIns = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "ISO-8859-1" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & " ?>"
                Print(NumFileOut, spIns)

                spIns = "<dataroot>"
                Print(NumFileOut, spIns)

                spIns = "<NUM_DOC>" & Mid(vRecBS(I), 2, 7) & "</NUM_DOC>"
                Print(NumFileOut, spIns)

                spIns = "<DATA_DOC>" & Mid(vRecBS(I), 9, 8) & "</DATA_DOC>"
                Print(NumFileOut, spIns)

                spIns = "<dettagli>"
                Print(NumFileOut, spIns)

            ElseIf Mid(vRecBS(I), 1, 1) = "C" Then

                ' Detail values are cut by fixed position and not trimmed, so any padding spaces
                ' in the record stay inside the XML values.
                spIns = "<RIGA>"
                Print(NumFileOut, spIns)

                ' This format carries no brand or discounted price, so MARCA and PREZZO_SC are
                ' written empty.
                spIns = "<MARCA></MARCA>"
                Print(NumFileOut, spIns)

                spIns = "<ART>" & Mid(vRecBS(I), 9, 15) & "</ART>"
                Print(NumFileOut, spIns)

                ' The 30-character description is passed through VerificaXml and stripped of angle
                ' brackets before it is written.
                spDesc = VerificaXml(Mid(vRecBS(I), 24, 30))
                spDesc = Replace(spDesc, "<", "-")
                spDesc = Replace(spDesc, ">", "-")

                spIns = "<DESC>" & spDesc & "</DESC>"
                Print(NumFileOut, spIns)

                spIns = "<UN_MIS>" & Mid(vRecBS(I), 54, 3) & "</UN_MIS>"
                Print(NumFileOut, spIns)

                spIns = "<QTA>" & Mid(vRecBS(I), 56, 9) & "</QTA>"
                Print(NumFileOut, spIns)


                spIns = "<PREZZO>" & Mid(vRecBS(I), 65, 12) & "</PREZZO>"
                Print(NumFileOut, spIns)

                spIns = "<SC1>" & Mid(vRecBS(I), 77, 5) & "</SC1>"
                Print(NumFileOut, spIns)

                spIns = "<SC2>" & Mid(vRecBS(I), 83, 5) & "</SC2>"
                Print(NumFileOut, spIns)

                spIns = "<SC3>" & Mid(vRecBS(I), 89, 5) & "</SC3>"
                Print(NumFileOut, spIns)

                spIns = "<PREZZO_SC></PREZZO_SC>"
                Print(NumFileOut, spIns)

                spIns = "<NETTO>" & Mid(vRecBS(I), 96, 12) & "</NETTO>"
                Print(NumFileOut, spIns)

                spIns = "<IVA>" & Mid(vRecBS(I), 107, 2) & "</IVA>"
                Print(NumFileOut, spIns)


                spIns = "<DATI_ART/>"
                Print(NumFileOut, spIns)

                spIns = "<DATI_ART_METEL>"
                Print(NumFileOut, spIns)

                ' The brand code at 122–124 and article code at 125–140 fill DATI_ART_METEL, while
                ' ART takes positions 9–23.
                spIns = "<SIGLA_MET>" & Mid(vRecBS(I), 122, 3) & "</SIGLA_MET>"
                Print(NumFileOut, spIns)

                spIns = "<CODICE_MET>" & Mid(vRecBS(I), 125, 16) & "</CODICE_MET>"
                Print(NumFileOut, spIns)

                spIns = "</DATI_ART_METEL>"
                Print(NumFileOut, spIns)

                spIns = "</RIGA>"
                Print(NumFileOut, spIns)

            End If

            I = I + 1

        End While
        ' 23 9 2020 Inizio 
        If NumFileOut <> 0 Then

            ' Closes the document opened by the last T record, if any was seen.
            spIns = "</dettagli>"
            Print(NumFileOut, spIns)
            spIns = "</dataroot>"
            Print(NumFileOut, spIns)
            FileClose(NumFileOut)

        End If
        'Fine 

    End Sub
    Sub LeggiFileIDG(spNomeFile As String)

        Dim NumFileIN As Integer
        Dim NumFileOut As Integer
        Dim I As Integer
        Dim J As Integer
        Dim sRecord As String
        Dim spIns As String
        Dim spFileOut As String
        Dim spPartIVA As String
        Dim spIndice As Int64
        Dim spDesc As String
        Dim nQta As Decimal
        Dim nSc As Decimal
        Dim sAliq() As String
        Dim nAliq() As Decimal
        Dim vId As Boolean
        Dim Cont As Integer
        Dim nQtaUm As Decimal
        Dim nPrezzo As Decimal
        Dim nIva As Decimal

        ssql = " Select PART_IVA, A.FORNITORE FROM ANAG_FOR As A INNER JOIN TAB_TRA_CLIFOR As B On A.FORNITORE = B.CLI_FOR "
        ssql = ssql & " WHERE B.COD_TRA = " & T2DB("IDGDDT")
        CreaRsAdo(ssql, 2, False)

        If dtAdo.Rows.Count > 0 Then

            spPartIVA = DBT2T(dtAdo, 0, "PART_IVA")
            spIndice = Convert.ToInt64(dbN2N(dtAdo, 0, "FORNITORE"))

        Else    'aSsegno Valori fittizzi

            spPartIVA = "00000000000"
            spIndice = 0

        End If
        dtAdo.Dispose()

        ReDim sAliq(-1)
        ReDim nAliq(-1)

        ssql = " Select CODICE, ALIQUOTA FROM TAB_PERIVA "
        ssql = ssql & " WHERE ALIQUOTA <> 0 "
        CreaRsAdo(ssql, 1, False)

        I = 0
        While I < dtAdo.Rows.Count
            ReDim Preserve sAliq(I)
            ReDim Preserve nAliq(I)

            sAliq(I) = DBT2T(dtAdo, I, "CODICE")
            nAliq(I) = dbN2N(dtAdo, I, "ALIQUOTA")

            I = I + 1

        End While
        dtAdo.Dispose()

        NumFileIN = FreeFile()
        FileOpen(NumFileIN, spNomeFile, OpenMode.Input)

        ' vRecIDG is emptied and refilled with every input line before the header is parsed.
        ReDim vRecIDG(-1)
        I = 0
        While Not EOF(NumFileIN)

            ReDim Preserve vRecIDG(I)
            vRecIDG(I) = LineInput(NumFileIN)
            I = I + 1

        End While
        FileClose(NumFileIN)

        NumFileOut = FreeFile()

        ' The header supplies the year at 42–45, month at 47–48, day at 50–51 and the trimmed
        ' document number at 22–41; year 2021, month 03 and day 12 give 12-03-2021 in the name and
        ' 12/03/2021 in DATA_DOC.
        spFileOut = "DTV&" & Mid(vRecIDG(0), 42, 4) & "&" & Trim(Mid(vRecIDG(0), 22, 20)) & "&" & Mid(vRecIDG(0), 50, 2) & "-" & Mid(vRecIDG(0), 47, 2) & "-" & Mid(vRecIDG(0), 42, 4) & "&" & spPartIVA & "&" & Trim(Str(spIndice)) & ".xml"

        FileOpen(NumFileOut, sPathFileTemp & "\" & spFileOut, OpenMode.Output)
        spIns = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "ISO-8859-1" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & " ?>"
        Print(NumFileOut, spIns)

        spIns = "<dataroot>"
        Print(NumFileOut, spIns)

        spIns = "<NUM_DOC>" & Trim(Mid(vRecIDG(0), 22, 20)) & "</NUM_DOC>"
        Print(NumFileOut, spIns)

        spIns = "<DATA_DOC>" & Mid(vRecIDG(0), 50, 2) & "/" & Mid(vRecIDG(0), 47, 2) & "/" & Mid(vRecIDG(0), 42, 4) & "</DATA_DOC>"
        Print(NumFileOut, spIns)

        spIns = "<dettagli>"
        Print(NumFileOut, spIns)

        ' Detail rows start at index 1; the header line never becomes a RIGA.
        I = 1
        While I < vRecIDG.Count

            spIns = "<RIGA>"
            Print(NumFileOut, spIns)

            spIns = "<MARCA>" & Mid(vRecIDG(I), 3, 3) & "</MARCA>"
            Print(NumFileOut, spIns)

            spIns = "<ART>" & Mid(vRecIDG(I), 6, 16) & "</ART>"
            Print(NumFileOut, spIns)

            spDesc = VerificaXml(Mid(vRecIDG(I), 22, 43))
            spDesc = Replace(spDesc, "<", "-")
            spDesc = Replace(spDesc, ">", "-")

            spIns = "<DESC>" & spDesc & "</DESC>"
            Print(NumFileOut, spIns)

            spIns = "<UN_MIS>" & Mid(vRecIDG(I), 134, 3) & "</UN_MIS>"
            Print(NumFileOut, spIns)

            ' The quantity at 116–133 is written raw to QTA and also parsed into nQtaUm for the
            ' net amount.
            nQtaUm = TP2N(Mid(vRecIDG(I), 116, 18), 2)

            spIns = "<QTA>" & Mid(vRecIDG(I), 116, 18) & "</QTA>"
            Print(NumFileOut, spIns)

            ' This format gives no list price or discounts, so those elements stay empty and only
            ' PREZZO_SC is filled, from positions 93–110.
            spIns = "<PREZZO></PREZZO>"
            Print(NumFileOut, spIns)

            spIns = "<SC1></SC1>"
            Print(NumFileOut, spIns)

            spIns = "<SC2></SC2>"
            Print(NumFileOut, spIns)

            spIns = "<SC3></SC3>"
            Print(NumFileOut, spIns)

            nPrezzo = TP2N(Mid(vRecIDG(I), 93, 18), 2)

            spIns = "<PREZZO_SC>" & Mid(vRecIDG(I), 93, 18) & "</PREZZO_SC>"
            Print(NumFileOut, spIns)

            ' NETTO is computed, not read: quantity 4 and price 2.5 give 10, formatted by N2T with
            ' 2.
            spIns = "<NETTO>" & N2T(nQtaUm * nPrezzo, 2) & "</NETTO>"
            Print(NumFileOut, spIns)

            ' The rate at 111–115 is matched against the loaded rates to find its VAT code.
            nIva = TP2N(Mid(vRecIDG(I), 111, 5), 2)

            J = 0
            vId = False

            ' A linear search stops at the first equal rate, so if two codes share a rate the
            ' first one loaded wins.
            While J < nAliq.Count And vId = False

                If nIva = nAliq(J) Then

                    vId = True

                Else

                    J = J + 1


                End If

            End While

            If vId = True Then

                spIns = "<IVA>" & sAliq(J) & "</IVA>"

            Else

                ' An unmatched rate is written as a two-digit number, e.g. 4 becomes 04; a rate of
                ' 0 always lands here, since zero rates were excluded from the lookup.
                spIns = "<IVA>" & Format(nIva, "00") & "</IVA>"

            End If

            Print(NumFileOut, spIns)


            spIns = "<DATI_ART/>"
            Print(NumFileOut, spIns)

            spIns = "<DATI_ART_METEL>"
            Print(NumFileOut, spIns)

            ' DATI_ART_METEL repeats the brand and article code at the same positions used for
            ' MARCA and ART.
            spIns = "<SIGLA_MET>" & Mid(vRecIDG(I), 3, 3) & "</SIGLA_MET>"
            Print(NumFileOut, spIns)

            spIns = "<CODICE_MET>" & Mid(vRecIDG(I), 6, 16) & "</CODICE_MET>"
            Print(NumFileOut, spIns)

            spIns = "</DATI_ART_METEL>"
            Print(NumFileOut, spIns)

            spIns = "</RIGA>"
            Print(NumFileOut, spIns)


            I = I + 1

        End While

        ' The file is always open at this point, since it was opened once before the loop, so it
        ' is closed without a check.
        spIns = "</dettagli>"
        Print(NumFileOut, spIns)
        spIns = "</dataroot>"
        Print(NumFileOut, spIns)
        FileClose(NumFileOut)


    End Sub

#End Region


End Class
