' STAND-IN del servizio remoto di trascodifica dei DDT in PDF, che non si può avere: un piccolo server
' HTTP su 127.0.0.1 con le due chiamate che FrmImport.fChiamaAPI fa.
'   POST v1/auth   {"username","password"}  -> {"data":{"token":...}} solo per utente e password
'                                                con cui è stato avviato (altrimenti 401)
'   POST v1/upload (Authorization: Bearer token) {"fileContent": PDF in base64, "fileName",
'                  "fileType", "fileModel"} -> {"fileContent": XML DTV in base64,
'                  "fileName": "DTV&anno&numero&gg-mm-aaaa"}
' L'XML si costruisce dal testo del PDF (letto con PdfPig): il numero dalla prima riga "DDT ... N. x"
' (o "Documento"/"Bolla"), la data dalla prima data gg/mm/aaaa, una riga per ogni riga di testo
' "codice descrizione quantità prezzo" (quantità e prezzo numeri con la virgola).
' Avvio: dotnet run --project stubs/ServizioTrascodifica -- <porta> <utente> <password>
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions
Imports UglyToad.PdfPig

Module Programma
    Private ReadOnly vToken As New HashSet(Of String)

    Sub Main(ByVal vArg As String())
        Dim sUtente As String = vArg(1), sPassword As String = vArg(2)
        Dim oServer As New HttpListener()
        oServer.Prefixes.Add("http://127.0.0.1:" & vArg(0) & "/")
        oServer.Start()
        Console.WriteLine("Servizio di trascodifica (stand-in) su http://127.0.0.1:" & vArg(0) & "/")
        Do
            Dim c As HttpListenerContext = oServer.GetContext()
            Dim nStato As Integer = 200
            Dim oRisposta As New JsonObject()
            Try
                Dim oRichiesta As JsonNode
                Using sr As New IO.StreamReader(c.Request.InputStream, Encoding.UTF8)
                    oRichiesta = JsonNode.Parse(sr.ReadToEnd())
                End Using
                Select Case c.Request.Url.AbsolutePath.TrimEnd("/"c)
                    Case "/v1/auth"
                        If CStr(oRichiesta("username")) = sUtente AndAlso CStr(oRichiesta("password")) = sPassword Then
                            Dim sToken As String = Guid.NewGuid().ToString("N")
                            vToken.Add(sToken)
                            oRisposta("data") = New JsonObject From {{"token", sToken}}
                        Else
                            nStato = 401
                            oRisposta("error") = "credenziali non valide"
                        End If
                    Case "/v1/upload"
                        If Not vToken.Contains(If(c.Request.Headers("Authorization"), "").Replace("Bearer ", "")) Then
                            nStato = 401
                            oRisposta("error") = "token non valido"
                        Else
                            Dim sNome As String = Nothing
                            Dim sXml As String = Trascodifica(Convert.FromBase64String(CStr(oRichiesta("fileContent"))), sNome)
                            oRisposta("fileContent") = Convert.ToBase64String(Encoding.UTF8.GetBytes(sXml))
                            oRisposta("fileName") = sNome
                        End If
                    Case Else
                        nStato = 404
                End Select
            Catch ex As Exception
                nStato = 400
                oRisposta("error") = ex.Message
            End Try
            Dim vDati As Byte() = Encoding.UTF8.GetBytes(oRisposta.ToJsonString())
            c.Response.StatusCode = nStato
            c.Response.ContentType = "application/json"
            c.Response.OutputStream.Write(vDati, 0, vDati.Length)
            c.Response.Close()
        Loop
    End Sub

    ' righe di testo del PDF (parole raggruppate per altezza, da sinistra a destra) -> XML DTV
    Private Function Trascodifica(ByVal vPdf As Byte(), ByRef sNome As String) As String
        Dim vRighe As New List(Of String)
        Using oDoc As PdfDocument = PdfDocument.Open(vPdf)
            For Each oPagina In oDoc.GetPages()
                For Each oRiga In oPagina.GetWords().GroupBy(Function(w) Math.Round(w.BoundingBox.Bottom)).OrderByDescending(Function(g) g.Key)
                    vRighe.Add(String.Join(" ", oRiga.OrderBy(Function(w) w.BoundingBox.Left).Select(Function(w) w.Text)))
                Next
            Next
        End Using
        Dim sNumero As String = "", sData As String = ""
        Dim sb As New StringBuilder()
        For Each sRiga As String In vRighe
            Dim mNum As Match = Regex.Match(sRiga, "\b(?:DDT|Documento|Bolla)\b.*?\b(?:N\.?|Nr\.?|Numero)\s*:?\s*(\S+)", RegexOptions.IgnoreCase)
            Dim mData As Match = Regex.Match(sRiga, "\b(\d{2})/(\d{2})/(\d{4})\b")
            Dim mArt As Match = Regex.Match(sRiga, "^(\S+)\s+(.+?)\s+(\d+(?:,\d+)?)\s+(\d+(?:,\d+)?)$")
            If sNumero = "" AndAlso mNum.Success Then
                sNumero = mNum.Groups(1).Value
            ElseIf sData = "" AndAlso mData.Success Then
                sData = mData.Groups(1).Value & "-" & mData.Groups(2).Value & "-" & mData.Groups(3).Value
            ElseIf mArt.Success Then
                Dim nNetto As Decimal = Decimal.Parse(mArt.Groups(3).Value, Globalization.CultureInfo.GetCultureInfo("it-IT")) *
                                        Decimal.Parse(mArt.Groups(4).Value, Globalization.CultureInfo.GetCultureInfo("it-IT"))
                sb.Append("<RIGA><MARCA></MARCA><ART>" & Testo(mArt.Groups(1).Value) & "</ART><DESC>" & Testo(mArt.Groups(2).Value) &
                          "</DESC><UN_MIS>NR</UN_MIS><QTA>" & mArt.Groups(3).Value & "</QTA><PREZZO>" & mArt.Groups(4).Value &
                          "</PREZZO><SC1></SC1><SC2></SC2><SC3></SC3><PREZZO_SC></PREZZO_SC><NETTO>" &
                          nNetto.ToString("0.00", Globalization.CultureInfo.GetCultureInfo("it-IT")) & "</NETTO><IVA></IVA><DATI_ART/><DATI_ART_METEL></DATI_ART_METEL></RIGA>")
            End If
        Next
        sNome = "DTV&" & If(sData = "", "", sData.Substring(6)) & "&" & sNumero & "&" & sData
        Return "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""no"" ?><dataroot><NUM_DOC>" & Testo(sNumero) & "</NUM_DOC><DATA_DOC>" &
               sData.Replace("-", "/") & "</DATA_DOC><dettagli>" & sb.ToString() & "</dettagli></dataroot>"
    End Function

    Private Function Testo(ByVal s As String) As String
        Return System.Security.SecurityElement.Escape(s)
    End Function
End Module
