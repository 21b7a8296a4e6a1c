Public Class fx31Mail
    Private Sub fx31Mail_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Returns True and closes the form only when every MAPI step runs without raising an error;
    ''' otherwise it logs the error, signs off and returns False, leaving the form open. A missing
    ''' recipient or attachment file is shown and returns False before anything is sent.
    ''' </summary>
    Function SendEmail(spMailFrom As String, spMailTo As String, spMailSubject As String, spMailText As String, spFileAttach As String) As Boolean

        On Error GoTo errMail

        '
        'controlla che ci sia l'indirizzo email di destinazione, altrimenti mostra un messaggio di errore
        '
        If spMailTo = "" Then
            MsgBox("Impossibile inviare l'email: verificare che il destinatario abbia un indirizzo e-mail valido")
            Return False
        End If

        '
        'controlla che il file da allegare ESISTA
        '
        If Trim(spFileAttach) <> "" Then
            'File inserito: controlla che esista
            If Dir(spFileAttach, FileAttribute.Normal) = "" Then
                MsgBox("Impossibile inviare l'email: il file da allegare " & spFileAttach & " non esiste.")
                Return False
            End If
        End If

        ScriviLOG("MAPI - Crea la sessione ", LogMSG)
        With MAPISession1
            .DownLoadMail = False
            .LogonUI = True
            .NewSession = True
            .SignOn()

            '***Utilizza la sessione con i Messages
            MAPIMessages1.SessionID = .SessionID
        End With
        ScriviLOG("MAPI - Crea il messaggio: From " & spMailFrom & " To " & spMailTo & " Obj " & spMailSubject & " Txt " & spMailText & " Att " & spFileAttach, LogMSG)
        ' Compose relies on the SessionID copied from the session signed on above, so it must
        ' follow SignOn.
        With MAPIMessages1
            .Compose()
            .RecipAddress = spMailTo           '#INDIRIZZO DESTINATARIO
            .MsgSubject = spMailSubject       '#OGGETTO
            .MsgNoteText = spMailText          '#TESTO MESSAGGIO
            If Trim(spFileAttach) <> "" Then
                .AttachmentPathName = spFileAttach     '#FILE DA ALLEGARE
            End If
            ' True shows the mail client's dialog so the user can check the message before it
            ' goes.
            .Send(True)
        End With
        ScriviLOG("MAPI - Invia messaggio ", LogMSG)
        MAPISession1.SignOff()
        ScriviLOG("MAPI - Signoff ", LogMSG)
        Close()
        Return True

errMail:
        ScriviLOG("MAPI - Errore nell'invio della mail " & Err.Number, LogMSG)
        ScriviLOG("MAPI - Descrizione: " & Err.Description, LogMSG)
        ' senza sessione aperta (SignOn fallito) non c'è nulla da chiudere
        If MAPISession1.SessionID <> 0 Then MAPISession1.SignOff()
        ScriviLOG("MAPI - Signoff+ERR ", LogMSG)
        Return False

    End Function
End Class
