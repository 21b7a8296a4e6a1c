' Copies a chosen set of tables from a source Access database into a destination one through Jet
' OLE DB, and keeps the table list and destination path as COPIADB parameters. On load, the
' destination path and up to ten table names are read back and the checklist is rebuilt with every
' entry checked. In automatic mode the copy then runs at once and the form closes. The copy button
' saves the destination, opens one shared connection and hands each checked name to CopiaTabella,
' which replaces that table through the connection. Adding and removing names edits an in-memory
' array that CaricaElenco writes back to the parameters.
Imports valvaNor.Globale

Public Class frmSyncrTab
    Dim AdoDbTO As OleDb.OleDbConnection
    Dim TrDbTO As OleDb.OleDbTransaction
    Dim vsNomeTab() As String
    Dim bElabAuto As Boolean
#Region "Modulitica"
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim sPath As String = ""
        Dim sDB As String = ""
        Dim bCopiaTerminata As Boolean

        If txtDbTO.Text = "" Then
            MsgBox("Indicare il nome del DB di destinazione")
            Exit Sub
        End If

        'x paset
        i = Len(txtDbTO.Text)
        ' Scans backward for the last backslash to split folder from file name, e.g.
        ' "C:\dati\dest.mdb" gives "C:\dati\" and "dest.mdb"; with no backslash both stay empty
        ' and empty parameters are saved, though the full text is still used to connect.
        Do While i >= 1
            If Mid(txtDbTO.Text, i, 1) = "\" Then
                sPath = Mid(txtDbTO.Text, 1, i)
                sDB = Mid(txtDbTO.Text, i + 1)
                Exit Do
            End If
            i = i - 1
        Loop

        'x paset
        ScriviParametro("COPIADB", "PATH_DB_DEST", sPath, "")
        ScriviParametro("COPIADB", "NOME_DB_DEST", sDB, "")

        ScriviLOG("INIZIO COPIA TABELLE ", LogMSG)
        
  
        ScriviLOG("APERTURA DATABASE DESTINAZIONE:  " & txtDbTO.Text, LogMSG)
        ' CopiaTabella relies on this connection being open, since it opens its transactions and
        ' commands on AdoDbTO.
        AdoDbTO = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & txtDbTO.Text)
        AdoDbTO.Open()

        If ckList.CheckedItems.Count = 0 Then
            ScriviLOG("NESSUNA TABELLA DA COPIARE ", LogMSG)
        Else
            ' Set only when at least one table is checked; with an empty checklist the flag keeps
            ' its default False and the run is reported as finished with errors.
            bCopiaTerminata = True
            ' A failed table only clears the flag; the loop goes on with the remaining tables.
            For i = 0 To ckList.CheckedItems.Count - 1
                If Not CopiaTabella(ckList.CheckedItems(i), txtDbFROM.Text) Then
                    bCopiaTerminata = False
                End If
            Next
        End If
        ' the destination is released at the end of each copy
        AdoDbTO.Close()


        If bCopiaTerminata Then
            ' In automatic mode no message box is shown, so the run can finish unattended; the
            ' outcome goes to the log.
            If bElabAuto Then
                ScriviLOG("COPIA TERMINATA CON SUCCESSO ", LogMSG)
            Else
                MsgBox("Copia termianta con successo", vbInformation)
            End If
        Else
            If bElabAuto Then
                ScriviLOG("ATTENZIONE !!! - COPIA TERMINATA CON ERRORI ", LogMSG)
            Else
                MsgBox("Copia termianta con errori", vbExclamation)
            End If

        End If

    End Sub
    Public Function CopiaTabella(psNomeTabella As String, psDBPartenza As String) As Boolean
        Dim mycommand As OleDb.OleDbCommand

        ' The table is dropped first because SELECT INTO creates the destination table and cannot
        ' target an existing one. A table not yet in the destination cannot be dropped, and the
        ' copy goes on; a failed copy is rolled back, logged and returns False.
        sSQL = "DROP TABLE " & psNomeTabella
        ' Each statement gets its own transaction, so a committed drop stays even if the following
        ' copy fails and is rolled back.
        TrDbTO = AdoDbTO.BeginTransaction(IsolationLevel.Chaos)
        ScriviLOG("DBAGG  - " & sSQL, LogMSG)
        Try
            mycommand = New OleDb.OleDbCommand
            mycommand.CommandText = sSQL
            mycommand.Connection = AdoDbTO
            mycommand.Transaction = TrDbTO
            mycommand.ExecuteNonQuery()
            TrDbTO.Commit()
            TrDbTO.Dispose()
        Catch ex As Exception
            TrDbTO.Rollback()
            ScriviLOG("DROP NON ESEGUITO: " & ex.Message, LogMSG)
        End Try
        ' Jet's IN clause reads the table of the same name from the source file; single quotes in
        ' the path are doubled so the path literal stays intact.
        sSQL = "SELECT * INTO " & psNomeTabella & " FROM  " & psNomeTabella & " IN '" & Replace(psDBPartenza, "'", "''") & "';"

        TrDbTO = AdoDbTO.BeginTransaction(IsolationLevel.Chaos)
        ScriviLOG("DBAGG  - " & sSQL, LogMSG)
        Try
            mycommand = New OleDb.OleDbCommand
            mycommand.CommandText = sSQL
            mycommand.Connection = AdoDbTO
            mycommand.Transaction = TrDbTO
            mycommand.ExecuteNonQuery()
            TrDbTO.Commit()
            TrDbTO.Dispose()
        Catch ex As Exception
            TrDbTO.Rollback()
            ScriviLOG("ERRORE COPIA " & psNomeTabella & ": " & ex.Message, LogMSG)
            Return False
        End Try

        ' Reached only when the SELECT INTO committed.
        CopiaTabella = True

    End Function
    Private Sub frmSyncrTab_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim sSource As String
        Dim sDest As String
        Dim i As Integer
        Dim sTAB As String
        bElabAuto = False
        If sGblCommarea = "AUTOMATICO" Then bElabAuto = True

        txtDbFROM.Text = gblPathIniDB & "CONTAB01.MDB"
        sSource = LeggiParametro("COPIADB", "PATH_DB_DEST")
        If sSource = "" Then ScriviParametro("COPIADB", "PATH_DB_DEST", sSource, "")

        sDest = LeggiParametro("COPIADB", "NOME_DB_DEST")
        If sDest = "" Then ScriviParametro("COPIADB", "NOME_DB_DEST", sDest, "")

        ' Folder and file name were saved separately by the copy button, so concatenating them
        ' rebuilds the full path.
        txtDbTO.Text = sSource & sDest

        'Leggo eventuali tabelle personalizzate
        ReDim vsNomeTab(-1)
        ' At most ten names are read, from TAB01 to TAB10; empty slots (left by a removal) are skipped.
        For i = 1 To 10
            sTAB = "TAB" & Format(i, "00")
            sDest = LeggiParametro("COPIADB", sTAB)
            If Trim(sDest) = "" Then
                Continue For
            Else
                ' Grows the array by one per name; after ReDim to -1 it starts empty with UBound
                ' -1.
                ReDim Preserve vsNomeTab(UBound(vsNomeTab) + 1)
                vsNomeTab(UBound(vsNomeTab)) = sDest
            End If
        Next i

        CaricaElenco()

        ' Load runs the copy itself in automatic mode and then closes the form without waiting for
        ' the user.
        If bElabAuto Then
            Button1_Click(sender, e)
            Me.Close()
        End If
    End Sub

    Private Sub cmdAggiungi_Click(sender As System.Object, e As System.EventArgs) Handles cmdAggiungi.Click
        Dim sTab As String
        Dim i As Integer
        Dim bTrovato As Boolean

        sTab = InputBox("Nome tabella", "Aggiunta nuova tabella")
        If sTab = "" Then Exit Sub

        bTrovato = False
        ' On the empty array UBound is -1, so the loop is skipped and the new name lands at index
        ' 0.
        For i = 0 To UBound(vsNomeTab)
            If vsNomeTab(i) = sTab Then
                bTrovato = True
                Exit For
            End If
        Next i
        If Not bTrovato Then
            i = UBound(vsNomeTab)
            ReDim Preserve vsNomeTab(i + 1)
            vsNomeTab(i + 1) = sTab
            CaricaElenco()
        Else
            MsgBox("Tabella " & sTab & " già presente in elenco")
        End If
    End Sub
    Public Sub CaricaElenco()
        Dim i As Integer
        Dim sTab As String

        'Svuoto elenco x aggiunta variabile
        ckList.Items.Clear()

        'Svuoto lo storico
        For i = 1 To 10
            ' All ten slots are blanked first so slots of removed names don't survive the rewrite
            ' below.
            sTab = "TAB" & Format(i, "00")
            If Trim(LeggiParametro("COPIADB", sTab)) <> "" Then
                ScriviParametro("COPIADB", sTab, "", "")
            End If
        Next i

        For i = 0 To UBound(vsNomeTab)
            If Trim(vsNomeTab(i)) <> "" Then
                ckList.Items.Add(vsNomeTab(i), True)
                ' Slot number follows array position, so a blanked entry leaves a gap that Load
                ' skips; an entry at index 10 or beyond goes to TAB11 or higher, which Load does
                ' not read.
                sTab = "TAB" & Format(i + 1, "00")
                ScriviParametro("COPIADB", sTab, vsNomeTab(i), "")
            End If
        Next i

    End Sub

    Private Sub cmdRimuovi_Click(sender As System.Object, e As System.EventArgs) Handles cmdRimuovi.Click
        Dim sTab As String
        Dim i As Integer
        Dim bTrovato As Boolean

        sTab = InputBox("Nome tabella da cancellare", "Cancellazione tabella")
        If sTab = "" Then Exit Sub

        bTrovato = False
        With Me
            For i = 0 To UBound(vsNomeTab)
                If vsNomeTab(i) = sTab Then
                    ' Every matching entry is blanked rather than removed, keeping positions;
                    ' CaricaElenco leaves blanks out of the checklist and the parameters.
                    vsNomeTab(i) = ""
                    bTrovato = True
                End If
            Next i
        End With
        If Not bTrovato Then
            MsgBox("Tabella " & sTab & " non esiste in elenco")
            Exit Sub
        End If
        ' Rebuilds the checklist and parameters; every remaining name comes back checked.
        CaricaElenco()
    End Sub
#End Region


End Class
