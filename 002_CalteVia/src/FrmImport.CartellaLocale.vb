' Scans a chosen local folder and unpacks the .txt entries of any zip archive in it. It recognises
' each text file's layout from its first few lines and hands the file to the matching reader. It
' then lists the DTV xml and pdf files that result in the grid. AnalizzapathLocale drives the
' whole pass and ends in CaricaElencoFile, which rebuilds the form's dt table from file names and
' supplier lookups; the folder picker, the supplier combo and the open button all lead into that
' scan. Each source file that is handled is copied into an ORIG subfolder and deleted from the
' working folder only once the copy is found, so a later scan skips it. sPathFileTemp, dt, dtAdo,
' ssql and bSalta are form-level state shared by these handlers.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO.FileStream
Imports valvaNor.Globale
Imports System.IO.Compression
Imports System.Data.SqlClient

Partial Public Class FrmImport
    Inherits System.Windows.Forms.Form

    'analizza file presenti nella cartella scelta Locale
    Public Sub AnalizzapathLocale()

        ' fil first holds every file in the folder and is later rebuilt as the list of text files
        ' to classify; fil2 collects the names that survive the first filter.
        Dim fil() As String = {}
        Dim fil2() As String = {}
        ' sPathFileTemp is form-level state, so the Activated handler and every later step here
        ' work on the newly chosen folder from this point on.
        sPathFileTemp = TxtPathLocale.Text

        ' GetFiles with "*.*" does not recurse, so files already moved into ORIG and its
        ' subfolders are not picked up again.
        fil = IO.Directory.GetFiles(sPathFileTemp, "*.*")

        'escludo dall'elenco i file xml DTV e MMAGVEND
        Dim idx As Integer
        Dim idx2 As Integer
        idx2 = 0
        ' First pass drops xml files whose names start with DTV&, #DTV& or MMAGVEND&; these are
        ' reader outputs, listed at the end rather than classified. For example
        ' "DTV&7&15&123&42.xml" is dropped, while "DTV.xml" stays because it lacks the "&".
        For idx = 0 To fil.Count - 1
            Dim sNomeFile As String = ""
            Dim sPath As String = ""
            'scompongo nome file e path
            sPath = ""
            ' Only the bare name is tested, so a folder path containing these prefixes has no
            ' effect.
            Call SeparaPathFile(fil(idx), sPath, sNomeFile)
            ' The empty Then branch simply discards matches; VB And/Or do not short-circuit here,
            ' which is harmless because every operand is a plain string test.
            If (sNomeFile.StartsWith("DTV&", StringComparison.OrdinalIgnoreCase) And sNomeFile.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)) _
                    Or (sNomeFile.StartsWith("#DTV&", StringComparison.OrdinalIgnoreCase) And sNomeFile.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)) _
                    Or (sNomeFile.StartsWith("MMAGVEND&", StringComparison.OrdinalIgnoreCase) And sNomeFile.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)) Then
            Else
                ' fil2 grows one slot at a time and idx2 is its count; if nothing survives, fil2
                ' stays empty and the next loop does not run.
                ReDim Preserve fil2(idx2)
                fil2(idx2) = fil(idx)
                idx2 = idx2 + 1
            End If

        Next

        ' idx is reused as the running count of the rebuilt fil.
        idx = 0
        fil = {}

        'scompattazione documenti .zip e loro cancellazione
        For idx2 = 0 To fil2.Count - 1


            Dim sNomeFile As String
            sNomeFile = fil2(idx2)

            ' Second pass: zips are expanded and moved away; any other file is kept unless it is a
            ' Word or Excel document.
            If sNomeFile.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) = True Then
                ' The Using block closes the archive before the zip is copied and deleted below,
                ' so Kill does not run against an open handle.
                Using z As ZipArchive = ZipFile.OpenRead(fil2(idx2))

                    'unzip cartella zippata
                    For Each entry As ZipArchiveEntry In z.Entries

                        'elenco documenti che terminano con .txt
                        If entry.FullName.EndsWith(".TXT", StringComparison.OrdinalIgnoreCase) = True _
                            AndAlso PercorsoInCartella(Path.Combine(sPathFileTemp, entry.FullName), sPathFileTemp) Then

                            ' Only entries ending in .txt whose resolved target stays inside the
                            ' working folder get here, so an entry like "..\x.txt" is skipped. An
                            ' existing file of the same name is deleted first because
                            ' ExtractToFile without the overwrite flag throws when the target
                            ' exists.
                            If Dir(Path.Combine(sPathFileTemp, entry.FullName)) <> "" Then Kill(Path.Combine(sPathFileTemp, entry.FullName))
                            ZipFileExtensions.ExtractToFile(entry, Path.Combine(sPathFileTemp, entry.FullName))

                            'verifica che il documento sia stato estratto dalla cartella zippata, poi cancello il documento .zip
                            If Dir(Path.Combine(sPathFileTemp, entry.FullName)) <> "" Then

                                ' The extracted file joins fil only if Dir finds it afterwards, so
                                ' it is classified in the third pass together with the loose text
                                ' files.
                                ReDim Preserve fil(idx)
                                fil(idx) = Path.Combine(sPathFileTemp, entry.FullName)
                                idx = idx + 1
                            End If
                        End If

                    Next

                End Using
                'copia zip e lascio file txt
                Dim sPath As String = ""
                Dim sNome As String = ""

                ' sNome is the zip's bare name; combined with sPathFileTemp it points back at the
                ' same archive.
                Call SeparaPathFile(fil2(idx2), sPath, sNome)

                ' The archive is copied into ORIG and deleted only when the copy is found there,
                ' so a failed copy leaves the original in place.
                If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG") Then MkDir(sPathFileTemp + "\ORIG")
                Call FileCopy(Path.Combine(sPathFileTemp, sNome), Path.Combine(sPathFileTemp + "\ORIG", sNome))
                If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG", sNome)) Then
                    Kill(Path.Combine(sPathFileTemp, sNome))
                End If
            Else
                ' Every other extension, pdf and xml included, goes on to classification, where
                ' its first lines are read as text.
                If fil2(idx2).EndsWith(".doc", StringComparison.OrdinalIgnoreCase) = False And fil2(idx2).EndsWith(".docx", StringComparison.OrdinalIgnoreCase) = False _
                    And fil2(idx2).EndsWith(".xls", StringComparison.OrdinalIgnoreCase) = False And fil2(idx2).EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) = False Then

                    ReDim Preserve fil(idx)
                    fil(idx) = fil2(idx2)
                    idx = idx + 1

                End If
            End If

        Next



        'scorre l'elenco file e verifica se deve importare bolle o fatture e se il file è di Bolle fa il pre-calcolo
        For idx = 0 To fil.Count - 1
            ' Third pass: the counters are reset for each file and each ends at 0 or 1. Only the
            ' first non-zero one, in the order of the If/Else chain below, picks the reader.
            Dim nIDG As Integer = 0
            Dim nBS As Integer = 0
            Dim nEG01 As Integer = 0
            Dim nDEMO As Integer = 0
            Dim nSACCHI As Integer = 0
            Dim nSACCHI2025 As Integer = 0
            Dim nEMMEPI As Integer = 0
            Dim nIDRO As Integer = 0
            Dim nARGO As Integer = 0

            ' FreeFile gives an unused VB file number; the file is closed right after its header
            ' lines are read, before the copy and Kill further down.
            Dim fnr As Integer = 0
            fnr = FreeFile()
            Call FileOpen(fnr, fil(idx), OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            Dim s1 As String
            Dim s2 As String
            Dim s3 As String
            Dim s5 As String
            Dim s6 As String


            ' Each LineInput has its own Try, so a short file yields empty strings instead of an
            ' end-of-file error; a one-line file gives s1 filled and s2 and s3 equal to "".
            Try
                s1 = LineInput(fnr)
            Catch ex As Exception
                s1 = ""
            End Try
            Try
                s2 = LineInput(fnr)
            Catch ex As Exception
                s2 = ""
            End Try
            Try
                s3 = LineInput(fnr)
            Catch ex As Exception
                s3 = ""
            End Try
            s5 = ""
            s6 = ""
            If Trim(s3) <> "" Then
                If Mid(s3, 1, 8) = "Data   :" Then
                    Try
                        Dim s4 As String = LineInput(fnr)
                    Catch ex As Exception

                    End Try
                    Try
                        s5 = LineInput(fnr)
                    Catch ex As Exception
                        s5 = ""
                    End Try
                    Try
                        s6 = LineInput(fnr)
                    Catch ex As Exception
                        s6 = ""
                    End Try
                End If
            End If
            FileClose(fnr)

            ' Split always returns at least one element, so rR(0) exists even when s2 is empty; qR
            ' and rR feed the column-title test.
            Dim qR() As String = {}
            Dim rR() As String = {}
            Dim A() As String = {}

            qR = s1.Split(";")
            rR = s2.Split(";")
            A = s3.Split(";")


            Dim sNome As String = ""
            Dim sPath As String = ""


            ' sNome is the bare file name, needed by the name-prefix tests.
            Call SeparaPathFile(fil(idx), sPath, sNome)
            'se il file è di BOLLE faccio pre-calcolo
            If (sNome.StartsWith("idg_bol", StringComparison.OrdinalIgnoreCase) = True Or sNome.StartsWith("bol", StringComparison.OrdinalIgnoreCase) = True) _
               And Mid(s1, 1, 5).ToUpper = "HDBOL" Then
                ' Needs both a name starting with "idg_bol" or "bol" and a first line starting
                ' with "HDBOL"; both tests ignore case.
                nIDG = nIDG + 1
            End If
            If Mid(s1, 1, 1).ToUpper = "T" And Mid(s2, 1, 1).ToUpper = "C" And _
                IsNumeric(Mid(s1, 2, 7)) And IsNumeric(Mid(s2, 2, 7)) And IsNumeric(Mid(s1, 9, 2)) _
                And Mid(s1, 11, 1) = "/" And IsNumeric(Mid(s1, 12, 2)) And Mid(s1, 14, 1) = "/" _
                And IsNumeric(Mid(s1, 15, 2)) And IsNumeric(Mid(s1, 17, 11)) Then
                nBS = nBS + 1
            End If
            If qR.Count > 4 Then
                If qR(0).Trim = "Des.Tipo Docum." And qR(1).Trim = "Num.Documento" And qR(2).Trim = "Data Docum." _
                    And qR(3).Trim = "Numero Rifer." And qR(4).Trim = "Data Rifer." And Mid(rR(0).Trim, 1, 5) = "Docum" Then
                    nEG01 = nEG01 + 1
                End If
            End If
            'controllo tracciato DDT
            If sNome.StartsWith("DDT_", StringComparison.OrdinalIgnoreCase) Then
                If Len(sNome) > 12 Then
                    If Mid(sNome, 5, 12) = Mid(s1, 41, 12) And Mid(s1, 1, 1) = "C" Then
                        nDEMO = nDEMO + 1
                    End If
                End If
            End If
            If Mid(s1, 4, 2).ToUpper = "D " And Mid(s1, 6, 2).ToUpper = "20" _
                 AndAlso (IsDate(Mid(s1, 23, 2) + "/" + Mid(s1, 21, 2) + "/" + Mid(s1, 17, 4)) _
                 And IsNumeric(Mid(s1, 25, 4))) Then
                nSACCHI = nSACCHI + 1
            End If
            'controllo tracciato Sacchi
            If InStr(s1, "Numero DDT;Numero consegna;Codice Destinazione Merce;Descrizione Destinazione Merce") > 0 _
                And InStr(s1, "Filiale;Tipo di consegna;Data Documento;numero riga;Numero Protocollo") > 0 Then
                nSACCHI2025 = nSACCHI2025 + 1
            End If
            If Mid(s1, 1, 2).ToUpper = "BH" And Mid(s2, 1, 2).ToUpper = "BD" Or _
                Mid(s2, 1, 2).ToUpper = "BH" And Mid(s3, 1, 2).ToUpper = "BD" Then

                nEMMEPI = nEMMEPI + 1

            End If
            If Mid(s1, 1, 2) = "01" And Mid(s2, 1, 2).ToUpper = "02" And Mid(s1, 30, 4).ToUpper = "IDRO" Or _
                Mid(s2, 1, 2) = "01" And Mid(s3, 1, 2).ToUpper = "02" And Mid(s2, 30, 4).ToUpper = "IDRO" Then

                nIDRO = nIDRO + 1

            End If
            If Mid(s3, 1, 8) = "Data   :" Then
                If Mid(s5, 1, 8) = "Vettore/" And Mid(s6, 1, 8) = "--------" Then
                    nARGO = nARGO + 1
                End If
            End If
            ' ORIG is created for every file, even when no layout matches and the file stays where
            ' it is.
            If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG") Then MkDir(sPathFileTemp + "\ORIG")

            Dim vanome As String = ""
            Dim vpath As String = ""


            ' vanome is the bare name used both for the copy target and for deleting the source
            ' from sPathFileTemp.
            Call SeparaPathFile(fil(idx), vpath, vanome)
            ' The nested If/Else chain fixes priority: a file matching several layouts goes only
            ' to the first. Each branch calls its reader and then moves the file to its ORIG
            ' subfolder, deleting the source only when the copy is found.
            If nBS > 0 Then
                LeggiFileBS(fil(idx))
                If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\BIESSE") Then MkDir(sPathFileTemp + "\ORIG\BIESSE")
                Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\BIESSE", vanome))
                If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\BIESSE", vanome)) Then
                    Kill(Path.Combine(sPathFileTemp, vanome))
                End If
                ' A same-named zip still in the folder is moved too; the extension is swapped on
                ' the upper-cased name, so "ab01.txt" looks for "AB01.ZIP".
                If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp, Replace(vanome.ToUpper, ".TXT", ".ZIP", 1, -1, CompareMethod.Binary))) Then
                    Call FileCopy(Path.Combine(sPathFileTemp, Replace(vanome.ToUpper, ".TXT", ".ZIP", 1, -1, CompareMethod.Binary)), _
                                  Path.Combine(sPathFileTemp + "\ORIG\BIESSE", Replace(vanome.ToUpper, ".TXT", ".ZIP", 1, -1, CompareMethod.Binary)))
                    If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\BIESSE", Replace(vanome.ToUpper, ".TXT", ".ZIP", 1, -1, CompareMethod.Binary))) Then
                        Kill(Path.Combine(sPathFileTemp, Replace(vanome.ToUpper, ".TXT", ".ZIP", 1, -1, CompareMethod.Binary)))
                    End If
                End If
            Else
                If nIDG > 0 Then
                    ' Here the bare name is combined; later branches pass fil(idx), already a full
                    ' path, and Path.Combine returns its second argument unchanged when it is
                    ' rooted, so both give the same file.
                    LeggiFileIDG(Path.Combine(sPathFileTemp, vanome))
                    If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\IDG") Then MkDir(sPathFileTemp + "\ORIG\IDG")
                    Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\IDG", vanome))
                    If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\IDG", vanome)) Then
                        Kill(Path.Combine(sPathFileTemp, vanome))
                    End If
                Else
                    If nEG01 > 0 Then
                        LeggiFileEleGru01(Path.Combine(sPathFileTemp, fil(idx)))
                        If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\ELETROGR01") Then MkDir(sPathFileTemp + "\ORIG\ELETROGR01")
                        Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\ELETROGR01", vanome))
                        If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\ELETROGR01", vanome)) Then
                            Kill(Path.Combine(sPathFileTemp, vanome))
                        End If
                    Else
                        If nDEMO > 0 Then
                            LeggiFileDEMO(Path.Combine(sPathFileTemp, fil(idx)))
                            If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\DEMO") Then MkDir(sPathFileTemp + "\ORIG\DEMO")
                            Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\DEMO", vanome))
                            If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\DEMO", vanome)) Then
                                Kill(Path.Combine(sPathFileTemp, vanome))
                            End If
                        Else
                            If nSACCHI > 0 Then
                                LeggiFileSACCHI(Path.Combine(sPathFileTemp, fil(idx)))
                                If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\SACCHI") Then MkDir(sPathFileTemp + "\ORIG\SACCHI")
                                Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\SACCHI", vanome))
                                If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\SACCHI", vanome)) Then
                                    Kill(Path.Combine(sPathFileTemp, vanome))
                                End If
                            Else
                                If nSACCHI2025 > 0 Then
                                    LeggiFileSACCHI2025(Path.Combine(sPathFileTemp, fil(idx)))
                                    If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\SACCHI") Then MkDir(sPathFileTemp + "\ORIG\SACCHI")
                                    Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\SACCHI", vanome))
                                    If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\SACCHI", vanome)) Then
                                        Kill(Path.Combine(sPathFileTemp, vanome))
                                    End If
                                Else
                                    If nEMMEPI > 0 Then
                                        LeggiFileEmmePI(Path.Combine(sPathFileTemp, fil(idx)))
                                        If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\EMMEPI") Then MkDir(sPathFileTemp + "\ORIG\EMMEPI")
                                        Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\EMMEPI", vanome))
                                        If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\EMMEPI", vanome)) Then
                                            Kill(Path.Combine(sPathFileTemp, vanome))
                                        End If
                                    Else
                                        If nIDRO > 0 Then
                                            LeggiFileIDROCENTRO(Path.Combine(sPathFileTemp, fil(idx)))
                                            If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\IDROCENTRO") Then MkDir(sPathFileTemp + "\ORIG\IDROCENTRO")
                                            Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\IDROCENTRO", vanome))
                                            If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\IDROCENTRO", vanome)) Then
                                                Kill(Path.Combine(sPathFileTemp, vanome))
                                            End If
                                        Else
                                            If nARGO > 0 Then

                                                ' Only in this branch does the reader's Boolean
                                                ' result gate the move: on False the file stays in
                                                ' the working folder and is classified again on the
                                                ' next scan.
                                                If LeggiFileARGO(Path.Combine(sPathFileTemp, fil(idx))) = True Then
                                                    If Not My.Computer.FileSystem.DirectoryExists(sPathFileTemp + "\ORIG\ARGO") Then MkDir(sPathFileTemp + "\ORIG\ARGO")
                                                    Call FileCopy(Path.Combine(sPathFileTemp, vanome), Path.Combine(sPathFileTemp + "\ORIG\ARGO", vanome))
                                                    If My.Computer.FileSystem.FileExists(Path.Combine(sPathFileTemp + "\ORIG\ARGO", vanome)) Then
                                                        Kill(Path.Combine(sPathFileTemp, vanome))
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next

        'recupero file xml e pdf
        Dim vFils As New List(Of String)
        ' The grid lists only #DTV*.xml, DTV*.xml and pdf files; the "DTV*" pattern does not match
        ' names starting with "#", so the first two lists do not overlap.
        vFils.Clear()
        Erase fil
        fil = IO.Directory.GetFiles(sPathFileTemp, "#DTV*.xml")
        For idx = 0 To fil.Count - 1
            vFils.Add(fil(idx))
        Next
        Erase fil
        fil = IO.Directory.GetFiles(sPathFileTemp, "DTV*.xml")
        For idx = 0 To fil.Count - 1
            vFils.Add(fil(idx))
        Next

        Erase fil
        fil = IO.Directory.GetFiles(sPathFileTemp, "*.pdf")
        For idx = 0 To fil.Count - 1
            vFils.Add(fil(idx))
        Next

        ' "LOCAL" becomes the mode for names without a leading "#".
        CaricaElencoFile(vFils, "LOCAL")
        lblAzione.Text = "Selezionare il documento da importare e quindi premere il pulsante Importa qui a destra "

    End Sub

    ''' <summary>
    ''' Ricostruisce dt, una riga per file, e la mostra in dgDoc. I nomi DTV scritti dai lettori sono
    ''' DTV&anno&numero&[data&]piva&fornitore.xml (fornitore 0: file B2B, il fornitore si cerca per
    ''' partita iva); quelli che iniziano con "#" vengono dal cloud e non hanno la modalità LOCAL. La
    ''' modalità delle righe PDF inizia con "*": si trascodificano con un clic sulla cella Fornitore.
    ''' </summary>
    Public Sub CaricaElencoFile(ByVal vFile As List(Of String), ByVal sModalita As String)
        ' vColonne and vTitoli are parallel: index i of one pairs with index i of the other in the
        ' header loop at the end, so a column added to one must go into the other at the same
        ' position.
        Dim vColonne() As String = {sColSel, sColPathFile, sColNomeFile, sColModalita, sColTipoDocumento, sColFornitore, sColPivaFornitore, sColRiferimenti, sColStato, sColTrac}
        Dim vTitoli() As String = {sdColSel, sdColPathFile, sdColNomeFile, sdColModalita, sdColTipoDocumento, sdColFornitore, sdColPivaFornitore, sdColRiferimenti, sdColStato, sdColTrac}
        ' dt is replaced rather than cleared, so ticks from the previous list are lost when the
        ' grid binds to the new table.
        dt = New DataTable("grid")
        For Each sCol As String In vColonne
            ' Only the selection column is Boolean, which the grid shows as a checkbox; every
            ' other column is a string.
            dt.Columns.Add(sCol, If(sCol = sColSel, GetType(Boolean), GetType(String)))
        Next
        For Each sFile As String In vFile
            Dim sPath As String = "", sNome As String = ""
            SeparaPathFile(sFile, sPath, sNome)
            Dim oRiga As DataRow = dt.NewRow()
            oRiga(sColSel) = False
            oRiga(sColPathFile) = sPath
            oRiga(sColNomeFile) = sNome
            oRiga(sColModalita) = If(sNome.StartsWith("#"), "FTP", sModalita)
            ' Leading "#" and the extension are removed before splitting on "&"; a name with no
            ' "&" gives a single element, so vParti(0) always exists.
            Dim vParti() As String = Path.GetFileNameWithoutExtension(sNome.TrimStart("#"c)).Split("&"c)
            ' Pdf files are tested first, whatever their name parts hold.
            If sNome.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase) Then
                oRiga(sColModalita) = "*" & sModalita
                oRiga(sColTipoDocumento) = "PDF"
                oRiga(sColFornitore) = "Scegli il fornitore"
                oRiga(sColStato) = "Da trascodificare"
            ElseIf vParti(0).ToUpper = "MMAGVEND" AndAlso vParti.Length > 1 Then
                ' vendite del periodo di un cliente: MMAGVEND&piva cliente&...
                oRiga(sColTipoDocumento) = "VENDITE"
                oRiga(sColPivaFornitore) = vParti(1)
            ElseIf vParti(0).ToUpper = "DTV" AndAlso vParti.Length >= 5 Then
                ' The last part is the supplier code and the one before it the VAT number, however
                ' many parts there are; Val of a non-numeric part gives 0, which switches to the
                ' VAT lookup. E.g. "DTV&7&15&1-2&123&42" gives supplier 42, VAT "123" and "N. 15
                ' del 1/2"; "DTV&7&15&123&42" gives "N. 15 / 7".
                Dim nFornitore As Long = CLng(Val(vParti(vParti.Length - 1)))
                oRiga(sColTipoDocumento) = "DDT"
                oRiga(sColPivaFornitore) = vParti(vParti.Length - 2)
                oRiga(sColRiferimenti) = "N. " & vParti(2) & If(vParti.Length > 5 AndAlso vParti(3) <> "", " del " & vParti(3).Replace("-", "/"), " / " & vParti(1))
                ssql = "SELECT A.FORNITORE, A.RAG_SOC1, B.COD_TRA FROM ANAG_FOR AS A LEFT JOIN TAB_TRA_CLIFOR AS B ON A.FORNITORE = B.CLI_FOR "
                ' The supplier code or VAT number goes as an extra argument after the query,
                ' matching its "?" placeholder, instead of being pasted into the SQL text.
                If nFornitore <> 0 Then
                    CreaRsAdo(ssql & " WHERE A.FORNITORE = ?", 2, False, nFornitore)
                Else
                    CreaRsAdo(ssql & " WHERE A.PART_IVA = ?", 2, False, vParti(vParti.Length - 2))
                End If
                ' Only the first returned row is used; through the LEFT JOIN COD_TRA can be empty
                ' when the supplier has no entry in TAB_TRA_CLIFOR.
                If dtAdo.Rows.Count > 0 Then
                    oRiga(sColFornitore) = DBT2T(dtAdo, 0, "RAG_SOC1")
                    oRiga(sColTrac) = DBT2T(dtAdo, 0, "COD_TRA")
                Else
                    ' Supplier and code columns stay empty and the status tells the user why.
                    oRiga(sColStato) = "Fornitore non trovato"
                End If
                ' dtAdo is disposed after each lookup, before the next file's query.
                dtAdo.Dispose()
            End If
            dt.Rows.Add(oRiga)
        Next
        ' Headers and read-only flags are set after binding, since the grid creates its columns
        ' from dt's column names.
        dgDoc.DataSource = dt
        For i As Integer = 0 To vColonne.Length - 1
            dgDoc.Columns(vColonne(i)).HeaderText = vTitoli(i)
            ' Only the selection column stays editable.
            dgDoc.Columns(vColonne(i)).ReadOnly = (vColonne(i) <> sColSel)
        Next
        dgDoc.AutoResizeColumns()
    End Sub

    'analizza i file della cartella locale
    Private Sub cmdApriFolder_Click(sender As Object, e As EventArgs) Handles cmdApriFolder.Click
        MouseP(Me, 1)
        AnalizzapathLocale()
        MouseP(Me, 0)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ' scelta della cartella locale, poi letta ed elencata; mentre la finestra è aperta Activated
    ' non aggiorna l'elenco
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Dim oScelta As New FolderBrowserDialog
        oScelta.SelectedPath = TxtPathLocale.Text
        ' bSalta is raised while the dialog is open so that Activated, fired when the form regains
        ' focus, does not reload the list; it drops back only after the scan started by OK ends,
        ' or at once on cancel.
        bSalta = True
        If oScelta.ShowDialog(Me) = DialogResult.OK Then
            TxtPathLocale.Text = oScelta.SelectedPath
            cmdApriFolder_Click(sender, e)
        End If
        bSalta = False
    End Sub

    Private Function PercorsoInCartella(ByVal sPercorso As String, ByVal sCartella As String) As Boolean
        ' Both paths go through GetFullPath, so ".." segments collapse before the prefix test; the
        ' base gets exactly one trailing separator, so a sibling such as "C:\dati2" does not match
        ' "C:\dati".
        Dim sBase As String = Path.GetFullPath(If(sCartella = "", ".", sCartella)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Return Path.GetFullPath(sPercorso).StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub cmbCliFor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCliFor.SelectedIndexChanged

        Dim tipoCliFor As String
        Dim cod_trac As Long
        Dim PathDef As String
        Dim codCliFor As String

        If Trim(cmbCliFor.Text) = "" Then Exit Sub


        ' Each vCliForCod entry is a type letter followed by the numeric code, e.g. "F123" gives
        ' "F" and 123; CLng throws if the rest is not numeric.
        tipoCliFor = Mid(vCliForCod(cmbCliFor.SelectedIndex), 1, 1)
        cod_trac = CLng(Mid(vCliForCod(cmbCliFor.SelectedIndex), 2))

        ' The code comes from a Long, so only digits enter the SQL text.
        ssql = "Select COD_TRA , PATH_DEFAULT FROM TAB_TRA_CLIFOR " _
                   & "WHERE CLI_FOR = " & cod_trac.ToString()
        Call CreaRsAdo(ssql, 2, False)

        If dtAdo.Rows.Count > 0 Then
            codCliFor = DBT2T(dtAdo, 0, "COD_TRA")
            PathDef = DBT2T(dtAdo, 0, "PATH_DEFAULT")
        Else
            PathDef = ""
        End If
        dtAdo.Dispose()

        ' Only a non-empty default path replaces the textbox and starts a scan; otherwise the
        ' current folder is kept.
        If PathDef <> "" Then
            TxtPathLocale.Text = PathDef
            'faccio apertura cartella di default
            Me.cmdApriFolder_Click(sender, e)
        End If

    End Sub

    ''' <summary>
    ''' Each activation reloads the list without classifying anything, using "*.xml" (so MMAGVEND
    ''' files also appear) plus pdf files, unless bSalta is set.
    ''' </summary>
    Private Sub FrmImport_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        Dim fil() As String = {}
        Dim vFils As New List(Of String)

        'se non torno da browser
        If bSalta = False Then

            ' When the folder does not exist nothing is reloaded and the grid keeps its current
            ' content.
            If Dir(Me.sPathFileTemp, FileAttribute.Directory) = "" Then

            Else

                vFils.Clear()
                Erase fil
                fil = IO.Directory.GetFiles(Me.sPathFileTemp, "*.xml")
                For idx As Integer = 0 To fil.Count - 1
                    vFils.Add(fil(idx))
                Next
                Erase fil
                fil = IO.Directory.GetFiles(Me.sPathFileTemp, "*.pdf")
                For idx As Integer = 0 To fil.Count - 1
                    vFils.Add(fil(idx))
                Next
                CaricaElencoFile(vFils, "LOCAL")

            End If

        End If

    End Sub

End Class
