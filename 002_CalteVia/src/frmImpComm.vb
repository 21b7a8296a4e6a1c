' Lists work entries recorded against job orders in LAVORAZIONI_COMMESSE on database 5, lets the
' user tick them in a grid, and copies each ticked entry as a new line into COMMESSED on database
' 2. The refresh handler picks normal or light mode from gblIMPCOMMtipo and rebuilds dtImp. The
' import handler reads that table through the grid, writes to both databases, then calls the
' refresh again so imported entries drop out of the list. In normal mode imported entries are
' stamped with an import date and stay in the source table; in light mode they are deleted. A
' separate handler copies worker codes and names from ANAG_DIP on database 2 into DIPENDENTI on
' database 5. All queries share sSQL, dtAdo, dtAdo2 and iAdo, so lookups made inside a loop over
' dtAdo go through CreaRsAdo2 and dtAdo2.
Imports valvaNor

Public Class frmImpComm
    ''' <summary>
    ''' Grid source, rebuilt from scratch on every refresh. Import reads the tick from each grid row
    ''' and the data from the table row bound to it, so a sorted grid imports the rows ticked.
    ''' </summary>
    Dim dtImp As New DataTable("grid")
    ''' <summary>
    ''' True in light mode, set by the refresh handler before each reload. In light mode every entry
    ''' is listed, not only those without DATA_IMPORT, the work type is left blank, and import
    ''' deletes the source entries instead of stamping them.
    ''' </summary>
    Dim bLight As Boolean

    Private Sub frmImpComm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The grid is filled through the same handler as the refresh button, so nothing is shown
        ' unless gblIMPCOMMtipo names one of the two import modes.
        cmdAggiorna_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Reloads dtImp from LAVORAZIONI_COMMESSE ordered by year, job order and date. It looks up a
    ''' work-type description and a worker name with one extra query each per entry, and a missing
    ''' lookup leaves that text blank. Every tick is reset to False on each reload.
    ''' </summary>
    Public Sub LeggiDBImpComm()
        Dim m_ANNO As String
        Dim m_NRO_REG As Integer
        Dim m_DIPENDENTE As String
        Dim m_NOME_DIP As String
        Dim m_DATA_LAV As String
        Dim m_ORE_TOT As Decimal
        Dim m_TIPO_LAV As String
        Dim m_TIPO_LAV_DESCR As String


        ' Columns are dropped too, so repeated refreshes don't add the same columns again. The grid
        ' is unbound first: Mono's DataGridView would otherwise show one row too few. A sort
        ' made by a column header is dropped, since it refers to the columns being removed.
        dgImp.DataSource = Nothing
        dtImp.DefaultView.Sort = ""
        dtImp.Rows.Clear()
        dtImp.Columns.Clear()
        dtImp.Columns.Add("Sel", Type.GetType("System.Boolean"))
        dtImp.Columns.Add("Anno", Type.GetType("System.String"))
        dtImp.Columns.Add("Commessa", Type.GetType("System.Int16"))
        dtImp.Columns.Add("Tipo Lavoro", Type.GetType("System.String"))
        dtImp.Columns.Add("Descr Tipo Lav", Type.GetType("System.String"))

        dtImp.Columns.Add("Operatore", Type.GetType("System.String"))
        dtImp.Columns.Add("Nome Oper.", Type.GetType("System.String"))
        dtImp.Columns.Add("Data Lavoro", Type.GetType("System.String"))
        dtImp.Columns.Add("Ore Tot", Type.GetType("System.Decimal"))

        sSQL = "SELECT * FROM LAVORAZIONI_COMMESSE "
        ' Normal mode lists only entries not yet imported. Light mode lists them all, since its
        ' imported entries no longer exist.
        If Not bLight Then
            sSQL = sSQL & " WHERE DATA_IMPORT IS NULL "
        End If
        sSQL = sSQL & " ORDER BY ANNO, NRO_REG, DATA_LAV "
        CreaRsAdo(sSQL, 5, False)

        If dtAdo.Rows.Count = 0 Then
            ' With no entries a single placeholder row is shown. Its seven values fill the columns
            ' from Sel to Nome Oper., and Data Lavoro and Ore Tot stay null.
            dtImp.Rows.Add(False, "", 0, "", "", "", 0)
        Else
            iAdo = 0
            Do While iAdo < dtAdo.Rows.Count
                m_ANNO = DBT2T(dtAdo, iAdo, "ANNO")
                m_NRO_REG = CType(dbN2N(dtAdo, iAdo, "NRO_REG"), Integer)
                ' The work type and its description are read only in normal mode. In light mode
                ' both stay blank, which later widens the match used on import.
                If Not bLight Then
                    m_TIPO_LAV = DBT2T(dtAdo, iAdo, "TIPO_LAV")

                    m_TIPO_LAV_DESCR = ""
                    sSQL = "SELECT DESCRIZIONE FROM TAB_TIPO_INTERVENTO WHERE CODICE = " & T2DB(m_TIPO_LAV)
                    CreaRsAdo2(sSQL, 2)
                    If dtAdo2.Rows.Count > 0 Then m_TIPO_LAV_DESCR = DBT2T(dtAdo2, 0, "DESCRIZIONE")
                    dtAdo2.Dispose()
                Else
                    m_TIPO_LAV = ""
                    m_TIPO_LAV_DESCR = ""
                End If


                m_DIPENDENTE = DBT2T(dtAdo, iAdo, "DIPENDENTE")
                m_NOME_DIP = ""
                sSQL = "SELECT NOME FROM ANAG_DIP WHERE MATRICOLA = " & T2DB(m_DIPENDENTE)
                CreaRsAdo2(sSQL, 2)
                If dtAdo2.Rows.Count > 0 Then m_NOME_DIP = DBT2T(dtAdo2, 0, "NOME")
                dtAdo2.Dispose()

                m_DATA_LAV = DB2DATE(dtAdo, iAdo, "DATA_LAV")
                m_ORE_TOT = dbN2N(dtAdo, iAdo, "ORE_TOT")
                dtImp.Rows.Add(False, m_ANNO, m_NRO_REG, m_TIPO_LAV, m_TIPO_LAV_DESCR, m_DIPENDENTE, m_NOME_DIP, m_DATA_LAV, m_ORE_TOT)

                iAdo = iAdo + 1
            Loop
        End If

        dgImp.DataSource = dtImp
        dgImp.AutoResizeColumns()

    End Sub


    Private Sub cmdAggiorna_Click(sender As Object, e As EventArgs) Handles cmdAggiorna.Click
        ' Any other value of gblIMPCOMMtipo leaves the grid as it is.
        If gblIMPCOMMtipo = "DB_IMPORT_COMMESSE" Or gblIMPCOMMtipo = "DB_IMPORT_COMMESSE_LT" Then
            If gblIMPCOMMtipo = "DB_IMPORT_COMMESSE_LT" Then
                bLight = True
            Else
                bLight = False
            End If
            LeggiDBImpComm()
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub c_Import_Click(sender As Object, e As EventArgs) Handles c_Import.Click
        Dim m_ANNO As String
        Dim m_NRO_REG As Integer
        Dim m_NRIGA As Integer
        Dim m_ORDRE As Integer
        Dim m_IDRIGA As Integer
        Dim m_DIPENDENTE As String
        Dim m_NOME_DIP As String
        Dim m_UN_MIS As String
        Dim m_ORE_TOT As Decimal
        Dim m_DATA_LAV As String
        Dim m_TIPO_LAV As String
        Dim t As Integer
        Dim sDec As String
        Dim sData_Import As String

        For t = 0 To dtImp.Rows.Count - 1
            If dgImp.Rows(t).Cells("Sel").Value = True Then
                ' the data of grid row t, which after a sort by column header is not table row t
                Dim r As Integer = dtImp.Rows.IndexOf(CType(dgImp.Rows(t).DataBoundItem, DataRowView).Row)
                m_ANNO = DBT2T(dtImp, r, "Anno")
                m_NRO_REG = CInt(dbN2N(dtImp, r, "Commessa"))
                m_DIPENDENTE = DBT2T(dtImp, r, "Operatore")
                m_ORE_TOT = dbN2N(dtImp, r, "Ore Tot")
                m_DATA_LAV = DB2DATE(dtImp, r, "Data Lavoro")
                m_TIPO_LAV = DBT2T(dtImp, r, "Tipo Lavoro")

                ' The new line and ordering numbers are one past the current maxima for the job
                ' order. For example, a highest NRIGA of 7 and PRORDINAMENTO of 12 give 8 and 13.
                ' These maxima are read before the transactions start.
                sSQL = "SELECT MAX(NRIGA) AS MAXRIGA , MAX(PRORDINAMENTO) AS MAXORD FROM COMMESSED "
                sSQL = sSQL & "WHERE ANNO = " & T2DB(m_ANNO)
                sSQL = sSQL & "AND   NRO_REG = " & Str(m_NRO_REG)
                CreaRsAdo(sSQL, 2, False)
                If dtAdo.Rows.Count > 0 Then
                    m_NRIGA = CInt(dbN2N(dtAdo, 0, "MAXRIGA"))
                    m_ORDRE = CInt(dbN2N(dtAdo, 0, "MAXORD"))
                Else
                    m_NRIGA = 0
                    m_ORDRE = 0
                End If
                dtAdo.Dispose()


                sSQL = "SELECT NOME, UNITA_MIS FROM ANAG_DIP WHERE MATRICOLA = " & T2DB(m_DIPENDENTE)
                CreaRsAdo(sSQL, 2, False)
                If dtAdo.Rows.Count > 0 Then
                    m_NOME_DIP = DBT2T(dtAdo, 0, "NOME")
                    m_UN_MIS = DBT2T(dtAdo, 0, "UNITA_MIS")
                Else
                    m_NOME_DIP = ""
                    m_UN_MIS = ""
                End If
                dtAdo.Dispose()

                ' Each entry runs in its own pair of transactions on both databases, committed
                ' below, or rolled back if the entry fails. Entries imported before a failure stay
                ' committed.
                DbTrIni(2)
                DbTrIni(5)
                Try

                    m_NRIGA = m_NRIGA + 1
                    m_ORDRE = m_ORDRE + 1
                    ' IDRIGA comes from a separate counter, not from the job order's own line
                    ' numbers.
                    m_IDRIGA = CInt(IncrNumAdo("****IDRIGA"))

                    ' The worker code goes into ARTICOLO, and the hours go into QTA with the
                    ' worker's unit of measure. The worker name goes into DESCRI, and MARCA and
                    ' MAGAZ get fixed values.
                    sSQL = "INSERT INTO COMMESSED ( "
                    sSQL = sSQL & "ANNO, "
                    sSQL = sSQL & "NRO_REG, "
                    sSQL = sSQL & "NRIGA, "
                    sSQL = sSQL & "IDRIGA, "
                    sSQL = sSQL & "PRORDINAMENTO, "

                    sSQL = sSQL & "MARCA, "
                    sSQL = sSQL & "ARTICOLO, "
                    sSQL = sSQL & "MAGAZ, "
                    sSQL = sSQL & "UN_MIS, "
                    sSQL = sSQL & "QTA,  "
                    sSQL = sSQL & "DATA_LAV, "
                    sSQL = sSQL & "TIPO_INT, "
                    sSQL = sSQL & "DESCRI) "
                    sSQL = sSQL & "VALUES ( "
                    sSQL = sSQL & T2DB(m_ANNO) & " , "
                    sSQL = sSQL & Str(m_NRO_REG) & " , "
                    sSQL = sSQL & Str(m_NRIGA) & " , "
                    sSQL = sSQL & Str(m_IDRIGA) & " , "
                    sSQL = sSQL & Str(m_ORDRE) & " , "
                    sSQL = sSQL & T2DB("@@@") & " , "
                    sSQL = sSQL & T2DB(m_DIPENDENTE) & " , "
                    sSQL = sSQL & T2DB("00") & " , "
                    sSQL = sSQL & T2DB(m_UN_MIS) & " , "
                    ' ControllaDecimali gives the decimal setting that N2DB uses to write the
                    ' hours literal.
                    sDec = ControllaDecimali(m_ORE_TOT)
                    sSQL = sSQL & N2DB(m_ORE_TOT, sDec) & " , "
                    sSQL = sSQL & T2DB(m_DATA_LAV) & " , "
                    sSQL = sSQL & T2DB(m_TIPO_LAV) & " , "
                    sSQL = sSQL & T2DB(m_NOME_DIP) & " ) "
                    DbAgg(sSQL, 2)

                    ' An entry is matched by year, job order, date and worker, and in normal mode by
                    ' its work type too. In light mode the work type is blank, so every entry sharing
                    ' the other four values is deleted together.
                    If bLight Then
                        sSQL = "DELETE FROM LAVORAZIONI_COMMESSE "
                        ' The year is matched as a number and the date as a #MM/dd/yyyy# literal,
                        ' month first. CDate reads the grid's date text under the current culture.
                        ' A blank or non-numeric year fails at CInt, and the catch below then
                        ' rolls back the insert.
                        sSQL = sSQL & " WHERE ANNO = " & Str(CInt(m_ANNO))
                        sSQL = sSQL & " AND   NRO_REG = " & Str(m_NRO_REG)
                        sSQL = sSQL & " AND   DATA_LAV = #" & Format(CDate(m_DATA_LAV), "MM/dd/yyyy") & "#"
                        sSQL = sSQL & " AND   DIPENDENTE = " & T2DB(m_DIPENDENTE)
                        DbAgg(sSQL, 5)
                    Else
                        ' The import date is stored as dd/MM/yyyy text.
                        sData_Import = Format(Now, "dd/MM/yyyy")
                        sSQL = "UPDATE LAVORAZIONI_COMMESSE "
                        sSQL = sSQL & " SET DATA_IMPORT = " & T2DB(sData_Import)
                        sSQL = sSQL & " WHERE ANNO = " & Str(CInt(m_ANNO))
                        sSQL = sSQL & " AND   NRO_REG = " & Str(m_NRO_REG)
                        sSQL = sSQL & " AND   DATA_LAV = #" & Format(CDate(m_DATA_LAV), "MM/dd/yyyy") & "#"
                        sSQL = sSQL & " AND   DIPENDENTE = " & T2DB(m_DIPENDENTE)
                        ' A blank work type drops this condition, so the stamp then covers every
                        ' matching entry regardless of type.
                        If m_TIPO_LAV <> "" Then sSQL = sSQL & " AND   TIPO_LAV = " & T2DB(m_TIPO_LAV)
                        DbAgg(sSQL, 5)
                    End If



                    DbTrCommit(2)
                    DbTrCommit(5)
                Catch ex As Exception
                    ' nothing of a failed entry stays pending: both transactions are rolled back
                    DbTrRollback(2)
                    DbTrRollback(5)
                    ' Rethrowing ends the loop. Later ticked entries are not imported, and the
                    ' closing message and the refresh are skipped.
                    Throw
                End Try

            End If
        Next

        MsgBox("Importazione in commessa terminato ")
        ' Reloading drops imported entries from the list in both modes and clears every tick.
        cmdAggiorna_Click(sender, e)

    End Sub

    Private Sub cmdSel_Click(sender As Object, e As EventArgs) Handles cmdSel.Click
        Dim r As Integer
        For r = 0 To dtImp.Rows.Count - 1
            ' Ticks are set on the table rows, so the result is the same whatever the grid's sort
            ' order.
            dtImp.Rows(r)("Sel") = True
        Next
        dgImp.Refresh()

    End Sub


    ''' <summary>
    ''' Clears every tick on the table rows, the mirror of cmdSel_Click.
    ''' </summary>
    Private Sub cmdDesel_Click(sender As Object, e As EventArgs) Handles cmdDesel.Click
        Dim r As Integer
        For r = 0 To dtImp.Rows.Count - 1
            dtImp.Rows(r)("Sel") = False
        Next
        dgImp.Refresh()

    End Sub


    ''' <summary>
    ''' Upserts every ANAG_DIP worker from database 2 into DIPENDENTI on database 5, matched by
    ''' worker code. The name of an existing worker is overwritten. All writes run inside one
    ''' transaction that is committed after the last worker. Workers found only in DIPENDENTI are
    ''' left untouched.
    ''' </summary>
    Private Sub cmdSincrDip_Click(sender As Object, e As EventArgs) Handles cmdSincrDip.Click
        Dim sDip As String
        Dim sNome As String

        DbTrIni(5)

        sSQL = "SELECT MATRICOLA, NOME FROM ANAG_DIP "
        CreaRsAdo(sSQL, 2, False)
        If dtAdo.Rows.Count > 0 Then
            iAdo = 0
            Do While iAdo < dtAdo.Rows.Count
                sDip = DBT2T(dtAdo, iAdo, "MATRICOLA")
                sNome = DBT2T(dtAdo, iAdo, "NOME")

                sSQL = "SELECT * FROM DIPENDENTI "
                sSQL = sSQL & " WHERE DIPENDENTE = " & T2DB(sDip)
                ' Each worker takes one existence query on database 5, followed by either an
                ' UPDATE or an INSERT.
                CreaRsAdo2(sSQL, 5)
                If dtAdo2.Rows.Count > 0 Then
                    sSQL = "UPDATE DIPENDENTI SET NOME = " & T2DB(sNome) & " WHERE DIPENDENTE = " & T2DB(sDip)
                    DbAgg(sSQL, 5)
                Else
                    sSQL = "INSERT INTO DIPENDENTI (DIPENDENTE, NOME) VALUES ( " & T2DB(sDip) & " , " & T2DB(sNome) & " ) "
                    DbAgg(sSQL, 5)

                End If

                iAdo = iAdo + 1
            Loop
        End If

        DbTrCommit(5)

        MsgBox("Sincronizzazione tabella Operatori terminata")

    End Sub
End Class
