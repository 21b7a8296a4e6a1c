Imports System.Text

' PDF minimo per le prove: una pagina, una riga di testo (Helvetica) per ogni stringa.
Public Module PdfDiProva
    ''' <summary>
    ''' Offsets below are taken from the builder's length, so they equal byte positions only while
    ''' every character is ASCII.
    ''' </summary>
    Public Function CreaPdf(ByVal vRighe As String()) As Byte()
        ' Font F1 at 11 points, first line at (50, 800), 16-unit leading, so each T* moves the
        ' next string 16 units down.
        Dim sTesto As New StringBuilder("BT /F1 11 Tf 50 800 Td 16 TL ")
        For Each s As String In vRighe
            ' Backslashes are escaped first, so the ones added before parentheses are not doubled.
            sTesto.Append("(" & s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj T* ")
        Next
        sTesto.Append("ET")
        Dim vOggetti() As String = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Length " & sTesto.Length & " >>" & vbLf & "stream" & vbLf & sTesto.ToString() & vbLf & "endstream"}
        Dim sPdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim vPosizioni As New List(Of Integer)
        For i As Integer = 0 To vOggetti.Length - 1
            ' The offset is recorded before appending, so it points at "n 0 obj"; object n sits at
            ' index n-1.
            vPosizioni.Add(sPdf.Length)
            sPdf.Append((i + 1) & " 0 obj" & vbLf & vOggetti(i) & vbLf & "endobj" & vbLf)
        Next
        Dim nXref As Integer = sPdf.Length
        ' One entry per object plus free entry 0, so five objects give "0 6".
        sPdf.Append("xref" & vbLf & "0 " & (vOggetti.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each n As Integer In vPosizioni
            sPdf.Append(n.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        ' startxref must hold the xref offset saved in nXref.
        sPdf.Append("trailer" & vbLf & "<< /Size " & (vOggetti.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & nXref & vbLf & "%%EOF" & vbLf)
        Return Encoding.ASCII.GetBytes(sPdf.ToString())
    End Function
End Module
