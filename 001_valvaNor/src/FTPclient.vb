Imports System.IO
Imports System.Net

Namespace Utilities.FTP

    ''' <summary>
    ''' Client FTP dello scambio B2B (FtpWebRequest, modo passivo e binario). I percorsi remoti sono
    ''' relativi alla cartella di login (es. "B2B/01234567890/file.xml"). Ogni chiamata risponde True o
    ''' False (o un elenco vuoto) e non solleva errori.
    ''' </summary>
    Public Class FTPclient
        Private ReadOnly sServer As String
        Private ReadOnly oCredenziali As NetworkCredential

        Public Sub New(ByVal sServerFtp As String, ByVal sUtente As String, ByVal sPassword As String)
            sServer = sServerFtp.Trim().Replace("ftp://", "").TrimEnd("/"c)
            oCredenziali = New NetworkCredential(sUtente, sPassword)
        End Sub

        Public Function FtpFileExists(ByVal sRemoto As String) As Boolean
            ' Existence is tested by asking for the file's timestamp, so any failure, whether a
            ' missing file or a lost connection, gives False.
            Return Esegui(sRemoto, WebRequestMethods.Ftp.GetDateTimestamp, Nothing)
        End Function

        ' crea la cartella e quelle che la contengono; una cartella che c'è già non è un errore
        Public Function FtpCreateDirectory(ByVal sRemoto As String) As Boolean
            Dim sPercorso As String = ""
            ' The path is built one segment at a time; e.g. "B2B/123/in" creates "B2B/", then
            ' "B2B/123/", then "B2B/123/in/".
            For Each sParte As String In sRemoto.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                sPercorso &= sParte & "/"
                ' The result is ignored because MakeDirectory fails on a folder that already
                ' exists.
                Esegui(sPercorso, WebRequestMethods.Ftp.MakeDirectory, Nothing)
            Next
            ' Success is decided by listing the final folder. With an empty or slash-only path the
            ' root of the login folder is listed.
            Return Esegui(sPercorso, WebRequestMethods.Ftp.ListDirectory, Nothing)
        End Function

        Public Function Upload(ByVal sLocale As String, ByVal sRemoto As String) As Boolean
            Return Esegui(sRemoto, WebRequestMethods.Ftp.UploadFile, Sub(r)
                                                                         ' The whole file is read into memory. A missing
                                                                         ' local file throws here and is caught in Esegui as
                                                                         ' False.
                                                                         Dim vDati As Byte() = File.ReadAllBytes(sLocale)
                                                                         ' ContentLength must be set before the request
                                                                         ' stream is opened.
                                                                         r.ContentLength = vDati.Length
                                                                         Using s As Stream = r.GetRequestStream()
                                                                             s.Write(vDati, 0, vDati.Length)
                                                                         End Using
                                                                     End Sub)
        End Function

        Public Function Download(ByVal sRemoto As String, ByVal sLocale As String, ByVal bSovrascrivi As Boolean) As Boolean
            ' An existing local file is left untouched unless overwriting is requested.
            If File.Exists(sLocale) AndAlso Not bSovrascrivi Then Return False
            Try
                Using oRisposta As WebResponse = Richiesta(sRemoto, WebRequestMethods.Ftp.DownloadFile).GetResponse()
                    Using sIn As Stream = oRisposta.GetResponseStream(), sOut As New FileStream(sLocale, FileMode.Create)
                        sIn.CopyTo(sOut)
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function FtpDelete(ByVal sRemoto As String) As Boolean
            Return Esegui(sRemoto, WebRequestMethods.Ftp.DeleteFile, Nothing)
        End Function

        ' sposta (rinomina) il file remoto, creando la cartella di arrivo se manca
        Public Function FtpRename(ByVal sDa As String, ByVal sA As String) As Boolean
            Dim nBarra As Integer = sA.LastIndexOf("/"c)
            ' The folder part is created only when the last slash is not the first character. Its
            ' result is ignored; the rename alone decides the return value.
            If nBarra > 0 Then FtpCreateDirectory(sA.Substring(0, nBarra))
            ' The target always gets exactly one leading slash, whatever sA starts with.
            Return Esegui(sDa, WebRequestMethods.Ftp.Rename, Sub(r) r.RenameTo = "/" & sA.TrimStart("/"c))
        End Function

        ' nomi dei file della cartella remota (vuoto se la cartella non c'è)
        Public Function FtpListDirectory(ByVal sRemoto As String) As List(Of String)
            Dim vNomi As New List(Of String)
            Try
                ' A trailing slash is forced so that the request names the folder itself.
                Using oRisposta As WebResponse = Richiesta(sRemoto.TrimEnd("/"c) & "/", WebRequestMethods.Ftp.ListDirectory).GetResponse()
                    Using sr As New StreamReader(oRisposta.GetResponseStream())
                        Do Until sr.EndOfStream
                            Dim sNome As String = sr.ReadLine().Trim()
                            ' Each entry keeps only the text after its last slash, e.g.
                            ' "B2B/x.xml" becomes "x.xml"; blank lines are skipped.
                            If sNome <> "" Then vNomi.Add(sNome.Substring(sNome.LastIndexOf("/"c) + 1))
                        Loop
                    End Using
                End Using
            Catch ex As Exception
            End Try
            ' On failure, any names already read stay in the list.
            Return vNomi
        End Function

        Private Function Richiesta(ByVal sRemoto As String, ByVal sMetodo As String) As FtpWebRequest
            ' "%" is escaped first so the %23 and %20 added next are not escaped again; e.g. "a
            ' b#1%.xml" becomes "a%20b%231%25.xml".
            Dim sUri As String = "ftp://" & sServer & "/" & sRemoto.TrimStart("/"c).Replace("%", "%25").Replace("#", "%23").Replace(" ", "%20")
            Dim r As FtpWebRequest = CType(WebRequest.Create(sUri), FtpWebRequest)
            r.Method = sMetodo
            r.Credentials = oCredenziali
            r.UsePassive = True
            r.UseBinary = True
            ' Each request closes its control connection instead of reusing it.
            r.KeepAlive = False
            Return r
        End Function

        Private Function Esegui(ByVal sRemoto As String, ByVal sMetodo As String, ByVal oPrepara As Action(Of FtpWebRequest)) As Boolean
            Try
                Dim r As FtpWebRequest = Richiesta(sRemoto, sMetodo)
                ' The callback runs before GetResponse because properties and the upload body must
                ' be set first; its errors also end in False.
                If oPrepara IsNot Nothing Then oPrepara(r)
                ' Only whether the server answered without error matters, so the response is
                ' closed unread.
                r.GetResponse().Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
