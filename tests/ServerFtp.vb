Imports System.Net
Imports System.Net.Sockets

' Server FTP di prova (pyftpdlib di Debian) su 127.0.0.1, su una porta libera, con una cartella sua.
Public Class ServerFtp
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own GUID-named temporary folder, which the server uses as its root,
    ''' so separate fixtures do not share files.
    ''' </summary>
    Public ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "cv_ftp_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Porta As Integer
    Private ReadOnly oProcesso As Process

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        ' Binding to port 0 makes the system pick a free loopback port. The listener is stopped at
        ' once so the FTP process can bind that port itself.
        Dim oLibera As New TcpListener(IPAddress.Loopback, 0)
        oLibera.Start()
        Porta = CType(oLibera.LocalEndpoint, IPEndPoint).Port
        oLibera.Stop()
        oProcesso = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & Porta & " -u utente -P segreta -d " & Cartella & " -w") With {
                                  .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        ' Both redirected streams are read asynchronously so the child process cannot stall on a
        ' full output pipe.
        oProcesso.BeginErrorReadLine()
        oProcesso.BeginOutputReadLine()
        ' Polls up to 100 times, 100 ms apart (about ten seconds). The first successful TCP
        ' connection means the server is listening, and the constructor returns.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Porta)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("il server FTP di prova non parte")
    End Sub

    ' impostazioni dell'ini per questo server
    Public Function Ini() As String
        ' The normal and the B2B sections both point at this server, with the credentials given on
        ' the command line and B2B/ as the remote path.
        Return "[CONNESSIONE]" & vbLf & "FTPSERVER=127.0.0.1:" & Porta & vbLf & "FTPUTENTE=utente" & vbLf & "FTPPWD=segreta" & vbLf & "FTPPATHB2B=B2B/" & vbLf &
               "FTPSERVER_B2B=127.0.0.1:" & Porta & vbLf & "FTPUTENTE_B2B=utente" & vbLf & "FTPPWD_B2B=segreta" & vbLf & "FTPPATH_B2B=B2B/" & vbLf
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not oProcesso.HasExited Then oProcesso.Kill()
    End Sub
End Class
