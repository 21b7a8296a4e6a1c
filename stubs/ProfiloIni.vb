' STAND-IN: sostituisce l'API dei profili di Windows (kernel32: GetPrivateProfileString,
' WritePrivateProfileString, GetProfileString), che su Linux non si può caricare.
' Stessi nomi e stessa semantica usata da Globale.GetMyIni / WriMyIni: sezione e chiave senza
' distinzione di maiuscole, valore ripulito dagli spazi (e dalle virgolette che lo racchiudono),
' default se manca, valore copiato nel buffer e lunghezza restituita; la scrittura crea file,
' sezione o chiave se mancano. GetProfileString legge win.ini (in %WINDIR%, altrimenti in
' %USERPROFILE%).
Imports System.IO
Imports System.Text

Public Module ProfiloIni

    Public Function GetPrivateProfileString(ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String,
                                            ByRef ReturnString As String, ByVal NumBytes As Integer, ByVal Filename As String) As Integer
        Dim sValore As String = LeggiValoreIni(Filename, AppName, KeyName)
        If sValore Is Nothing Then sValore = If(keydefault, "").TrimEnd()
        ' come l'API: al massimo NumBytes - 1 caratteri, seguiti dal terminatore
        If NumBytes < 1 Then Return 0
        If sValore.Length > NumBytes - 1 Then sValore = sValore.Substring(0, NumBytes - 1)
        Dim sResto As String = If(ReturnString, "")
        sResto = If(sResto.Length > sValore.Length + 1, sResto.Substring(sValore.Length + 1), "")
        ReturnString = sValore & ChrW(0) & sResto
        Return sValore.Length
    End Function

    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String,
                                              ByVal lpString As String, ByVal lpFileName As String) As Long
        Dim vRighe As New List(Of String)
        If File.Exists(lpFileName) Then vRighe.AddRange(File.ReadAllLines(lpFileName, Encoding.Default))
        Dim nSezione As Integer = -1, nChiave As Integer = -1, nFineSezione As Integer = vRighe.Count
        For i As Integer = 0 To vRighe.Count - 1
            Dim sRiga As String = vRighe(i).Trim()
            If sRiga.StartsWith("[") Then
                If nSezione >= 0 Then nFineSezione = i : Exit For
                If NomeSezione(sRiga) = lpApplicationName.Trim().ToUpperInvariant() Then nSezione = i
            ElseIf nSezione >= 0 AndAlso nChiave < 0 AndAlso NomeChiave(sRiga) = lpKeyName.Trim().ToUpperInvariant() Then
                nChiave = i
            End If
        Next
        Dim sNuova As String = lpKeyName & "=" & If(lpString, "")
        If nChiave >= 0 Then
            vRighe(nChiave) = sNuova
        ElseIf nSezione >= 0 Then
            ' la nuova chiave va dopo l'ultima riga non vuota della sezione
            Dim nDopo As Integer = nFineSezione
            Do While nDopo - 1 > nSezione AndAlso vRighe(nDopo - 1).Trim() = ""
                nDopo -= 1
            Loop
            vRighe.Insert(nDopo, sNuova)
        Else
            vRighe.Add("[" & lpApplicationName & "]")
            vRighe.Add(sNuova)
        End If
        ' come l'API: testo nella codifica del sistema, senza BOM
        File.WriteAllBytes(lpFileName, Encoding.Default.GetBytes(String.Join(Environment.NewLine, vRighe) & Environment.NewLine))
        Return 1
    End Function

    Public Function GetProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String,
                                     ByRef lpReturnedString As String, ByVal nSize As Long) As Long
        Dim sCartella As String = Environ("WINDIR")
        If sCartella = "" Then sCartella = Environ("USERPROFILE")
        Return GetPrivateProfileString(lpAppName, lpKeyName, lpDefault, lpReturnedString, CInt(nSize), Path.Combine(sCartella, "win.ini"))
    End Function

    ' valore della chiave nella sezione (prima occorrenza), Nothing se il file, la sezione o la chiave mancano
    Private Function LeggiValoreIni(ByVal sFile As String, ByVal sSezione As String, ByVal sChiave As String) As String
        If Not File.Exists(sFile) Then Return Nothing
        Dim bInSezione As Boolean = False
        For Each sRiga As String In File.ReadAllLines(sFile, Encoding.Default)
            sRiga = sRiga.Trim()
            If sRiga.StartsWith("[") Then
                bInSezione = (NomeSezione(sRiga) = sSezione.Trim().ToUpperInvariant())
            ElseIf bInSezione AndAlso NomeChiave(sRiga) = sChiave.Trim().ToUpperInvariant() Then
                Dim sValore As String = sRiga.Substring(sRiga.IndexOf("="c) + 1).Trim()
                If sValore.Length >= 2 AndAlso (sValore(0) = """"c OrElse sValore(0) = "'"c) AndAlso sValore(sValore.Length - 1) = sValore(0) Then
                    sValore = sValore.Substring(1, sValore.Length - 2)
                End If
                Return sValore
            End If
        Next
        Return Nothing
    End Function

    Private Function NomeSezione(ByVal sRiga As String) As String
        Dim nFine As Integer = sRiga.IndexOf("]"c)
        Return If(nFine < 0, sRiga.Substring(1), sRiga.Substring(1, nFine - 1)).Trim().ToUpperInvariant()
    End Function

    Private Function NomeChiave(ByVal sRiga As String) As String
        Dim nUguale As Integer = sRiga.IndexOf("="c)
        Return If(nUguale < 0, Nothing, sRiga.Substring(0, nUguale).Trim().ToUpperInvariant())
    End Function
End Module
