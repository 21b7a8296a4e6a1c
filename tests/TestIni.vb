' Impostazioni lette e scritte con Globale.GetMyIni / WriMyIni sul sostituto dell'API dei profili.
<TestFixture>
Public Class TestIni
    <Test>
    Public Sub LeggeEScriveIlFileIni()
        Dim sCartella As String = Path.Combine(Path.GetTempPath(), "cv_ini_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sCartella)
        Globale.GblFileINI = Path.Combine(sCartella, "cont.ini")
        File.WriteAllText(Globale.GblFileINI, "[main]" & vbLf & "  pathdb = C:\dati\  " & vbLf & "[ALTRA]" & vbLf & "X=1" & vbLf)

        Assert.AreEqual("C:\dati\", Globale.GetMyIni("MAIN", "PATHDB"))
        Assert.AreEqual("", Globale.GetMyIni("MAIN", "MANCANTE"))

        Globale.WriMyIni("MAIN", "SOCIETA", "01")
        Globale.WriMyIni("NUOVA", "CHIAVE", "valore")
        Assert.AreEqual("01", Globale.GetMyIni("MAIN", "SOCIETA"))
        Assert.AreEqual("valore", Globale.GetMyIni("nuova", "chiave"))
        Assert.AreEqual("1", Globale.GetMyIni("ALTRA", "X"))
        ' la chiave nuova resta nella sua sezione, prima di [ALTRA]
        Dim sTesto As String = File.ReadAllText(Globale.GblFileINI)
        Assert.Less(sTesto.IndexOf("SOCIETA=01"), sTesto.IndexOf("[ALTRA]"))
    End Sub
End Class
