' STAND-IN: sostituisce i controlli ActiveX MAPI (AxMSMAPI.AxMAPISession / AxMAPIMessages), che su
' Linux non esistono. Solo i membri usati da fx31Mail. Send scrive il messaggio composto
' (destinatario, oggetto, testo, allegato) come file .eml nella cartella di posta in uscita
' %USERPROFILE%\SpPostaUscita, così l'invio fa il suo lavoro senza un client di posta.
Imports System.IO
Imports System.ComponentModel

Namespace Global.AxMSMAPI

    ' ciò che il designer chiama su entrambi i controlli: OcxState e BeginInit/EndInit
    Public MustInherit Class ControlloMapi
        Inherits Control
        Implements ISupportInitialize

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AxMAPISession
        Inherits ControlloMapi

        Private Shared nUltimaSessione As Integer
        Public Property DownLoadMail As Boolean
        Public Property LogonUI As Boolean
        Public Property NewSession As Boolean
        Public Property SessionID As Integer

        Public Sub SignOn()
            nUltimaSessione += 1
            SessionID = nUltimaSessione
        End Sub

        Public Sub SignOff()
            SessionID = 0
        End Sub
    End Class

    Public Class AxMAPIMessages
        Inherits ControlloMapi

        Public Property SessionID As Integer
        Public Property RecipAddress As String
        Public Property MsgSubject As String
        Public Property MsgNoteText As String
        Public Property AttachmentPathName As String

        Public Sub Compose()
            RecipAddress = ""
            MsgSubject = ""
            MsgNoteText = ""
            AttachmentPathName = ""
        End Sub

        ' pDialogo: con MAPI mostrava la finestra del client di posta; qui il messaggio va in uscita
        Public Sub Send(ByVal pDialogo As Boolean)
            If SessionID = 0 Then Throw New InvalidOperationException("MAPI: sessione non aperta")
            If Trim(RecipAddress) = "" Then Throw New InvalidOperationException("MAPI: destinatario mancante")
            Dim sCartella As String = Path.Combine(Environ("USERPROFILE"), "SpPostaUscita")
            Directory.CreateDirectory(sCartella)
            Dim sFile As String = Path.Combine(sCartella, Format(Now, "yyyyMMdd_HHmmss_fff") & ".eml")
            Using sw As New StreamWriter(sFile)
                sw.WriteLine("To: " & RecipAddress)
                sw.WriteLine("Subject: " & MsgSubject)
                If Trim(AttachmentPathName) <> "" Then sw.WriteLine("X-Attachment: " & AttachmentPathName)
                sw.WriteLine()
                sw.WriteLine(MsgNoteText)
            End Using
        End Sub
    End Class
End Namespace
