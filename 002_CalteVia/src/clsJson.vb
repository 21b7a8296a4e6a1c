Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Oggetto JSON per le chiamate al servizio di trascodifica: coppie chiave/valore nell'ordine in
''' cui si aggiungono; RetString dà il testo JSON (con le virgolette e le barre del valore protette).
''' </summary>
Public Class clsJson
    Private ReadOnly oOggetto As New JObject

    Public Sub Add(ByVal sChiave As String, ByVal oValore As Object)
        oOggetto.Add(sChiave, If(oValore Is Nothing, JValue.CreateNull(), JToken.FromObject(oValore)))
    End Sub

    Public Sub Clear()
        oOggetto.RemoveAll()
    End Sub

    Public Function RetString() As String
        Return oOggetto.ToString(Formatting.None)
    End Function
End Class
