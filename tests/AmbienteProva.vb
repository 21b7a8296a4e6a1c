' Ambiente di prova: cartella temporanea con i database creati dallo schema del programma
' (002_CalteVia/db/*.sql, con sqlite3), un cont.ini, USERPROFILE puntato lì e spMain eseguito.
Public Class AmbienteProva
    Public ReadOnly Cartella As String
    Public ReadOnly CartellaDati As String

    Public Sub New(Optional ByVal sIniAggiuntivo As String = "")
        Cartella = Path.Combine(Path.GetTempPath(), "cv_" & Guid.NewGuid().ToString("N"))
        CartellaDati = Path.Combine(Cartella, "dati") & "/"
        Directory.CreateDirectory(CartellaDati)
        Directory.CreateDirectory(Path.Combine(Cartella, "SpLOG"))
        For Each sDb As String In {"SERVIZI", "CONTAB01", "METEL", "COMMESSE"}
            CreaDatabase(sDb, CartellaDati & sDb & ".MDB")
        Next
        File.WriteAllText(Path.Combine(Cartella, "cont.ini"),
            "[MAIN]" & vbLf & "TIPODB=ACCESS2000" & vbLf & "PATHDB=" & CartellaDati & vbLf & "SOCIETA=01" & vbLf & "LIVELLO_LOG=4" & vbLf &
            "[METEL]" & vbLf & "INTEGRATO=S" & vbLf & "TIPODB=ACCESS2000" & vbLf & "PATHDB=" & CartellaDati & vbLf & "DB=METEL.MDB" & vbLf &
            "[IMP_COMMESSE]" & vbLf & "TIPO_IMPORT=DB_IMPORT_COMMESSE" & vbLf & "NOME_DB=COMMESSE.MDB" & vbLf & "TIPO_DB=ACCESS2000" & vbLf &
            "PATH_DB=" & CartellaDati & vbLf & sIniAggiuntivo)
        Environment.SetEnvironmentVariable("USERPROFILE", Cartella)
        Globale.GblFileINI = ""
        Assert.IsTrue(Globale.spMain(Cartella, Cartella, "Prova"))
    End Sub

    ' crea un database dallo schema del programma
    Public Shared Sub CreaDatabase(ByVal sSchema As String, ByVal sFile As String)
        Dim sSql As String = Path.Combine(CartellaRepo(), "002_CalteVia", "db", sSchema & ".sql")
        Dim p As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & sFile & """ "".read " & sSql & """") With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.AreEqual(0, p.ExitCode, "sqlite3 " & sSchema)
    End Sub

    ' risultato di una query con sqlite3 (per guardare un database che il programma non ha aperto)
    Public Shared Function Sqlite3(ByVal sFile As String, ByVal sSql As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & sFile & """ """ & sSql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim s As String = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        Return s
    End Function

    Public Shared Function CartellaRepo() As String
        Dim d As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While Not Directory.Exists(Path.Combine(d.FullName, "002_CalteVia"))
            d = d.Parent
        End While
        Return d.FullName
    End Function

    ' esegue SQL di preparazione dei dati di prova sul database indicato (handle di Globale)
    Public Sub Esegui(ByVal pTipoDB As Byte, ByVal ParamArray vSql() As String)
        For Each s As String In vSql
            Globale.DbAgg(s, pTipoDB)
            Assert.AreEqual(0, Globale.SqlCode, Globale.SqlDesErr & " - " & s)
        Next
    End Sub
End Class
