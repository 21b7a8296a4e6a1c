''' <summary>
''' Strips a leftover layer of &amp;amp; escaping from XML text, loads the FTP settings of the
''' CONNESSIONE ini section, and turns codes into barcode strings. When loading the settings it
''' fills in defaults and moves a plaintext password into encrypted form. On the EAN-13 path,
''' CalCodBarSt appends the mod-10 check digit computed by CalcolaCheck, then hands the 13 digits to
''' Posizionale, which maps them to a bracketed string using the EAN-13 left-half parity table.
''' EAN128_Str2BC wraps printable text in Chr(204) and Chr(206) with a weighted mod-103 check
''' character, consults EAN128_IsNumber on digit windows, and retries with respaced text when the
''' check character falls on one of three refused codes. Besides ini writes, the only state kept
''' between calls is the two public arrays.
''' </summary>
Module CalteViaGlobal
    ''' <summary>
    ''' Public and declared without bounds, so it holds Nothing until a caller ReDims it; indexing
    ''' it before that throws.
    ''' </summary>
    Public vgblFileInCorso() As String
    ''' <summary>
    ''' Like the array above, this stays Nothing until some caller sizes it with ReDim.
    ''' </summary>
    Public vgblHashForm() As Integer
    ''' <summary>
    ''' Only the &amp;amp; sequence is touched: &amp;lt;, &amp;gt; and other entities pass through
    ''' unchanged. A Nothing argument throws NullReferenceException, because Replace is called as an
    ''' instance method on it.
    ''' </summary>
    Public Function xmlT2T(ByVal spTesto As String) As String
        ' XmlDocument has already decoded entities in InnerText, so this removes one more layer:
        ' file text "&amp;amp;" reads as "&amp;" and becomes "&". An empty text stays "" (the VB
        ' Replace would give Nothing, which a DataRow stores as DBNull).
        xmlT2T = spTesto.Replace("&amp;", "&")
    End Function

    ' parametri FTP della sezione CONNESSIONE dell'ini (frmImpDDT e FrmImport)
    Public Sub LeggiParametriFtpIni(ByRef sServerFTP As String, ByRef sUteFTP As String, ByRef sPwdFTP As String,
                                    ByRef sPwdCryptFTP As String, ByRef sUsePassive As String, ByRef sPathB2B As String)
        ' Each key follows the same pattern: read it, and if it is blank write a value back to it.
        ' For the server and the user the written value is empty, so sServerFTP and sUteFTP come
        ' back as "" and callers must cope with a blank server or user.
        sServerFTP = GetMyIni("CONNESSIONE", "FTPSERVER")
        If sServerFTP = "" Then
            WriMyIni("CONNESSIONE", "FTPSERVER", "")
        End If
        sUteFTP = GetMyIni("CONNESSIONE", "FTPUTENTE")
        If sUteFTP = "" Then
            WriMyIni("CONNESSIONE", "FTPUTENTE", "")
        End If
        Dim oEnc As New spEncrypt
        ' The encrypted key takes priority: when FTPPWDCRYPT holds anything, the plaintext key
        ' FTPPWD is not read at all.
        sPwdCryptFTP = GetMyIni("CONNESSIONE", "FTPPWDCRYPT")
        If sPwdCryptFTP = "" Then
            sPwdFTP = GetMyIni("CONNESSIONE", "FTPPWD")
            ' Neither key is set: both are written as a single space, and sPwdFTP and sPwdCryptFTP
            ' both stay "" for this call.
            If sPwdFTP = "" Then
                WriMyIni("CONNESSIONE", "FTPPWDCRYPT", " ")
                WriMyIni("CONNESSIONE", "FTPPWD", " ")
            Else
                ' A plaintext password with no cipher is encrypted, the cipher is stored and
                ' FTPPWD is blanked. A later call then finds FTPPWDCRYPT set and takes the decrypt
                ' branch, while this call still returns the plaintext in sPwdFTP.
                sPwdCryptFTP = oEnc.encryptString(sPwdFTP)
                WriMyIni("CONNESSIONE", "FTPPWDCRYPT", sPwdCryptFTP)
                WriMyIni("CONNESSIONE", "FTPPWD", "")
            End If
        Else
            ' sPwdFTP receives whatever decryptString returns for the stored cipher, so the cipher
            ' must be one that the same spEncrypt can read back.
            sPwdFTP = oEnc.decryptString(sPwdCryptFTP)
        End If

        sUsePassive = GetMyIni("CONNESSIONE", "FTPUSEPASSIVE")
        ' A blank passive-mode key gets "SI" written to the ini.
        If sUsePassive = "" Then
            WriMyIni("CONNESSIONE", "FTPUSEPASSIVE", "SI")
        End If
        ' After upper-casing, a bare "S" is widened to "SI", so "s", "S", "si" and "Si" all come
        ' back as "SI". Any other text, for example "no", is returned upper-cased as "NO".
        sUsePassive = UCase(sUsePassive)
        If sUsePassive = "S" Then
            sUsePassive = "SI"
        End If

        sPathB2B = GetMyIni("CONNESSIONE", "FTPPATHB2B")
        ' Unlike the server and user keys, a blank path is both written to the ini and returned to
        ' the caller as the default.
        If sPathB2B = "" Then
            sPathB2B = "ftp.example/B2B/"
            WriMyIni("CONNESSIONE", "FTPPATHB2B", sPathB2B)
        End If
    End Sub

    'funzioni di calcolo del codice interno per l'anagrafica
    Public Function CalCodBarSt(Pass_codbar As String, ByRef PassCOM13 As String) As String
        Dim Str1 As String
        Dim condstr As String
        ' PassCOM13 is cleared first, so an empty input yields "" both as the result and in the
        ' ByRef argument.
        PassCOM13 = ""
        Str1 = Pass_codbar
        If Str1 <> "" Then
            ' The check digit is appended, so a 12-digit code becomes 13 characters. For example,
            ' "123456789012" sets PassCOM13 to "1234567890128", and Posizionale turns that into
            ' "[23E5GH=./&'(.]".
            condstr = Str1 + CalcolaCheck(Str1)
            PassCOM13 = condstr
            CalCodBarSt = Posizionale(condstr)
        Else
            CalCodBarSt = ""
        End If
    End Function
    ''' <summary>
    ''' Weights the characters at positions 2, 4 … 12 by three and those at 1, 3 … 11 by one, and
    ''' returns, as one character, the digit that raises the total to the next multiple of ten.
    ''' </summary>
    Private Function CalcolaCheck(inpStringa As String) As String
        Dim strrit As String
        Dim n As Integer
        Dim somma1 As Integer
        Dim somma2 As Integer

        strrit = ""
        Try
            somma2 = 0
            somma1 = 0
            n = 2
            ' Each pass reads one even and one odd position. Val of a missing or non-numeric
            ' single character is 0, so a shorter input counts absent positions as zero, and
            ' anything after the twelfth character is ignored.
            While n <= 12
                somma1 = somma1 + Val(Mid(inpStringa, n, 1))
                somma2 = somma2 + Val(Mid(inpStringa, n - 1, 1))
                n = n + 2
            End While

            ' Worked example with "123456789012": the even positions give 2+4+6+8+0+2 = 22, times
            ' 3 is 66; adding the odd positions 1+3+5+7+9+1 = 26 gives 92.
            somma1 = somma1 * 3
            somma2 = somma1 + somma2
            ' With 92, Mod 10 is 2, so the result is 90 + 10 - 92 = 8. The Integer difference is
            ' always 1 to 9 here and is converted implicitly to its digit text.
            If (somma2 Mod 10) <> 0 Then
                strrit = CInt(Int(somma2 / 10) * 10 + 10) - somma2
            Else
                ' A total already divisible by ten gives "0" rather than "10", so the result stays
                ' one character.
                strrit = "0"
            End If

        Catch ex As Exception
        End Try
        ' An exception leaves strrit empty, so CalCodBarSt would then pass the code to Posizionale
        ' without a check digit.
        CalcolaCheck = strrit
    End Function
    ''' <summary>
    ''' Expects a string of 13 digits. The first digit is not output itself; it only picks which of
    ''' digits 2 to 7 stay as '0'-'9' and which become 'A'-'J', following the EAN-13 left-half
    ''' parity table. Digits 8 to 13 become the characters '&amp;' to '/'.
    ''' </summary>
    Private Function Posizionale(inpStr As String) As String
        Dim trovato As Integer
        Dim convert As String
        Dim opstr As String
        Dim retStr As String
        opstr = ""
        ' Only the first character matters here; the Left(inpStr, 6) call does not change it. A
        ' first digit of 0 keeps all six left digits as digits.
        Select Case Mid(Left(inpStr, 6), 1, 1)
            Case 0
                trovato = 1
                While trovato <= 6
                    ' trovato counts left positions 1 to 6, which are characters 2 to 7 of inpStr.
                    ' Left(inpStr, 7) stops this read from reaching the right half.
                    Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                        Case 0
                            opstr = opstr + "0"
                        Case 1
                            opstr = opstr + "1"
                        Case 2
                            opstr = opstr + "2"
                        Case 3
                            opstr = opstr + "3"
                        Case 4
                            opstr = opstr + "4"
                        Case 5
                            opstr = opstr + "5"
                        Case 6
                            opstr = opstr + "6"
                        Case 7
                            opstr = opstr + "7"
                        Case 8
                            opstr = opstr + "8"
                        Case 9
                            opstr = opstr + "9"
                    End Select
                    trovato = trovato + 1
                End While
            ' For first digits 1 to 9, exactly three positions keep their digit, and position 1 is
            ' always one of them; the other three are shifted to letters.
            Case 1
                trovato = 1
                While trovato <= 6
                    ' First digit 1 keeps positions 1, 2 and 4 (pattern LLGLGG). With
                    ' "1234567890128", the left digits 234567 become 2, 3, E, 5, G, H.
                    If trovato = 1 Or trovato = 2 Or trovato = 4 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 2
                trovato = 1
                While trovato <= 6
                    ' First digit 2 keeps positions 1, 2 and 5 (pattern LLGGLG).
                    If trovato = 1 Or trovato = 2 Or trovato = 5 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 3
                trovato = 1
                While trovato <= 6
                    ' First digit 3 keeps positions 1, 2 and 6 (pattern LLGGGL).
                    If trovato = 1 Or trovato = 2 Or trovato = 6 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 4
                trovato = 1
                While trovato <= 6
                    ' First digit 4 keeps positions 1, 3 and 4 (pattern LGLLGG).
                    If trovato = 1 Or trovato = 3 Or trovato = 4 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 5
                trovato = 1
                While trovato <= 6
                    ' First digit 5 keeps positions 1, 4 and 5 (pattern LGGLLG).
                    If trovato = 1 Or trovato = 4 Or trovato = 5 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 6
                trovato = 1
                While trovato <= 6
                    ' First digit 6 keeps positions 1, 5 and 6 (pattern LGGGLL).
                    If trovato = 1 Or trovato = 5 Or trovato = 6 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 7
                trovato = 1
                While trovato <= 6
                    ' First digit 7 keeps positions 1, 3 and 5 (pattern LGLGLG).
                    If trovato = 1 Or trovato = 3 Or trovato = 5 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 8
                trovato = 1
                While trovato <= 6
                    ' First digit 8 keeps positions 1, 3 and 6 (pattern LGLGGL).
                    If trovato = 1 Or trovato = 3 Or trovato = 6 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
            Case 9
                trovato = 1
                While trovato <= 6
                    ' First digit 9 keeps positions 1, 4 and 6 (pattern LGGLGL).
                    If trovato = 1 Or trovato = 4 Or trovato = 6 Then
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "0"
                            Case 1
                                opstr = opstr + "1"
                            Case 2
                                opstr = opstr + "2"
                            Case 3
                                opstr = opstr + "3"
                            Case 4
                                opstr = opstr + "4"
                            Case 5
                                opstr = opstr + "5"
                            Case 6
                                opstr = opstr + "6"
                            Case 7
                                opstr = opstr + "7"
                            Case 8
                                opstr = opstr + "8"
                            Case 9
                                opstr = opstr + "9"
                        End Select
                    Else
                        Select Case Mid(Left(inpStr, 7), trovato + 1, 1)
                            Case 0
                                opstr = opstr + "A"
                            Case 1
                                opstr = opstr + "B"
                            Case 2
                                opstr = opstr + "C"
                            Case 3
                                opstr = opstr + "D"
                            Case 4
                                opstr = opstr + "E"
                            Case 5
                                opstr = opstr + "F"
                            Case 6
                                opstr = opstr + "G"
                            Case 7
                                opstr = opstr + "H"
                            Case 8
                                opstr = opstr + "I"
                            Case 9
                                opstr = opstr + "J"
                        End Select
                    End If
                    trovato = trovato + 1
                End While
        End Select
        ' '=' separates the six left characters from the six right ones in the output.
        opstr = opstr + "="
        ' For a 13-character input, Right(inpStr, 6) takes characters 8 to 13. A shorter input
        ' would reread characters that the left half already used.
        convert = Right(inpStr, 6)
        trovato = 1
        While trovato <= 6
            ' Each right-half digit d maps to Chr(38 + d). In the example, 890128 becomes . / & '
            ' ( .
            Select Case Mid(convert, trovato, 1)
                Case 0
                    opstr = opstr + "&"
                Case 1
                    opstr = opstr + "'"
                Case 2
                    opstr = opstr + "("
                Case 3
                    opstr = opstr + ")"
                Case 4
                    opstr = opstr + "*"
                Case 5
                    opstr = opstr + "+"
                Case 6
                    opstr = opstr + ","
                Case 7
                    opstr = opstr + "-"
                Case 8
                    opstr = opstr + "."
                Case 9
                    opstr = opstr + "/"
            End Select
            trovato = trovato + 1
        End While
        ' For a 13-digit input the result is 15 characters: '[', six left characters, '=', six
        ' right characters, ']'.
        retStr = "[" + opstr + "]"
        Posizionale = retStr
    End Function

    ''' <summary>
    ''' Returns Chr(204), the input characters, a weighted mod-103 check character and Chr(206). It
    ''' returns "" for empty input, for any character outside codes 32 to 126, and when the check
    ''' character still falls on code 34, 59 or 124 after three passes. Value is ByVal, so the
    ''' respacing below never reaches the caller's string.
    ''' </summary>
    Public Function EAN128_Str2BC(ByVal Value As String) As String
        Dim i As Integer
        Dim Char1 As Integer
        Dim IsOk As Boolean
        Dim IsNumber As Boolean
        Dim Barcode As String
        Dim CheckSum As Integer
        Dim j As Integer
        Dim number As Integer
        Dim CodeSet As Integer
        ' Each pass of the Do loop rebuilds Barcode from the current Value. number counts the
        ' passes, starting from the Integer default 0.
        Do
            number = number + 1
            Barcode = ""
            IsOk = True
            IsNumber = True
            If Len(Value) > 0 Then
                For i = 1 To Len(Value)
                    Char1 = Asc(Mid(Value, i, 1))
                    ' Only codes 32 to 126 are accepted. A single character outside that range
                    ' ends the scan, and the function returns the still empty Barcode.
                    If Not (Char1 >= 32 And Char1 <= 126) Then
                        IsNumber = False
                        Exit For
                    End If
                Next
                If IsNumber = True Then
                    i = 0
                    While i < Len(Value)
                        If IsOk Then
                            ' The window length passed to EAN128_IsNumber is 4 at the start or
                            ' when exactly four characters remain, and 6 everywhere else.
                            If i = 0 Or i + 4 = Len(Value) Then
                                CodeSet = 4
                            Else
                                CodeSet = 6
                            End If
                            CodeSet = EAN128_IsNumber(Value, i, CodeSet)
                            If CodeSet < 0 Then
                                If i = 0 Then
                                    Barcode = Chr(205)
                                Else
                                    Barcode = Barcode + Chr(199)
                                End If
                                IsOk = False
                            ElseIf i = 0 Then
                                Barcode = Chr(204)
                            End If
                        End If
                        If IsOk = False Then
                            CodeSet = 2
                            CodeSet = EAN128_IsNumber(Value, i, CodeSet)
                            If CodeSet < 0 Then
                                Char1 = Asc(Mid(Value, i + 1, 2))
                                If Char1 < 95 Then
                                    Char1 = Char1 + 32
                                Else
                                    Char1 = Char1 + 100
                                End If
                                Barcode = Barcode + Asc(Char1)
                                i = i + 2
                            Else
                                Barcode = Barcode + Chr(200)
                                IsOk = True
                            End If
                        End If
                        ' Characters are copied unchanged, one per iteration, so the printable
                        ' text appears in the barcode as itself.
                        If IsOk Then
                            Barcode = Barcode + Mid(Value, i + 1, 1)
                            i = i + 1
                        End If
                    End While
                    ' Worked example for "AB": 104 first, then (104 + 1 × 33) Mod 103 = 34, then
                    ' (34 + 2 × 34) Mod 103 = 102, which becomes Chr(202).
                    CheckSum = 0
                    ' The first character's value stands alone, and each later value is multiplied
                    ' by its 0-based index j, with Mod 103 applied after every step. A value is
                    ' Asc - 32 below 127 and Asc - 100 from 127 upward.
                    For j = 0 To Len(Barcode) - 1
                        Char1 = Asc(Mid(Barcode, j + 1, 1))
                        If Char1 < 127 Then
                            Char1 = Char1 - 32
                        Else
                            Char1 = Char1 - 100
                        End If
                        If j = 0 Then
                            CheckSum = Char1
                        Else
                            CheckSum = ((CheckSum + (j * Char1)) Mod 103)
                        End If
                    Next
                    ' The 0 to 102 checksum is turned back into a character by the same rule in
                    ' reverse: 0 to 94 becomes Chr(32) to Chr(126), and 95 to 102 becomes Chr(195)
                    ' to Chr(202).
                    If CheckSum < 95 Then
                        CheckSum = CheckSum + 32
                    Else
                        CheckSum = CheckSum + 100
                    End If
                    ' On a refused code, Value is respaced and the loop runs again. Passes 1 and 2
                    ' retry, and a third refused pass (number = 3) returns "".
                    If (CheckSum = 34 Or CheckSum = 124) Then
                        If number > 2 Then
                            Return ""
                        Else
                            ' Order matters here. Existing "> <" is widened first, then "><" gains
                            ' a space, so each gap between '>' and '<' grows by exactly one space
                            ' per pass. If Value contains neither sequence, the next pass yields
                            ' the same checksum and the call ends with "".
                            Value = Replace(Value, "> <", ">  <")
                            Value = Replace(Value, "><", "> <")
                        End If
                    ElseIf (CheckSum = 59) Then
                        If number > 2 Then
                            Return ""
                        Else
                            Value = Replace(Value, "> <", ">  <")
                            Value = Replace(Value, "><", "> <")
                        End If
                    Else
                        ' Any other check character leaves the loop, keeping Barcode and CheckSum
                        ' from this pass.
                        Exit Do
                    End If
                Else
                    Return Barcode
                End If
            Else
                Return Barcode
            End If
        Loop
        ' Chr(206) closes every non-empty result. For example, "AB" yields Chr(204) & "AB" &
        ' Chr(202) & Chr(206).
        Barcode = Barcode + Chr(CheckSum) + Chr(206)
        Return Barcode
    End Function

    ''' <summary>
    ''' Tests whether the MinCharPos - 1 characters after the one at 0-based CharPos are all digits,
    ''' scanning from the far end backwards. It returns 0 if they are; otherwise it returns how many
    ''' remained when a non-digit stopped the scan.
    ''' </summary>
    Public Function EAN128_IsNumber(ByVal InputValue As String, ByVal CharPos As Integer, ByVal MinCharPos As Integer) As Integer
        Dim IsNumber As Boolean
        IsNumber = True
        MinCharPos = MinCharPos - 1
        ' If the window would run past the end of InputValue, nothing is read and MinCharPos - 1
        ' is returned. For example, CharPos 1 with MinCharPos 6 on a 2-character string gives 5.
        If CharPos + MinCharPos + 1 <= Len(InputValue) Then
            Do While MinCharPos > 0 And IsNumber
                ' The 1-based position read is CharPos + MinCharPos + 1. For CharPos 0 and
                ' MinCharPos 4 on "12345", the scan reads '4', '3', '2' and returns 0; the leading
                ' '1' is not read.
                If Asc(Mid(InputValue, CharPos + MinCharPos + 1, 1)) < 48 Or Asc(Mid(InputValue, CharPos + MinCharPos + 1, 1)) > 57 Then
                    IsNumber = False
                Else
                    MinCharPos = MinCharPos - 1
                End If
            Loop
        End If
        EAN128_IsNumber = MinCharPos
    End Function

End Module
