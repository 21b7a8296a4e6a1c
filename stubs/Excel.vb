' STAND-IN di Excel per CreateObject("Excel.Application") ("Esporta" di FrmVerificaConsegnato): su
' Linux non c'è COM. Solo i membri usati: Workbooks.Add, ActiveSheet.Paste, Visible. Il foglio
' incollato (il testo degli appunti, colonne separate da tabulazioni) si salva nel file
' %USERPROFILE%\SpTmp\Excel_<aaaaMMgg_HHmmss>.tsv.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property ActiveSheet As New Worksheet
    End Class

    Public Class Worksheet
        Public Sub Paste()
            Dim sCartella As String = Path.Combine(Environ("USERPROFILE"), "SpTmp")
            Directory.CreateDirectory(sCartella)
            File.WriteAllText(Path.Combine(sCartella, "Excel_" & Format(Now, "yyyyMMdd_HHmmss") & ".tsv"), Clipboard.GetText())
        End Sub
    End Class
End Namespace
