Imports System.Data.OleDb
Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing.Printing

Public Module Globale
    '   ******************************************************************************************************************************
    '   funzioni e strutture predefinite
    Public sGblArguments As String() ' array con i parametri d'avvio
    Public GblFileINIdaparametro As String

    '   ******************************************************************************************************************************
    '   variabili globali per query a database mdb o SqlServer
    Public AdoServizi As OleDbConnection
    Public AdoContabil As OleDbConnection
    Public AdoOrdini As OleDbConnection
    Public AdoMetel As OleDbConnection
    Public AdoEXT As OleDbConnection
    '
    Public TrServizi As OleDbTransaction
    Public TrContabil As OleDbTransaction
    Public TrOrdini As OleDbTransaction
    Public TrMetel As OleDbTransaction
    Public TrEXT As OleDbTransaction
    '
    Public oledbCmd As OleDbCommand
    Public DR1 As OleDbDataReader
    '
    Public rsAdo As New DataSet(), dtAdo As New DataTable
    Public rsAdo2 As New DataSet(), dtAdo2 As New DataTable
    Public rsAdo3 As New DataSet(), dtAdo3 As New DataTable
    Public rsAdo80 As New DataSet(), dtAdo80 As New DataTable
    Public rsAdo81 As New DataSet(), dtAdo81 As New DataTable
    Public rsAdo99 As New DataSet(), dtAdo99 As New DataTable
    Public rsAdoNUM As New DataSet(), dtAdoNUM As New DataTable
    Public rsAdoTAB As New DataSet(), dtAdoTAB As New DataTable
    Public iAdo, iAdo2, iAdo3, iAdo99, iAdoTAB As Integer
    Public SQL, sSQL, sSQLpass As String, sGblSQL As String
    Public SqlStep As String,
           SqlCode As Integer,
           SqlNumErr As Integer,
           SqlDesErr As String
    Public NR1, NR2 As Integer  'contatori
    '
    Public V1_listcampi(), V1_listchr(), V1_listdes() As String
    '
    Public gblMetelIntegrato As String
    Public gblConnectDB, gblConnectDBmet, gblConnectDBlanguage As String
    '
    ' nome dell'applicazione, del path e dei file inizializzazione + path
    Public gblAppPath, gblPathIniImage As String
    Public gblPathIniDB, gblPathIniDBmet, gblNomeIniDBmet As String  '
    Public gblPathIniLOG As String
    Public gblPathIniDOC As String

    Public gblPathIniCONS As String   ' report da file di tipo *.rpt
    Public gblPathIniRPT_Pers As String    '   report da file di tipo *.csr personalizzati per azienda
    Public gblPathIniRPT_New As String    '   report da file di tipo *.csr che sostituiscono quelli standard
    Public gblIMPCOMMtipo, gblIMPCOMMnomeDB, gblIMPCOMMtipoDB, gblIMPCOMMpathDB As String
    Public gblEXTtipo, gblEXTnomeDB, gblEXTtipoDB, gblEXTpathDB, gblEXTServerDb As String
    Public gblEXTPwdCyptDb, gblEXTPwdb As String
    Public gblPathOrdOut As String
    Public gblPathOrdSt As String
    Public gblUtenteAdmin As String


    ' path e  nome dei file ini utilizzati
    Public GblFileINI As String
    '   ******************************************************************************************************************************
    '   gestione del file log
    Public sGblFileLOG As String
    Public sGblLivelloLog As String
    Public sGblPrefissoFileLog As String
    Public sGblPrefissoFileLog2 As String

    '   usato per LIVELLO
    Public Const LogSYS As String = "1"
    Public Const LogERR As String = "2"
    Public Const LogDB As String = "3"
    Public Const LogMSG As String = "4"
    Public sGblSocieta, sGblRagSoc1Societa, sGblRagSoc2Societa, sGblPivaSocieta, sGblCfisSocieta, sGblAnnoEsercizio As String
    'codice standard per iva impostato dall'utente nella scheda dati
    Public sGblCodIva As String
    Public sGblDesCodIva As String
    Public sGblBanca As String
    Public sGblDesBanca As String
    Public sGblLiquIva As String
    Public bGblNumeraz, bGblRegIva As Boolean
    Public sGblMagazzino As String

    Public sGblAttiv As String
    Public nGblAgente As Integer
    Public sGblCommarea As String 'buffer passato da una form all'altra da inserire nel campo tag
    Public sGblPassDati As String
    '   ******************************************************************************************************************************
    '   le funzioni Get e Write di un file ini (GetPrivateProfileString & co.) sono nel modulo ProfiloIni
    '   ******************************************************************************************************************************
    '   variabili di impostazione azienda
    Public sGblChrLike As String
    Public sGblChrLikeST As String
    Public sGblTipoAcc As String    ' V se va a fare una visualizzazione in Dtg e V e si va a fare una modifica su dtg 
    Public sgblUltimoUtente As String
    Public sgblUtente As String     'identificativo dell'utente loggato nel software
    'Impostazione inizializzazione
    Public sgblBloccaSFTP As String    ' se vale S i pulsanti non vengono visualizzati 
    Public gblMarcaSel As String
    Public gblDescMarcaSel As String
    'Modificato il 20160513
    Public sGblTipoEmail As String
    Public sGblPathThunderbird As String
    '       ******************************************************************************************************************************
    'PROGRAMMA PNTABELLE
    Public gblColorERR_B, gblColorERR_F As Color
    Public gblColorEDIT_B, gblColorEDIT_F As Color
    Public gblColorPROT_B, gblColorPROT_F As Color
    Public gblClienteSel As StrCliente
    '   ******************************************************************************************************************************
    '   Gestione dei Report agganciati a Crystal
    Public RPT As RptT
    Public sGblPathUser As String
    Public sGblPathUserTMP As String
    Public sGblFilePdfCreato As String
    Public sGblFilePdfCreatoCompl As String

    'creo una structure
    '                   StRpt(posizione).StatRpt = 0   posizione 0 report non abilitato sul software
    '                   StRpt(posizione).ClassRpt = "" class del report (quello del design mode)
    '                   StRpt(posizione).NomeRpt = ""  nome del report (quello del design mode)
    '                   StRpt(posizione).DescRpt = ""  descrizione del report tipo "ORDINE ANTEPRIMA" vedi VBRP_descrizioni
    '                   StRpt(posizione).TipoDbRpt = "" database da utilizzare "1" servizio "2" contabile

    '       ******************************************************************************************************************************
    '   struttura per i parametri exe di crystal
    Structure RptT
        Dim ReportFileName As String
        Dim WindowTitle As String
        Dim NomeFilePDF As String
        Dim SelectionFormula As String
        Dim WindowParentHandle As Long
        Dim Destination As Byte
        Dim Formulas() As String
        Dim CopiesToPrinter As Integer
        Dim StrConness As String
        Dim DataSource As DataSet
    End Structure
    Public StRpt() As Reports
    '       ******************************************************************************************************************************
    Structure Reports
        Dim StatRpt As Byte     '0 = void 1 = active
        Dim ClassRpt As String
        Dim NomeRpt As String
        Dim DescRpt As String
        Dim TipoDbRpt As String
    End Structure
    Public vettRpt() As Reports
    '10/02/2016
    Structure StrCliente
        Dim Cliente As Integer
        Dim RagSoc1 As String
        Dim RagSoc2 As String
        Dim PartIva As String
        Dim CodFisc As String
        Dim CodUnivoco As String
        Dim PEC As String
        Dim CondPag As String
    End Structure
    '10/02/2016
    ' Restituisce True se il setup è andato a buon fine
    Public Function spMain(pStartupPath As String, pExecutablePath As String, Optional pNomeApp As String = "") As Boolean
        Dim strSeparator(2) As Char
        strSeparator(0) = "#"
        strSeparator(1) = " "
        ' *********************** Gestione Path file INI passato nella linea comando ****************************
        ' Se non c'è il parametro  passato nella linea comando, facendo la Split(Microsoft.VisualBasic.Command, "-").Length e' 0

        Dim CommandSenzaDiez As String = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Command)

        GblFileINIdaparametro = "N"

        'All'interno di sGblArguments cnscont.exe  parametro1  parametro 2
        ' In base all'amount si splitata
        '' se mette un marcatore diventano 3
        '' se manda un'applicazione qualsiasi senza parametri e il nome del file il vettore e' 1
        sGblArguments = CommandSenzaDiez.Split(strSeparator)

        Dim i As Integer
        Dim arr As String()
        Dim count As Integer
        ' 
        If sGblArguments.Count > 1 Then
            For i = 0 To sGblArguments.Count - 2
                If Microsoft.VisualBasic.Trim(sGblArguments(i)) = "" Then
                    sGblArguments(i) = sGblArguments(i + 1)
                    sGblArguments(i + 1) = ""
                End If
            Next
            ReDim Preserve sGblArguments(sGblArguments.Count - 1)
        End If
        ' Primo passaggio reimposto a blanco le variabili vuote e le sposto a destra
        ' Trasferisco il file di ini compreso il path alla prima posizione


        If sGblArguments.Count > 0 Then
            If InStr(UCase(sGblArguments(0)), ".INI") > 0 Then
                GblFileINI = sGblArguments(0)

                GblFileINIdaparametro = "S"
                For i = 0 To sGblArguments.Count - 2
                    sGblArguments(i) = sGblArguments(i + 1)
                    sGblArguments(i + 1) = ""
                Next

                ReDim Preserve sGblArguments(sGblArguments.Count - 2)
            Else
            End If
        End If

        ' Secondo passaggio controllo per actiavcode e estrazzione

        For i = 0 To sGblArguments.Count - 1
            sGblArguments(i) = Replace(sGblArguments(i), "#", "")
        Next

        count = 0
        ReDim arr(-1)

        For i = 0 To sGblArguments.Count - 1
            If Microsoft.VisualBasic.Trim(sGblArguments(i)) <> "" Then
                ReDim Preserve arr(count)
                arr(count) = sGblArguments(i)
                count += 1
            End If
        Next
        ReDim sGblArguments(-1)
        sGblArguments = arr
        ' ******************** Eliminazzione delle doppie quotes dai paths
        GblFileINI = Replace(GblFileINI, Chr(34), "")
        If GblFileINI = "" Then
            GblFileINI = Environ("USERPROFILE") & "\cont.ini"
        End If

        '' se non lo trova nel path voluto prima dell'ini lo cerca nella USERPROFILE e subito dopo in C:\ 
        If Dir(GblFileINI, FileAttribute.Normal) = "" Then
            ' se non c'è metto nel user profile in locale spostati sul client
            GblFileINI = Environ("USERPROFILE") & "\cont.ini"

            If Dir(GblFileINI, FileAttribute.Normal) = "" Then
                ' se non c'è metto su C:\ locale dell'applicazione*
                GblFileINI = "c:\cont.ini"

                If Dir(GblFileINI, FileAttribute.Normal) = "" Then
                    GblFileINI = pStartupPath & "\cont.ini"
                    If Dir(GblFileINI, FileAttribute.Normal) = "" Then
                        MsgBox("Impossibile trovare il file di configurazione", MsgBoxStyle.Exclamation, "ATTENZIONE")
                        spMain = False
                        Exit Function
                    End If
                End If
            End If
        End If

        ' inizializzo le variabili globali
        gblAppPath = pStartupPath
        gblConnectDB = GetMyIni("MAIN", "TIPODB")
        gblPathIniDB = GetMyIni("MAIN", "PATHDB")
        gblPathIniLOG = Environ("USERPROFILE") & "\SpLOG\"
        WriMyIni("MAIN", "PATHLOG", gblPathIniLOG)
        Dim gblPathIniLOGpers = GetMyIni("MAIN", "PATHLOGPERS")
        If gblPathIniLOGpers = "" Then
            gblPathIniLOGpers = gblPathIniLOG
            WriMyIni("MAIN", "PATHLOGPERS", gblPathIniLOGpers)
        End If
        If gblPathIniLOGpers <> gblPathIniLOG Then
            gblPathIniLOG = gblPathIniLOGpers
        End If
        sGblLivelloLog = GetMyIni("MAIN", "LIVELLO_LOG")
        gblPathIniDOC = GetMyIni("MAIN", "PATHDOCUMENTI")    ' path documenti e allegati
        gblPathIniImage = GetMyIni("MAIN", "PATHIMAGE")

        gblPathOrdOut = GetMyIni("MAIN", "PATHORDOUT")    ' path documenti di acquisiz. ordini esterni
        gblPathOrdSt = GetMyIni("MAIN", "PATHORDST")    ' path documenti di Backup ordini esterni
        If gblPathOrdSt = "" Then
            gblPathOrdSt = pExecutablePath & "\ORDST\"
        End If

        If pNomeApp.Trim() <> "" Then
            ScriviLOG("INIZIO " + pNomeApp, LogMSG)
        Else
            ScriviLOG("INIZIO ", LogMSG)
        End If


        gblUtenteAdmin = GetMyIni("MAIN", "UT_ADMIN")
        sGblSocieta = GetMyIni("MAIN", "SOCIETA")
        ApriAdocontabil(pNomeApp)


        ' apro il database delle commesse se esiste
        If Dir(gblPathIniDB & "ORDINI.MDB", FileAttribute.Normal) <> "" Then
            ApriAdoOrdini()
        End If

        ApriAdoServizi()

        'se non è  attivato metel non apro adodbmetel
        gblMetelIntegrato = GetMyIni("METEL", "INTEGRATO")
        gblMetelIntegrato = UCase(gblMetelIntegrato)
        If gblMetelIntegrato = "S" Or gblMetelIntegrato = "SI" Then
            gblConnectDBmet = GetMyIni("METEL", "TIPODB")
            gblPathIniDBmet = GetMyIni("METEL", "PATHDB")
            gblNomeIniDBmet = GetMyIni("METEL", "DB")
            ApriAdoMetel()
        End If

        ' ckeck e apertura data base import
        gblIMPCOMMtipo = GetMyIni("IMP_COMMESSE", "TIPO_IMPORT")
        ' default del tipo import = DB_IMPORT_COMMESSE
        If gblIMPCOMMtipo = "" Then
            gblIMPCOMMtipo = "DB_IMPORT_COMMESSE"
            WriMyIni("IMP_COMMESSE", "TIPO_IMPORT", gblIMPCOMMtipo)
        End If
        gblIMPCOMMnomeDB = GetMyIni("IMP_COMMESSE", "NOME_DB")
        ' imposto il nome di default come nulla, per evidenziare il problema durante l'uso dle SP
        If gblIMPCOMMnomeDB = "" Then
            gblIMPCOMMnomeDB = " "
            WriMyIni("IMP_COMMESSE", "NOME_DB", gblIMPCOMMnomeDB)
        End If
        '
        gblIMPCOMMtipoDB = GetMyIni("IMP_COMMESSE", "TIPO_DB")
        If gblIMPCOMMtipoDB = "" Then
            gblIMPCOMMtipoDB = gblConnectDB
            WriMyIni("IMP_COMMESSE", "TIPO_DB", gblIMPCOMMtipoDB)
        End If
        gblIMPCOMMpathDB = GetMyIni("IMP_COMMESSE", "PATH_DB")
        If gblIMPCOMMpathDB = "" Then
            gblIMPCOMMpathDB = gblPathIniDB
            WriMyIni("IMP_COMMESSE", "PATH_DB", gblIMPCOMMpathDB)
        End If

        gblIMPCOMMpathDB = Microsoft.VisualBasic.Trim(gblIMPCOMMpathDB)
        gblIMPCOMMnomeDB = Microsoft.VisualBasic.Trim(gblIMPCOMMnomeDB)

        If gblIMPCOMMpathDB <> "" And gblIMPCOMMnomeDB <> "" Then
            gblIMPCOMMpathDB = Microsoft.VisualBasic.Trim(gblIMPCOMMpathDB)
            If Microsoft.VisualBasic.Right(gblIMPCOMMpathDB, 1) <> "\" Then
                gblIMPCOMMpathDB = gblIMPCOMMpathDB + "\"
            End If
            ApriAdoext(gblIMPCOMMpathDB + gblIMPCOMMnomeDB, gblIMPCOMMtipoDB)
        End If

        ' inizialize the global variables for processing characters in query like statements
        sGblChrLike = "%"
        sGblChrLikeST = "*"

        '       ******************************************************************************************************************************
        'definisco le variabili con i dati della societ
        'senza questa routine al primo avvio del programma va in errore in quanto non e' possibile controllare i record
        Dim sCodice As String = ""
        sSQL = "SELECT * From DATIBASE WHERE SOCIETA = " & T2DB(sGblSocieta)
        CreaRsAdo(sSQL, 1)
        If dtAdo.Rows.Count > 0 Then
            sGblCodIva = DBT2T(dtAdo, 0, "PERCIVA")
            sGblBanca = DBT2T(dtAdo, 0, "BANCA")
            sGblLiquIva = DBT2T(dtAdo, 0, "LIQUIVA")
            bGblNumeraz = DB2B(dtAdo, 0, "NUMERAZ")
            bGblRegIva = DB2B(dtAdo, 0, "REGIVA")
            sGblMagazzino = DBT2T(dtAdo, 0, "MAGAZZINO")
            sCodice = DBT2T(dtAdo, 0, "CODICE")

            If Microsoft.VisualBasic.Trim(sCodice) = "278061" Or Microsoft.VisualBasic.Trim(sCodice) = "664090" Then

                sGblAttiv = ""
            Else
                sGblAttiv = "LT"
            End If
        End If
        dtAdo.Dispose()
        '       ******************************************************************************************************************************
        'leggo la descrizione della banca
        If sGblBanca <> "" Then
            sSQL = "SELECT DESCRIZIONE FROM TAB_BAN_PAG WHERE CODICE = " & T2DB(sGblBanca)
            CreaRsAdo(sSQL, 2)
            If dtAdo.Rows.Count > 0 Then
                sGblDesBanca = DBT2T(dtAdo, 0, "DESCRIZIONE")
            Else
                sGblDesBanca = ""
            End If
            dtAdo.Dispose()
        Else
            sGblDesBanca = ""
        End If

        '       ******************************************************************************************************************************
        'leggo la descrizione del codice iva
        If sGblCodIva = "" Then
            sGblDesCodIva = ""
        Else
            sSQL = "SELECT DESCRIZIONE FROM TAB_PERIVA WHERE CODICE = " & T2DB(sGblCodIva)
            CreaRsAdo(sSQL, 1)
            If dtAdo.Rows.Count > 0 Then
                sGblDesCodIva = DBT2T(dtAdo, 0, "DESCRIZIONE")
            Else
                sGblDesCodIva = ""
            End If
            dtAdo.Dispose()
        End If

        '       ******************************************************************************************************************************
        'definisco le variabili con i dati della societ
        'senza questa routine al primo avvio del programma va in errore in quanto non e' possibile controllare i record
        sSQL = "SELECT * From SOCIETA WHERE SOCIETA = " & T2DB(sGblSocieta)
        CreaRsAdo(sSQL, 1)
        If dtAdo.Rows.Count > 0 Then
            sGblRagSoc1Societa = DBT2T(dtAdo, 0, "RAG_SOC1")
            sGblRagSoc2Societa = DBT2T(dtAdo, 0, "RAG_SOC2")
        End If
        dtAdo.Dispose()

        '       ******************************************************************************************************************************
        'inizializzo i colori per le form
        gblColorEDIT_B = Color.White
        gblColorEDIT_F = Color.Black
        gblColorPROT_B = Color.LightGray
        gblColorPROT_F = Color.Black
        gblColorERR_B = Color.Red
        gblColorERR_F = Color.Black
        '       ******************************************************************************************************************************

        spMain = True
    End Function

    '       ******************************************************************************************************************************
    '       dichiarazione dei connection string per il database access 97, 2000 e SQLSERVER effettuata dentro una funzione richimabile 
    Public Sub ApriAdocontabil(Optional pNomeApp = "")
        ' apro il database di contabilit
        Dim vNomeApp As Boolean = (Dir(gblPathIniDB + "CONTAB01LT.MDB", FileAttribute.Normal) <> "" And UCase(pNomeApp) = "SPMOBCONT")
        If (vNomeApp) Then
            ScriviLOG("APERTURA DATABASE :  " + gblPathIniDB + "CONTAB01LT.MTB", LogMSG)
            AdoContabil = New OleDb.OleDbConnection(DBStrConnect("CONTAB01LT.MDB"))
        Else
            ScriviLOG("APERTURA DATABASE :  " + gblPathIniDB + "CONTAB01.MDB", LogMSG)
            AdoContabil = New OleDb.OleDbConnection(DBStrConnect("CONTAB01.MDB"))
        End If

        AdoContabil.Open()

    End Sub
    '       ******************************************************************************************************************************
    'Chiusura dell'applicazione
    Public Sub ChiudiAdocontabil()
        AdoContabil.Close()
        AdoContabil.Dispose()
    End Sub
    '       ******************************************************************************************************************************
    Public Sub ApriAdoOrdini()
        ' apro il database delle commesse
        ScriviLOG("APERTURA DATABASE :  " + gblPathIniDB + "ORDINI.MDB", LogMSG)
        AdoOrdini = New OleDb.OleDbConnection(DBStrConnect("ORDINI.MDB"))

        AdoOrdini.Open()
    End Sub
    '       ******************************************************************************************************************************
    'Chiusura dell'applicazione
    Public Sub ChiudiAdoOrdini()
        AdoOrdini.Close()
        AdoOrdini.Dispose()
    End Sub
    '       ******************************************************************************************************************************
    Public Sub ApriAdoServizi()
        ScriviLOG("APERTURA DATABASE :  " + gblPathIniDB + "SERVIZI.MDB", LogMSG)
        AdoServizi = New OleDb.OleDbConnection(DBStrConnect("SERVIZI.MDB"))
        AdoServizi.Open()
    End Sub
    '       ******************************************************************************************************************************
    'Chiusura dell'applicazione
    Public Sub ChiudiAdoServizi()
        AdoServizi.Close()
        AdoServizi.Dispose()
    End Sub
    '       ******************************************************************************************************************************
    Public Sub ApriAdoMetel()
        ' apro il database Metel
        ScriviLOG("APERTURA DATABASE :  " + gblPathIniDBmet + gblNomeIniDBmet, LogMSG)
        AdoMetel = New OleDb.OleDbConnection(DBStrConnectMet(gblNomeIniDBmet))
        AdoMetel.Open()
    End Sub

    '       ******************************************************************************************************************************
    'Chiusura dell'applicazione
    Public Sub ChiudiAdoMetel()
        AdoMetel.Close()
        AdoMetel.Dispose()
    End Sub
    '       ******************************************************************************************************************************
    Public Sub ApriAdoext(pNomeDb As String, pTipoDb As String)
        ScriviLOG("APERTURA DATABASE :  " + pNomeDb, LogMSG)
        AdoEXT = New OleDb.OleDbConnection(DBStrConnectExt(pNomeDb, pTipoDb))
        AdoEXT.Open()
    End Sub

    ' Funzione per ritornare la stringa di connessione corrispondente alla mdb passato come parametro
    Public Function DBStrConnect(ConnDbName As String) As String
        If gblConnectDB = "ACCESS" Then
            DBStrConnect = "Provider=Microsoft.Jet.OLEDB.3.51;Persist Security Info=False;Data Source=" & gblPathIniDB & ConnDbName
        ElseIf gblConnectDB = "ACCESS2000" Then
            DBStrConnect = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & gblPathIniDB & ConnDbName
        ElseIf gblConnectDB = "ACCESS2007" Then
            DBStrConnect = "Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & gblPathIniDB & ConnDbName
        ElseIf UCase(gblConnectDB) = "SQL" Or UCase(gblConnectDB) = "SQLSERVER" Or UCase(gblConnectDB) = "SQLXP" Or UCase(gblConnectDB) = "SQLSERVERXP" Then
            DBStrConnect = ""
        End If
    End Function
    '       ******************************************************************************************************************************
    'Funzione per ritornare la stringa di connessione corrispondente alla mdb passato come parametro secondo lo schema di Metel
    Public Function DBStrConnectMet(ConnDbName As String) As String
        If gblConnectDBmet = "ACCESS" Then
            DBStrConnectMet = "Provider=Microsoft.Jet.OLEDB.3.51;Persist Security Info=False;Data Source=" & gblPathIniDBmet & ConnDbName
        ElseIf gblConnectDBmet = "ACCESS2000" Then
            DBStrConnectMet = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & gblPathIniDBmet & ConnDbName
        ElseIf gblConnectDBmet = "ACCESS2007" Then
            DBStrConnectMet = "Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & gblPathIniDBmet & ConnDbName
        ElseIf UCase(gblConnectDBmet) = "SQL" Or UCase(gblConnectDBmet) = "SQLSERVER" Or UCase(gblConnectDBmet) = "SQLXP" Or UCase(gblConnectDBmet) = "SQLSERVERXP" Then
            DBStrConnectMet = ""
        End If
    End Function
    '       ******************************************************************************************************************************
    'Funzione per ritornare la stringa di connessione corrispondente al database esterno passato come parametro
    Public Function DBStrConnectExt(ConnDbName As String, ConnDbTipo As String, Optional ConnDbServer As String = "") As String
        If ConnDbTipo = "ACCESS" Then
            DBStrConnectExt = "Provider=Microsoft.Jet.OLEDB.3.51;Persist Security Info=False;Data Source=" & ConnDbName
        ElseIf ConnDbTipo = "ACCESS2000" Then
            DBStrConnectExt = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & ConnDbName
        ElseIf ConnDbTipo = "ACCESS2007" Then
            DBStrConnectExt = "Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & ConnDbName
        ElseIf ConnDbTipo = "SQL" Or ConnDbTipo = "SQLSERVER" Then
            DBStrConnectExt = ""
        ElseIf ConnDbTipo = "SQLXP" Or ConnDbTipo = "SQLSERVEREXPRESS" Then
            DBStrConnectExt = "Provider = SQLOLEDB;Data Source=" & ConnDbServer & ";Initial Catalog=" & ConnDbName & ";Integrated Security=SSPI;"
        Else
            DBStrConnectExt = ""
        End If
    End Function
    '       ******************************************************************************************************************************
    Public Function ControllaDecimali(VL_impo As Decimal) As String
        Dim indice As Integer
        Dim ContaDec As Integer
        Dim contaPunto As Byte
        Dim VL_imposta As String

        VL_imposta = Microsoft.VisualBasic.Trim(Str(VL_impo))
        If Len(VL_imposta) < 1 Then
            ControllaDecimali = "0"
            Exit Function
        End If

        ContaDec = 0
        For indice = 1 To Len(VL_imposta)
            If Mid(VL_imposta, indice, 1) = "." Then
                If contaPunto <> 0 Then
                    ControllaDecimali = "0"
                    Exit Function
                End If
                contaPunto = 1
            Else
                If contaPunto = 1 Then
                    ContaDec = ContaDec + 1
                End If
            End If
        Next
        If ContaDec > 10 Then
            ContaDec = 3
        End If
        ControllaDecimali = CStr(ContaDec)

    End Function

    Public Function ControllaDecimali(SL_impo As String) As String
        Dim indice As Integer
        Dim ContaDec As Integer
        Dim contaPunto As Byte
        Dim VL_imposta As String

        VL_imposta = Microsoft.VisualBasic.Trim(SL_impo)
        If Len(VL_imposta) < 1 Then
            ControllaDecimali = "0"
            Exit Function
        End If

        ContaDec = 0

        For indice = 1 To Len(VL_imposta)
            If Mid(VL_imposta, indice, 1) = "." Or Mid(VL_imposta, indice, 1) = "," Then

                If contaPunto <> 0 Then
                    ControllaDecimali = "0"
                    Exit Function
                End If
                contaPunto = 1
            Else
                If contaPunto = 1 Then
                    ContaDec = ContaDec + 1
                End If
            End If
        Next
        If ContaDec > 10 Then
            ContaDec = 3
        End If
        ControllaDecimali = CStr(ContaDec)
    End Function
    '       ******************************************************************************************************************************
    '       apre un DataReeder
    '    pTpTabella --> codice tipo database (1 = servizi, 2 = codabil)
    Public Sub OpenDR1(ByVal pStmt As String, ByVal pTipoDB As Byte)
        Try
            If pTipoDB = 1 Then
                oledbCmd = New OleDbCommand(pStmt, AdoServizi)
            ElseIf pTipoDB = 2 Then
                oledbCmd = New OleDbCommand(pStmt, AdoContabil)
            ElseIf pTipoDB = 3 Then
                oledbCmd = New OleDbCommand(pStmt, AdoOrdini)
            End If

            DR1 = oledbCmd.ExecuteReader()
            oledbCmd.Dispose()
        Catch ex As Exception
            MsgBox("Can not open connection ! ")
        End Try
    End Sub

    '       ******************************************************************************************************************************
    Public Function SQLSTR(ByVal pStr As String) As String
        Return Chr(34) & pStr.Trim() & Chr(34)
    End Function
    'legge parametri del file ini
    Public Function GetMyIni(ByVal section As String, ByVal key As String) As String
        Dim strBuffer As String
        strBuffer = Space(255)
        Dim lngCount As Long
        Dim answer As String
        answer = "NotFound"
        lngCount = GetPrivateProfileString(section, key, answer, strBuffer, Len(strBuffer) + 1, GblFileINI)
        If Left(strBuffer, lngCount) = "NotFound" Then
            GetMyIni = ""
        Else
            GetMyIni = Left(strBuffer, lngCount)
        End If
    End Function
    '
    Public Sub WriMyIni(ByVal sezione As String, ByVal Chiave As String, ByVal strImpo As String)
        WritePrivateProfileString(sezione, Chiave, strImpo, GblFileINI)
    End Sub
    '       ******************************************************************************************************************************
    'nuova per rendere uniformi TUTTE le procedure
    '       converte un numero in stringa nel formato 22.222.222.2223 offerto dalla funzione FORMAT()
    '       N2T significa numero - testo
    '       il secondo parametro indica il numer dei decimali da impostare
    '       è semrpe preferibile usare questa funzione piuttosto che la funzione N2DB
    '       nel caso in cui si abbia un recordset aperto e un DBGrid impostato
    '       solo per la visualizzazione di totali compresi i decimali e simili
    Public Function N2TP(ByVal npImpo As Decimal, ByVal spDec As String) As String
        ' spDec che specifica il numero dei decimali 
        If npImpo = 0 Then
            N2TP = ""
        Else
            Select Case spDec
                Case "0" : N2TP = Format(npImpo, "###,###,###")
                Case "1" : N2TP = Format(npImpo, "###,###,##0.0")
                Case "2" : N2TP = Format(npImpo, "###,###,##0.00")
                Case "3" : N2TP = Format(npImpo, "###,###,##0.000")
                Case "4" : N2TP = Format(npImpo, "###,###,##0.0000")
                Case "5" : N2TP = Format(npImpo, "###,###,##0.00000")
                Case Else : N2TP = Format(npImpo, "###,###,###")
            End Select
        End If
    End Function
    'converte un numero in stringa nel formato 22222222223 offerto dalla funzione FORMAT()
    '       N2T significa numero - testo
    '       il secondo parametro indica il numer dei decimali da impostare
    '       è semrpe preferibile usare questa funzione piuttosto che la funzione N2DB
    '       nel caso in cui si abbia un recordset aperto e un DBGrid impostato
    '       solo per la visualizzazione di totali compresi i decimali e simili
    Public Function N2T(ByVal npImpo As Decimal, ByVal spDec As String) As String
        ' spDec che specifica il numero dei decimali 
        If npImpo = 0 Then
            N2T = ""
        Else
            Select Case spDec
                Case "0" : N2T = Format(npImpo, "#########")
                Case "1" : N2T = Format(npImpo, "########0.0")
                Case "2" : N2T = Format(npImpo, "########0.00")
                Case "3" : N2T = Format(npImpo, "########0.000")
                Case "4" : N2T = Format(npImpo, "########0.0000")
                Case "5" : N2T = Format(npImpo, "########0.00000")
                Case Else : N2T = Format(npImpo, "#########")
            End Select
        End If
    End Function
    '       ******************************************************************************************************************************
    '       converte una data in stringa formato dd/mm/yyyy
    '       DT2T significa data - testo
    Public Function DT2T(ByVal dtDate As Date) As String
        If dtDate = Nothing Then
            DT2T = ""
            Exit Function
        End If
        DT2T = Format(dtDate, "dd/MM/yyyy")
    End Function
    '       ******************************************************************************************************************************
    '       converte una data in stringa formato dd/mm/yyyy  hh:mm:ss
    '       DTTIME2T significa data - testo 
    Public Function DTTIME2T(ByVal dtDate As Date) As String
        If dtDate = Nothing Then
            DTTIME2T = ""
            Exit Function
        End If
        DTTIME2T = Format(dtDate, "dd/MM/yyyy HH:mm:ss")
    End Function

    '       ******************************************************************************************************************************
    '       converte una stringa in un numero
    '       T2N significa testo - numero
    Public Function TP2N(ByVal spTesto As String, ByVal npDec As String) As Decimal
        Dim npContaDecimali As Decimal
        If spTesto Is Nothing Then
            TP2N = 0
            Exit Function
        End If
        TP2N = 0
        npContaDecimali = 0

        spTesto = spTesto.Replace(".", "")
        TP2N = Val(virgola(spTesto))

        '        esempio di un numero di due decimali decimali su db
        Select Case npDec
            Case "0" : TP2N = Val(Format(TP2N, "############"))
            Case "1" : TP2N = Val(virgola(Format(TP2N, "############.0")))
            Case "2" : TP2N = Val(virgola(Format(TP2N, "############.00")))
            Case "3" : TP2N = Val(virgola(Format(TP2N, "############.000")))
            Case "4" : TP2N = Val(virgola(Format(TP2N, "############.0000")))
            Case "5" : TP2N = Val(virgola(Format(TP2N, "############.00000")))
            Case "6" : TP2N = Val(virgola(Format(TP2N, "############.000000")))
            Case "7" : TP2N = Val(virgola(Format(TP2N, "############.0000000")))
            Case "8" : TP2N = Val(virgola(Format(TP2N, "############.00000000")))
            Case Else : TP2N = Val(Format(TP2N, "############"))
        End Select

    End Function
    '       ******************************************************************************************************************************
    '       converte un numero con sue decimali in un testo da inserire un campo di un database
    '       N2DB significa numero - data base
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    '       mantiene Il numero di decimali aggiungendo lo zero anche se all'ultima cifra decimale anche se e' uno zero
    '       NON USARE MAI N2DB QUANDO SI LAVORA A VIDEO IN QUANTO CAMBIA IL TIPO DELL'IMPORTO
    '       SEMPRE PER VEDERE I SOLI DATI USARE UNA VARIABILE STRINGA  IE n2T(...
    Public Function N2DB(ByVal numero As Decimal, ByVal nDec As String) As String
        '       solo queste cifre per evitare arrotondamenti

        Select Case nDec
            Case "0" : N2DB = Format(numero, "###########0")
            Case "1" : N2DB = virgola(Format(numero, "###########0.0"))
            Case "2" : N2DB = virgola(Format(numero, "###########0.00"))
            Case "3" : N2DB = virgola(Format(numero, "###########0.000"))
            Case "4" : N2DB = virgola(Format(numero, "###########0.0000"))
            Case "5" : N2DB = virgola(Format(numero, "###########0.00000"))
            Case "6" : N2DB = virgola(Format(numero, "###########0.000000"))
            Case "7" : N2DB = virgola(Format(numero, "###########0.0000000"))
            Case "8" : N2DB = virgola(Format(numero, "###########0.00000000"))
            Case Else : N2DB = Format(numero, "###########0")
        End Select

    End Function

    '       ******************************************************************************************************************************
    '       attenzione solo per formato italiano
    '       non gestisce il caso di decimali
    Public Function N2DB(ByVal numero As Integer, ByVal nDec As String) As String
        '       solo queste cifre per evitare arrotondamenti

        Select Case nDec
            Case "0" : N2DB = Format(numero, "###########0")
            Case "1" : N2DB = virgola(Format(numero, "###########0.0"))
            Case "2" : N2DB = virgola(Format(numero, "###########0.00"))
            Case "3" : N2DB = virgola(Format(numero, "###########0.000"))
            Case "4" : N2DB = virgola(Format(numero, "###########0.0000"))
            Case "5" : N2DB = virgola(Format(numero, "###########0.00000"))
            Case "6" : N2DB = virgola(Format(numero, "###########0.000000"))
            Case "7" : N2DB = virgola(Format(numero, "###########0.0000000"))
            Case "8" : N2DB = virgola(Format(numero, "###########0.00000000"))
            Case Else : N2DB = Format(numero, "###########0")
        End Select

    End Function

    '       ******************************************************************************************************************************
    '       non gestisce il caso di decimali
    Public Function N2DB(ByVal numero As Long, ByVal nDec As String) As String
        '       solo queste cifre per evitare arrotondamenti

        Select Case nDec
            Case "0" : N2DB = Format(numero, "###########0")
            Case "1" : N2DB = virgola(Format(numero, "###########0.0"))
            Case "2" : N2DB = virgola(Format(numero, "###########0.00"))
            Case "3" : N2DB = virgola(Format(numero, "###########0.000"))
            Case "4" : N2DB = virgola(Format(numero, "###########0.0000"))
            Case "5" : N2DB = virgola(Format(numero, "###########0.00000"))
            Case "6" : N2DB = virgola(Format(numero, "###########0.000000"))
            Case "7" : N2DB = virgola(Format(numero, "###########0.0000000"))
            Case "8" : N2DB = virgola(Format(numero, "###########0.00000000"))
            Case Else : N2DB = Format(numero, "###########0")
        End Select

    End Function
    '       ******************************************************************************************************************************
    '       converte una stringa di date in formato normale DataBase: DD/MM/YYYY in una stringa di tipo USa da inserire in un campo datetime
    '       D2DB significa data - data base
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function D2DB(ByVal spTesto As String) As String
        Dim dtData As Date
        ScriviLOG("Conv. stringa in data: " & spTesto, LogMSG)
        If spTesto = "" Then
            D2DB = "null"
            Exit Function
        End If
        'here we try to convert tha date to check if there " 00:00:00" appended

        Try
            dtData = DateTime.Parse(spTesto)
            ScriviLOG("Conv. ok", LogMSG)
            spTesto = ""
        Catch ex As Exception
            ' If the parse fails, you get it right there.
            ' You do not have to wait until an error happens somewhere down the line.
            ScriviLOG("Conv. ko - forza la sola data", LogMSG)
            spTesto = Mid(spTesto, 1, 10)

        End Try

        If spTesto <> "" Then
            Try
                dtData = DateTime.Parse(spTesto)
                ScriviLOG("Conv2. ok", LogMSG)
            Catch ex As Exception
                ScriviLOG("Conv. ko - forza la sola data", LogMSG)
                D2DB = "null"
                Exit Function
            End Try
        End If

        If gblConnectDB = "SQL" Or UCase(gblConnectDB) = "SQLXP" Then
            If UCase(gblConnectDBlanguage) = "ITALIAN" Then
                D2DB = Chr(34) & Format(dtData, "dd/MM/yyyy") & Chr(34)
            Else
                D2DB = Chr(34) & Microsoft.VisualBasic.Trim(Str(dtData.Year)) & "/" & Microsoft.VisualBasic.Trim(Str(dtData.Month)) & "/" & Microsoft.VisualBasic.Trim(Str(dtData.Day)) & Chr(34)

            End If
        Else
            D2DB = Chr(34) & dtData.ToShortDateString & " " & dtData.ToShortTimeString & Chr(34)
        End If

    End Function
    '       ******************************************************************************************************************************
    '       testo cercato con LIKE nel filtro di un DataView (RowFilter): apici raddoppiati, *, %, [ e ]
    '       tra parentesi quadre, così si cercano come testo (l'arte -> l''arte, 50% -> 50[%])
    Public Function T2Filtro(ByVal Testo As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(If(Testo, "").Replace("'", "''"), "[\[\]*%]", "[$0]")
    End Function
    '       ******************************************************************************************************************************
    '       converte una stringa con un eventuale apice in maniera da poterla inserire in un campo varchar
    '       T2DB significa testo - data base
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function T2DB(ByVal Testo As String) As String
        Dim indice As Integer
        Dim tipoDb As String
        Dim stringaconv As String
        tipoDb = gblConnectDB
        stringaconv = ""

        ' DR 19/01/2010  se prima veniva effettuato un Replace, dopo averlo fatto veniva un errore nell'aggiornamento del record in SQL
        If UCase(tipoDb) = "SQL" Or UCase(tipoDb) = "SQLXP" Then
            For indice = 1 To Len(Testo)
                If Mid(Testo, indice, 1) = "'" Then
                    stringaconv = stringaconv & "''"
                Else
                    stringaconv = stringaconv & Mid(Testo, indice, 1)
                End If
            Next
            T2DB = "'" & stringaconv & "'"

        Else
            ' modifica applicata per risolvere il problema delle virgolette quando vengono inserite delle stringhe nel database contenenti questi caratteri . 
            For indice = 1 To Len(Testo)
                If Mid(Testo, indice, 1) = Chr(34) Then
                    stringaconv = stringaconv & "'"
                Else
                    stringaconv = stringaconv & Mid(Testo, indice, 1)
                End If
            Next
            T2DB = Chr(34) & stringaconv & Chr(34)
        End If

    End Function

    '       ******************************************************************************************************************************
    '       converte una stringa con un eventuale apice in maniera da poterla inserire in un campo varchar
    '       T2DB significa testo - data base
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function T2DB(ByVal Testo As String, Optional ByVal TipoDB As Byte = 0) As String
        Dim indice As Integer
        Dim tipoDbstr As String
        Dim stringaconv As String
        '       il tipo di db deve essere char e non Byte
        If TipoDB = 5 Then
            tipoDbstr = UCase(gblEXTtipoDB)
        Else
            tipoDbstr = gblConnectDB
        End If

        stringaconv = ""

        ' DR 19/01/2010  se prima veniva effettuato un Replace, dopo averlo fatto veniva un errore nell'aggiornamento del record in SQL
        If UCase(tipoDbstr) = "SQL" Or UCase(tipoDbstr) = "SQLXP" Then
            For indice = 1 To Len(Testo)
                If Mid(Testo, indice, 1) = "'" Then
                    stringaconv = stringaconv & "''"
                Else
                    stringaconv = stringaconv & Mid(Testo, indice, 1)
                End If
            Next
            T2DB = "'" & stringaconv & "'"

        Else
            ' modifica applicata per risolvere il problema delle virgolette quando vengono inserite delle stringhe nel database contenenti questi caratteri . 
            For indice = 1 To Len(Testo)
                If Mid(Testo, indice, 1) = Chr(34) Then
                    stringaconv = stringaconv & "'"
                Else
                    stringaconv = stringaconv & Mid(Testo, indice, 1)
                End If
            Next
            T2DB = Chr(34) & stringaconv & Chr(34)
        End If

    End Function

    '       ******************************************************************************************************************************
    '       converte l'input di una data in una data sotto forma di stringa
    '       T2DATE   significa  testo - data
    '       nel caso si lavori nei file report *.rpt per utilizzare una variabile selection formula
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function T2DATE(ByVal spDataIn As String) As String
        If IsDate(spDataIn) Then
            T2DATE = Format(CDate(spDataIn), "dd/MM/yyyy")
        Else
            T2DATE = ""
        End If
    End Function

    '       ******************************************************************************************************************************
    '       converte l'input di una data ora in una data sotto forma di stringa
    '       T2DATETIME   significa  testo - data
    '       nel caso si lavori nei file report *.rpt per utilizzare una variabile selection formula
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function T2DATETIME(ByVal spDataIn As String) As String
        If IsDate(spDataIn) Then
            T2DATETIME = Format(CDate(spDataIn), "dd/MM/yyyy HH:mm:ss")
        Else
            T2DATETIME = ""
        End If
    End Function


    '       ******************************************************************************************************************************
    '       Assegna il valore corretto, 1 o 0(per true o false) a seconda del tipo di database
    '       B2DB significa boolean to data base
    '       funziona bene solo se si utilizza il Database SQLSERVER,. ACCESS
    Public Function B2DB(ByVal Numero As Integer) As String
        Dim tipoDb As String
        tipoDb = gblConnectDB
        If UCase(tipoDb) <> "SQL" Or UCase(tipoDb) = "SQLXP" Then
            B2DB = Str(Numero)
        Else
            Numero = Numero * -1
            B2DB = Str(Numero)
        End If
    End Function

    '       ******************************************************************************************************************************
    Public Function B2DB(ByVal Bool As Boolean) As String
        Dim tipoDb As String
        tipoDb = gblConnectDB
        If UCase(tipoDb) <> "SQL" Or UCase(tipoDb) = "SQLXP" Then
            If Bool = True Then
                B2DB = "1"
            Else
                B2DB = "0"
            End If
        Else
            If Bool = True Then
                B2DB = "-1"
            Else
                B2DB = "0"
            End If
        End If
    End Function
    '   ******************************************************************************************************************************'
    '   01/03/2001
    Public Function Arr(ByVal NUM As Decimal, ByVal CifreArr As String, ByVal Tipo_0_5_9 As String) As Decimal
        Dim valInt, valRidotto, valIntTmp, resto As Decimal

        If NUM = 0 Then
            Arr = 0
            Exit Function
        End If
        If Tipo_0_5_9 = "0" Or Tipo_0_5_9 = "9" Then '    N>9,001 per eccesso ,N<9,001 per difetto
            Select Case CifreArr
                Case "0" : valInt = Val(virgola(Format(NUM, "############.0")))
                Case "1" : valInt = Val(virgola(Format(NUM, "############.00")))
                Case "2" : valInt = Val(virgola(Format(NUM, "############.000")))
                Case "3" : valInt = Val(virgola(Format(NUM, "############.0000")))
                Case "4" : valInt = Val(virgola(Format(NUM, "############.00000")))
                Case "5" : valInt = Val(virgola(Format(NUM, "############.000000")))
                Case "6" : valInt = Val(virgola(Format(NUM, "############.0000000")))
                Case "7" : valInt = Val(virgola(Format(NUM, "############.00000000")))
                Case "8" : valInt = Val(virgola(Format(NUM, "############.000000000")))
                Case "9" : valInt = Val(virgola(Format(NUM, "############.0000000000")))
                Case Else : valInt = Val(virgola(Format(NUM, "############.0")))
            End Select

            If Tipo_0_5_9 = "9" Then
                Select Case CifreArr
                    '        N=9,001-9,051 per eccesso,N=9,05-9,09 per difetto
                    Case "0" : valInt = valInt + 0.49
                        '        arrotondare all'unità più prossima
                        valIntTmp = Val(Format(valInt, "############"))
                    Case "1" : valInt = valInt + 0.049
                        '         arrotondare al gruppo di decine più prossimo
                        valIntTmp = Val(virgola(Format(valInt, "############.0")))
                    Case "2" : valInt = valInt + 0.0049
                        '         arrotondare al gruppo di centinaia più prossimo
                        valIntTmp = Val(virgola(Format(valInt, "############.00")))
                    Case "3" : valInt = valInt + 0.00049
                        '         arrotondare al gruppo di migliaia più prossimo
                        valIntTmp = Val(virgola(Format(valInt, "############.000")))
                    Case "4" : valInt = valInt + 0.000049
                        valIntTmp = Val(virgola(Format(valInt, "############.0000")))
                    Case "5" : valInt = valInt + 0.0000049
                        valIntTmp = Val(virgola(Format(valInt, "############.00000")))
                    Case "6" : valInt = valInt + 0.00000049
                        valIntTmp = Val(virgola(Format(valInt, "############.000000")))
                    Case "7" : valInt = valInt + 0.000000049
                        valIntTmp = Val(virgola(Format(valInt, "############.0000000")))
                    Case "8" : valInt = valInt + 0.0000000049
                        valIntTmp = Val(virgola(Format(valInt, "############.00000000")))
                    Case "9" : valInt = valInt + 0.00000000049
                        valIntTmp = Val(virgola(Format(valInt, "############.000000000")))
                    Case Else : valInt = valInt + 0.49
                        valIntTmp = Val(Format(valInt, "############"))
                End Select

                ' nel caso ci stessero degli decimali
            ElseIf Len(Trim(Str(valInt))) > 1 Then
                valIntTmp = CDbl(Microsoft.VisualBasic.Left(Trim(Format(valInt, "##############.##########")), Len(Trim(Str(valInt))) - 1))
            Else
                valIntTmp = valInt
            End If
        End If

        If Tipo_0_5_9 = "5" Then
            Select Case CifreArr
                Case "0" : valIntTmp = Val(Format(NUM, "############"))
                Case "1" : valIntTmp = Val(virgola(Format(NUM, "############.0")))
                Case "2" : valIntTmp = Val(virgola(Format(NUM, "############.00")))
                Case "3" : valIntTmp = Val(virgola(Format(NUM, "############.000")))
                Case "4" : valIntTmp = Val(virgola(Format(NUM, "############.0000")))
                Case "5" : valIntTmp = Val(virgola(Format(NUM, "############.00000")))
                Case "6" : valIntTmp = Val(virgola(Format(NUM, "############.000000")))
                Case "7" : valIntTmp = Val(virgola(Format(NUM, "############.0000000")))
                Case "8" : valIntTmp = Val(virgola(Format(NUM, "############.00000000")))
                Case "9" : valIntTmp = Val(virgola(Format(NUM, "############.000000000")))
                Case Else : valIntTmp = Val(Format(NUM, "############"))
            End Select
        End If
        Arr = valIntTmp
    End Function

    '       ******************************************************************************************************************************
    'In questa procedura vado ad aggiungere il punto per distinguere i decimali in quanto indipendentemente dalla localizzazione del 
    'il PC vado a leggere il valore impostato sul database che  
    Public Function virgola(ByVal Testo_N As String) As String
        virgola = ""
        If Testo_N <> "" Then
            virgola = Testo_N.Replace(",", ".")
        Else
            virgola = "0"
        End If

    End Function

    '       ******************************************************************************************************************************
    '       apre un Data set e un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdo ed il Data Table dtAdo
    Public Sub CreaRsAdo(ByVal PSql As String, ByVal pTipoDB As Byte)
        CreaRsAdo(PSql, pTipoDB, False)
    End Sub
    '       pValori: valori dei parametri posizionali (?) dell'SQL, nell'ordine
    Public Sub CreaRsAdo(ByVal PSql As String, ByVal pTipoDB As Byte, ByVal pContinua As Boolean, ByVal ParamArray pValori() As Object)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql
            For Each oValore As Object In pValori
                comand.Parameters.AddWithValue("?", oValore)
            Next

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"

                End If
            ElseIf pTipoDB = 5 Then
                comand.Connection = AdoEXT
                If TrEXT IsNot Nothing Then
                    comand.Transaction = TrEXT
                    DbDesc = DbDesc & " TREXT"

                End If
            End If
            rsAdo.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            rsAdo.Clear()
            If rsAdo.Tables.Count > 0 Then
                Dim dtTable As String = rsAdo.Tables(0).TableName
                rsAdo.Tables.Remove(dtTable)
            End If
            rsAdo.Tables.Add("mytable")
            adapter.Fill(rsAdo, "mytable")
            dtAdo = rsAdo.Tables("mytable")

        Catch oleErr As OleDbException
            ScriviLOG("EXCEPTION " & oleErr.ErrorCode, LogMSG)
            If oleErr.ErrorCode = -2147217865 Then
                ScriviLOG("EXCEPTION " & oleErr.Message, LogMSG)
                If pContinua Then
                    ScriviLOG("EXCEPTION ELABORAZIONE CONTINUA", LogMSG)
                    SqlCode = -900
                Else
                    ScriviLOG("EXCEPTION ELABORAZIONE INTERROTTA", LogMSG)
                    Throw oleErr
                End If
            Else
                ScriviLOG("EXCEPTION ELABORAZIONE INTERROTTA", LogMSG)
                Throw oleErr
            End If
        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            ScriviLOG("EXCEPTION ELABORAZIONE INTERROTTA", LogMSG)
            Throw myerror
        End Try
    End Sub

    '       ******************************************************************************************************************************
    '       apre un Data set e un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdo2 ed il Data Table dtAdo2
    Public Sub CreaRsAdo2(ByVal PSql As String, ByVal pTipoDB As Byte)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"

                End If
            ElseIf pTipoDB = 5 Then
                comand.Connection = AdoEXT
                If TrEXT IsNot Nothing Then
                    comand.Transaction = TrEXT
                    DbDesc = DbDesc & " TREXT"

                End If
            End If
            rsAdo2.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            rsAdo2.Clear()
            If rsAdo2.Tables.Count > 0 Then
                Dim dtTable As String = rsAdo2.Tables(0).TableName
                rsAdo2.Tables.Remove(dtTable)
            End If
            rsAdo2.Tables.Add("mytable")
            adapter.Fill(rsAdo2, "mytable")
            dtAdo2 = rsAdo2.Tables("mytable")

        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            Throw myerror
        End Try
    End Sub


    '       ******************************************************************************************************************************
    '       apre un Data set e un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdo3 ed il Data Table dtAdo3
    Public Sub CreaRsAdo3(ByVal PSql As String, ByVal pTipoDB As Byte)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"
                End If
            ElseIf pTipoDB = 5 Then
                comand.Connection = AdoEXT
                If TrEXT IsNot Nothing Then
                    comand.Transaction = TrEXT
                    DbDesc = DbDesc & " TREXT"
                End If
            End If
            rsAdo3.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            rsAdo3.Clear()
            If rsAdo3.Tables.Count > 0 Then
                Dim dtTable As String = rsAdo3.Tables(0).TableName
                rsAdo3.Tables.Remove(dtTable)
            End If
            rsAdo3.Tables.Add("mytable")
            adapter.Fill(rsAdo3, "mytable")
            dtAdo3 = rsAdo3.Tables("mytable")

        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            Throw myerror
        End Try
    End Sub

    '       ******************************************************************************************************************************
    '       apre un Data set ed un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdo99 ed il Data Table dtAdo99
    Public Sub CreaRsAdo99(ByVal PSql As String, ByVal pTipoDB As Byte)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"
                End If
            ElseIf pTipoDB = 5 Then
                comand.Connection = AdoEXT
                If TrEXT IsNot Nothing Then
                    comand.Transaction = TrEXT
                    DbDesc = DbDesc & " TREXT"
                End If
            End If
            rsAdo99.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            adapter.Fill(rsAdo99, "mytable")
            dtAdo99 = rsAdo99.Tables("mytable")
        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            Throw myerror
        End Try
    End Sub
    '       ******************************************************************************************************************************
    '       apre un Data set ed un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdoNUM ed il Data Table dtAdoNUM
    Public Sub CreaRsAdoNUM(ByVal PSql As String, ByVal pTipoDB As Byte)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"
                End If

            End If
            rsAdoNUM.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            rsAdoNUM.Clear()
            If rsAdoNUM.Tables.Count > 0 Then
                Dim dtTable As String = rsAdoNUM.Tables(0).TableName
                rsAdoNUM.Tables.Remove(dtTable)
            End If
            rsAdoNUM.Tables.Add("mytable")
            adapter.Fill(rsAdoNUM, "mytable")
            dtAdoNUM = rsAdoNUM.Tables("mytable")

        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            Throw myerror
        End Try
    End Sub


    '       ******************************************************************************************************************************
    '       apre un Data set ed un Data Table indipendente dalla connessione utilizzata
    '       Il Data set rsAdoTAB ed il Data Table dtAdoTAB
    Public Sub CreaRsAdoTAB(ByVal PSql As String, ByVal pTipoDB As Byte)
        Dim DbDesc = "DBSEL"
        Try
            Dim comand As New OleDb.OleDbCommand()
            Dim adapter As New OleDb.OleDbDataAdapter()

            comand.CommandText = PSql

            '   l'istruzione sotto vale 1 -> AdoServizi   2 -> AdoContabil e cosi via.....
            If pTipoDB = 1 Then
                comand.Connection = AdoServizi
                If TrServizi IsNot Nothing Then
                    comand.Transaction = TrServizi
                    DbDesc = DbDesc & " TRSERVIZI"
                End If
            ElseIf pTipoDB = 2 Then
                comand.Connection = AdoContabil
                If TrContabil IsNot Nothing Then
                    comand.Transaction = TrContabil
                    DbDesc = DbDesc & " TRCONTABIL"

                End If
            ElseIf pTipoDB = 3 Then
                comand.Connection = AdoOrdini
                If TrOrdini IsNot Nothing Then
                    comand.Transaction = TrOrdini
                    DbDesc = DbDesc & " TRORDINI"
                End If
            ElseIf pTipoDB = 4 Then
                comand.Connection = AdoMetel
                If TrMetel IsNot Nothing Then
                    comand.Transaction = TrMetel
                    DbDesc = DbDesc & " TRMETEL"
                End If

            End If
            rsAdoTAB.Clear()
            ScriviLOG(DbDesc & " - " & PSql, LogMSG)
            adapter.SelectCommand = comand
            rsAdoTAB.Clear()
            If rsAdoTAB.Tables.Count > 0 Then
                Dim dtTable As String = rsAdoTAB.Tables(0).TableName
                rsAdoTAB.Tables.Remove(dtTable)
            End If
            rsAdoTAB.Tables.Add("mytable")
            adapter.Fill(rsAdoTAB, "mytable")
            dtAdoTAB = rsAdoTAB.Tables("mytable")
        Catch myerror As Exception
            ScriviLOG(myerror.Message, LogMSG)
            Throw myerror
        End Try
    End Sub
    '       ******************************************************************************************************************************
    Public Function GetData(psSql As String, psTipoDB As Byte) As DataView
        Dim ds As New DataSet()
        Dim dv As DataView
        'Declare an OleDataAdapater
        Try
            Dim comm As New OleDb.OleDbCommand()
            Dim ad As New OleDb.OleDbDataAdapter()
            comm.CommandText = psSql
            'Associate a connecytion
            If psTipoDB = 1 Then
                comm.Connection = AdoServizi
            ElseIf psTipoDB = 2 Then
                comm.Connection = AdoContabil
            ElseIf psTipoDB = 3 Then
                comm.Connection = AdoOrdini
            ElseIf psTipoDB = 4 Then
                comm.Connection = AdoMetel
            ElseIf psTipoDB = 5 Then
                comm.Connection = AdoEXT
            End If
            'Apply the command to the adapter
            ad.SelectCommand = comm
            'Fill the dataset
            ad.Fill(ds)
            'Set the default view
            dv = ds.Tables(0).DefaultView
        Catch myerror As Exception
            Throw myerror
        End Try
        Return dv

    End Function

    '       ******************************************************************************************************************************
    ' inizio e fine congiunti delle transazioni per un Data Base
    Public Sub dDbTrIni(ByVal pTipoDB As Byte)

        If pTipoDB = 1 Then
            TrServizi = AdoServizi.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil = AdoContabil.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini = AdoOrdini.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel = AdoMetel.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT = AdoEXT.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    Public Sub dDbTrCommit(ByVal pTipoDB As Byte)
        If pTipoDB = 1 Then
            TrServizi.Commit()
            TrServizi.Dispose()
            ScriviLOG("Commit Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil.Commit()
            TrContabil.Dispose()
            ScriviLOG("Commit Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini.Commit()
            TrOrdini.Dispose()
            ScriviLOG("Commit Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel.Commit()
            TrMetel.Dispose()
            ScriviLOG("Commit Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT.Commit()
            TrEXT.Dispose()
            ScriviLOG("Commit Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    Public Sub dDbTrRollback(ByVal pTipoDB As Byte)
        If pTipoDB = 1 Then
            TrServizi.Rollback()
            TrServizi.Dispose()
            ScriviLOG("Rollback Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil.Rollback()
            TrContabil.Dispose()
            ScriviLOG("Rollback Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini.Rollback()
            TrOrdini.Dispose()
            ScriviLOG("Rollback Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel.Rollback()
            TrMetel.Dispose()
            ScriviLOG("Rollback Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT.Rollback()
            TrEXT.Dispose()
            ScriviLOG("Rollback Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    ' modo standard di eseguire una transazione tramite commit e rollback
    Public Sub DbTrIni(ByVal pTipoDB As Byte)

        If pTipoDB = 1 Then
            TrServizi = AdoServizi.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil = AdoContabil.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini = AdoOrdini.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel = AdoMetel.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT = AdoEXT.BeginTransaction(IsolationLevel.Chaos)
            ScriviLOG("Inizio Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    Public Sub DbTrCommit(ByVal pTipoDB As Byte)
        If pTipoDB = 1 Then
            TrServizi.Commit()
            TrServizi.Dispose()
            ScriviLOG("Commit Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil.Commit()
            TrContabil.Dispose()
            ScriviLOG("Commit Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini.Commit()
            TrOrdini.Dispose()
            ScriviLOG("Commit Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel.Commit()
            TrMetel.Dispose()
            ScriviLOG("Commit Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT.Commit()
            TrEXT.Dispose()
            ScriviLOG("Commit Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    Public Sub DbTrRollback(ByVal pTipoDB As Byte)
        If pTipoDB = 1 Then
            TrServizi.Rollback()
            TrServizi.Dispose()
            ScriviLOG("Rollback Transazione: TrServizi", LogDB)
        ElseIf pTipoDB = 2 Then
            TrContabil.Rollback()
            TrContabil.Dispose()
            ScriviLOG("Rollback Transazione: TrContabil", LogDB)
        ElseIf pTipoDB = 3 Then
            TrOrdini.Rollback()
            TrOrdini.Dispose()
            ScriviLOG("Rollback Transazione: TrOrdini", LogDB)
        ElseIf pTipoDB = 4 Then
            TrMetel.Rollback()
            TrMetel.Dispose()
            ScriviLOG("Rollback Transazione: TrMetel", LogDB)
        ElseIf pTipoDB = 5 Then
            TrEXT.Rollback()
            TrEXT.Dispose()
            ScriviLOG("Rollback Transazione: TrEXT", LogDB)
        End If
    End Sub
    '       ******************************************************************************************************************************
    ' esegue un update o una insert
    Public Sub DbAgg(ByVal sqlstmt As String, ByVal pTipoDB As Byte)
        SqlCode = 0
        SqlNumErr = 0
        SqlDesErr = ""

        If UCase(gblConnectDB) = "SQL" Or UCase(gblConnectDB) = "SQLXP" Then
            ControllaStmt(sqlstmt)
        End If
        ScriviLOG("DBAGG  - " & sqlstmt, LogMSG)
        Try
            Dim comando As New OleDb.OleDbCommand()
            comando.CommandText = sqlstmt

            If pTipoDB = 1 Then
                comando.Connection = AdoServizi
                comando.Transaction = TrServizi
            ElseIf pTipoDB = 2 Then
                comando.Connection = AdoContabil
                comando.Transaction = TrContabil
            ElseIf pTipoDB = 3 Then
                comando.Connection = AdoOrdini
                comando.Transaction = TrOrdini
            ElseIf pTipoDB = 4 Then
                comando.Connection = AdoMetel
                comando.Transaction = TrMetel
            ElseIf pTipoDB = 5 Then
                comando.Connection = AdoEXT
                comando.Transaction = TrEXT
            End If

            comando.ExecuteNonQuery()
        Catch myerror As Exception
            SqlDesErr = myerror.Message
            SqlCode = -100
            ScriviLOG(SqlDesErr, LogERR)

        End Try

    End Sub
    '       ******************************************************************************************************************************
    ' tratta le stringhe like in modo da essere compatibile con il database utilizzato (SQLSERVER, ACCESS)
    Public Sub ControllaStmt(ByRef sql As String)

        Dim sstmtconv As String
        Dim indice As Long
        Dim Tipo As Byte
        Dim apice As String
        Dim FlagVirgolette As Byte
        sstmtconv = ""
        Tipo = 0
        'Tipo var alfabetiche
        apice = " "
        'carattere che ha aperto le vitgolette
        For indice = 1 To Len(sql)
            If UCase(Mid(sql, indice, 6)) = "INSERT" Or UCase(Mid(sql, indice, 6)) = "UPDATE" Then
            End If
            ' modifica 23/03/2010 modificata in caso di apice all'interno della stringa
            If Mid(sql, indice, 1) = Chr(34) Or Mid(sql, indice, 1) = Chr(39) Then
                If apice <= " " Then
                    apice = Mid(sql, indice, 1)
                    If Mid(sql, indice, 1) = Chr(34) Then
                        sstmtconv = sstmtconv + Chr(39)
                    Else
                        sstmtconv = sstmtconv + Mid(sql, indice, 1)
                    End If
                ElseIf apice = Mid(sql, indice, 1) Then
                    apice = " "
                    If Mid(sql, indice, 1) = Chr(34) Then
                        sstmtconv = sstmtconv + Chr(39)
                    Else

                        sstmtconv = sstmtconv + Mid(sql, indice, 1)
                    End If
                Else
                    'caso di ' dentro " " Tipo var alfabetiche
                    If apice = Chr(34) And Mid(sql, indice, 1) = Chr(39) Then
                        sstmtconv = sstmtconv + Chr(39) + Chr(39)
                    Else
                        sstmtconv = sstmtconv + Mid(sql, indice, 1)
                    End If
                End If
            ElseIf Mid(sql, indice, 1) = "*" And Tipo = 1 Then
                sstmtconv = sstmtconv + Chr(37)
            Else
                FlagVirgolette = 0
                '           controllo su ""
                If indice < Len(sql) - 1 Then
                    If Mid(sql, indice, 2) = Chr(34) + Chr(34) Then
                        sstmtconv = sstmtconv + Chr(34) + " " + Chr(34)
                        indice = indice + 1
                    End If
                End If
                '           controllo su MID
                If indice < Len(sql) - 5 Then
                    If Mid(sql, indice, 5) = " MID(" Then
                        sstmtconv = sstmtconv + " SUBSTRING("
                        indice = indice + 4
                        FlagVirgolette = 1
                    End If
                End If

                If FlagVirgolette = 0 Then
                    ' controlla le virgolette
                    If indice < Len(sql) - 6 Then
                        If Mid(sql, indice, 6) = " LIKE " Then
                            Tipo = 1
                        End If

                    End If
                    sstmtconv = sstmtconv & Mid(sql, indice, 1)
                End If
            End If
        Next

        sql = sstmtconv

    End Sub

    '       ******************************************************************************************************************************
    'Nuova
    'Decodifica un campo di tipo NUMERICO di un database
    Public Function dbN2N(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As Decimal
        dbN2N = 0
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            dbN2N = 0
        Else
            dbN2N = pDT.Rows(pRigaDT).Item(pCampo)
        End If
    End Function

    '       ******************************************************************************************************************************
    'Decodifica un campo di tipo NUMERICO di un database
    Public Function dbN2T(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String, Optional ByVal spDec As String = "0") As String
        dbN2T = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            dbN2T = ""
        Else
            dbN2T = N2T(pDT.Rows(pRigaDT).Item(pCampo), spDec)
        End If
    End Function

    '       ******************************************************************************************************************************
    'Decodifica un campo di tipo NUMERICO di un database
    Public Function dbN2TP(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String, Optional ByVal spDec As String = "0") As String
        dbN2TP = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            dbN2TP = ""
        Else
            dbN2TP = N2TP(pDT.Rows(pRigaDT).Item(pCampo), spDec)
        End If
    End Function

    '       ******************************************************************************************************************************
    'Decodifica un campo di tipo TEXT di un database
    Public Function DBT2T(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As String
        DBT2T = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DBT2T = ""
        Else
            DBT2T = pDT.Rows(pRigaDT).Item(pCampo)
        End If
    End Function

    '       ******************************************************************************************************************************
    'Decodifica un campo di tipo DATA di un database
    Public Function DB2DATE(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As String
        DB2DATE = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DB2DATE = ""
        Else
            If IsDate(pDT.Rows(pRigaDT).Item(pCampo)) Then
                DB2DATE = CDate(pDT.Rows(pRigaDT).Item(pCampo)).ToString("dd/MM/yyyy")
            End If
        End If
    End Function
    'Decodifica un campo di tipo DATA di un database
    Public Function DB2DATEtime(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As String
        DB2DATEtime = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DB2DATEtime = ""
        Else
            If IsDate(pDT.Rows(pRigaDT).Item(pCampo)) Then
                DB2DATEtime = CDate(pDT.Rows(pRigaDT).Item(pCampo)).ToString("dd/MM/yyyy HH:mm:s")
            End If
        End If
    End Function

    ' external accounting apr 2018
    Public Function DB2DATEyyyymmdd(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As String
        DB2DATEyyyymmdd = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DB2DATEyyyymmdd = ""
        Else
            If IsDate(pDT.Rows(pRigaDT).Item(pCampo)) Then
                DB2DATEyyyymmdd = CDate(pDT.Rows(pRigaDT).Item(pCampo)).ToString("yyyy-MM-dd")
            End If
        End If
    End Function
    ' external accounting apr 2018
    'Decodifica un campo di tipo DATA di un database
    Public Function DB2DATEddmmyyyy(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As String
        DB2DATEddmmyyyy = ""
        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DB2DATEddmmyyyy = ""
        Else
            If IsDate(pDT.Rows(pRigaDT).Item(pCampo)) Then
                DB2DATEddmmyyyy = CDate(pDT.Rows(pRigaDT).Item(pCampo)).ToString("dd/MM/yyyy")
            End If
        End If
    End Function

    '       ******************************************************************************************************************************
    'Decodifica un campo di tipo BOOLEANO di un database
    Public Function DB2B(ByVal pDT As DataTable, ByVal pRigaDT As Integer, ByVal pCampo As String) As Boolean
        DB2B = False

        If pDT.Rows(pRigaDT).Item(pCampo) Is System.DBNull.Value Then
            DB2B = False
        Else

            DB2B = pDT.Rows(pRigaDT).Item(pCampo)
        End If

    End Function

    '       ******************************************************************************************************************************
    '       converte una data in numero (data OLE), 0 se non è una data
    Public Function DtoN(ByVal DataIn As String) As Long
        If IsDate(DataIn) Then
            If Year(CDate(DataIn)) > 2500 Then
                DtoN = 2147483647
            Else
                DtoN = CLng(CDate(DataIn).ToOADate())
            End If
        Else
            DtoN = 0
        End If
    End Function

    '       ******************************************************************************************************************************
    '       converte una data in stringa formato dd/mm/yyyy
    Public Function DtoDDMMYYYY(ByVal DataIn As String) As String
        If IsDate(DataIn) Then
            DtoDDMMYYYY = Mid(Format(CDate(DataIn), "dd/MM/yyyy"), 1, 10)
        Else
            DtoDDMMYYYY = ""
        End If
    End Function

    '       ******************************************************************************************************************************
    '       invia un file su un server FTP
    Public Function FtpUpload(ByVal source As String, ByVal target As String, ByVal credential As NetworkCredential) As String
        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(target), FtpWebRequest)
        request.Method = WebRequestMethods.Ftp.UploadFile
        request.Credentials = credential
        Dim reader As New FileStream(source, FileMode.Open)
        Dim buffer(Convert.ToInt32(reader.Length - 1)) As Byte
        reader.Read(buffer, 0, buffer.Length)
        reader.Close()
        request.ContentLength = buffer.Length
        Dim stream As Stream = request.GetRequestStream()
        stream.Write(buffer, 0, buffer.Length)
        stream.Close()
        DirectCast(request.GetResponse(), FtpWebResponse).Close()
        Return "OK"
    End Function

    '       ******************************************************************************************************************************
    '       scrive un rercod di log chiamante sFileLOG
    '       attenzione anche all'uso di StdError2LOG che intercetta gli errori in perenne memorizzazione
    '       formato della riga:  data-tempo testodellaRiga CRLF -> cariage return + Line Free
    '       spStatus potrebbe servire per catalogare gli errori in servizio e stmapa
    Public Sub ScriviLOG(ByVal sMessaggio As String, Optional ByVal TipoMsg As String = LogMSG)
        ' Se la prova non coincide con il livello implicito non stampo nulla
        If TipoMsg = "" Then
            TipoMsg = LogMSG
        End If
        If Val(TipoMsg) > Val(sGblLivelloLog) Then
            Exit Sub
        Else
            Dim sTxtMsg As String
            Dim sFile As String
            ' apertura file da leggeere o scrivere
            If sGblFileLOG <> "" Then
                sFile = gblPathIniLOG + sGblFileLOG
            Else
                sFile = gblPathIniLOG + "CNSCONT.LOG"
            End If

            System.IO.Directory.CreateDirectory(gblPathIniLOG) ' crea la cartella se non esiste
            Dim objWriter As New System.IO.StreamWriter(sFile, True) ' crea il file se non esiste
            objWriter.WriteLine(sGblPrefissoFileLog2 & Microsoft.VisualBasic.Now & " " & sMessaggio)
            objWriter.Close()
        End If
    End Sub

    '       ******************************************************************************************************************************
    '     Compress a file
    Private Sub Compress(ByVal fileToCompress As FileInfo)
        ''fileToCompress: Backup.rar __  fileCompressed: Backup.rar.gz ___
        Using originalFileStream As FileStream = fileToCompress.OpenRead()
            If (File.GetAttributes(fileToCompress.FullName) And FileAttributes.Hidden) <> FileAttributes.Hidden _
                        And fileToCompress.Extension <> ".gz" Then
                Using compressedFileStream As FileStream =
                   File.Create(fileToCompress.FullName & ".gz")
                    Using compressionStream As New GZipStream(compressedFileStream, CompressionMode.Compress)
                        originalFileStream.CopyTo(compressionStream)

                        Console.WriteLine("Compressed {0} from {1} to {2} bytes.",
                       fileToCompress.Name, fileToCompress.Length.ToString(), compressedFileStream.Length.ToString())
                    End Using
                End Using
            End If
        End Using
    End Sub
    '       ******************************************************************************************************************************
    'metodo Decompress abilita la decompressione del file compresso
    Private Sub Decompress(ByVal fileToDecompress As FileInfo)
        ''fileToDecompress: Backup.rar.gz __ decompressedFile: Backup.rar __
        Using originalFileStream As FileStream = fileToDecompress.OpenRead()
            Dim currentFileName As String = fileToDecompress.FullName
            Dim newFileName As String = currentFileName.Remove(currentFileName.Length - fileToDecompress.Extension.Length)

            Using decompressedFileStream As FileStream = File.Create(newFileName)
                Using decompressionStream As New GZipStream(originalFileStream, CompressionMode.Decompress)
                    decompressionStream.CopyTo(decompressedFileStream)
                    Console.WriteLine("Decompressed: {0}", fileToDecompress.Name)
                End Using
            End Using
        End Using
    End Sub

    '       ******************************************************************************************************************************
    ' encripta le password all'uscita del programma per quelle decriptate a start-up
    Public Function EncryptPassOld(ByVal pwd As String) As String
        EncryptPassOld = ""
        If pwd = "" Then
            EncryptPassOld = ""
            Exit Function
        End If
        Dim i As Integer
        Dim sOut As String
        sOut = ""
        For i = 1 To Len(pwd) - 1
            sOut = sOut + Chr(Asc(Mid(pwd, i, 1)) + Asc(Mid(pwd, i + 1, 1)) - (50 + Len(pwd) + i))
        Next

        sOut = sOut + Chr(Asc(Mid(pwd, Len(pwd), 1)) + Asc(Mid(pwd, 1, 1)) - (50 + Len(pwd) + Len(pwd)))

        sOut = sOut + Chr(Asc(Mid(pwd, 1, 1)) + Len(pwd))
        EncryptPassOld = sOut
    End Function
    '       ******************************************************************************************************************************
    Public Function ExpTable2XML(ByVal sDb As String, ByVal sTabella As String, ByVal sTabellaSql As String, ByVal sNomeFileXml As String) As Boolean

        ScriviLOG("Esportazione della tabella: " & sTabella & " sul file: " & sNomeFileXml, LogMSG)



        If Dir(sNomeFileXml, FileAttribute.Normal) <> "" Then
            ScriviLOG("Il file XML esiste già, lo cancello", LogMSG)
            Kill(sNomeFileXml)
        End If

        SQL = sTabellaSql
        CreaRsAdo(SQL, sDb)

        Try
            ScriviLOG("Scrittura file XML in corso ", LogMSG)
            dtAdo.WriteXml(sNomeFileXml, XmlWriteMode.WriteSchema)
            ScriviLOG("Scrittura file XML in completata ", LogMSG)

        Catch myEx As Exception
            Return False

        End Try
        dtAdo.Dispose()
        Return True
    End Function
    '       ******************************************************************************************************************************
    Public Function ExpTableToCSV(ByVal sDb As String, ByVal sTabella As String, ByVal sTabellaSql As String, ByVal sNomeFileCsv As String) As Boolean

        ScriviLOG("Esportazione della tabella: " & sTabella & " sul file: " & sNomeFileCsv, LogMSG)


        If Dir(sNomeFileCsv, FileAttribute.Normal) <> "" Then
            ScriviLOG("Il file CSV esiste già, lo cancello", LogMSG)
            Kill(sNomeFileCsv)
        End If

        SQL = sTabellaSql
        CreaRsAdo(SQL, sDb)

        Dim dtColonne As DataTable
        dtColonne = AdoContabil.GetSchema("ANAG_CLI")
        For Each riga As DataRow In dtColonne.Rows
            Dim NomeColonna As String = riga.Item("NAME")
        Next
        Return True
    End Function
    '       ******************************************************************************************************************************
    Public Function ImpTableFromXML(ByVal sDb As String, ByVal sTabella As String, ByVal sNomeFileXml As String) As String

        dDbTrIni(2)
        Dim SQL As String
        SQL = "SELECT * from " & sTabella
        Dim DA_Tabella As New OleDb.OleDbDataAdapter(SQL, AdoContabil)
        ' la SELECT nella transazione aperta; l'INSERT delle righe lette lo ricava il CommandBuilder
        DA_Tabella.SelectCommand.Transaction = TrContabil
        Dim CB_Tabella As New OleDb.OleDbCommandBuilder(DA_Tabella)
        Dim DS_Tabella As New DataSet(sTabella)
        DS_Tabella.ReadXml(sNomeFileXml)
        DA_Tabella.FillSchema(DS_Tabella, SchemaType.Source)
        DS_Tabella.GetChanges()
        Try
            ' le righe sono nella tabella letta dal file (la prima), non in quella dello schema
            DA_Tabella.Update(DS_Tabella.Tables(0))
        Catch myEx As Exception
            dDbTrRollback(2)
            Throw myEx

        End Try
        dDbTrCommit(2)
        Return ""
    End Function
    '       ******************************************************************************************************************************
    '   incrementa il numeratore di un 1 se minore del max_numera
    '       return  se il numeraore < max_numera  -> restituisce il nuovo valore
    '               se il numeraore >= max_numera -> restituisce 0
    Public Function IncrNumAdo(ByVal chiave_num As String) As Long
        sSQL = "SELECT NUMERATORE , MAX_NUMERA FROM NUMERA"
        sSQL = sSQL & " WHERE anno = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
        sSQL = sSQL & " AND   nome = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))

        CreaRsAdoNUM(sSQL, 2)

        Dim NUMERATORE As Long
        Dim MAX_NUMERA As Long
        If dtAdoNUM.Rows.Count = 0 Then
            dtAdoNUM.Dispose()

            SqlStep = "Gestione numeratore " & chiave_num
            SqlDesErr = "Numeratore non trovato"
            SqlCode = 100
            IncrNumAdo = 0


        Else
            NUMERATORE = dbN2N(dtAdoNUM, 0, "numeratore")
            MAX_NUMERA = dbN2N(dtAdoNUM, 0, "max_numera")
            dtAdoNUM.Dispose()

            NUMERATORE = NUMERATORE + 1
            ' nuova  controllo sul max
            If NUMERATORE < MAX_NUMERA Then

                SQL = "UPDATE numera "
                SQL = SQL & "SET numeratore = " & NUMERATORE
                SQL = SQL & " WHERE anno = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
                SQL = SQL & " AND   nome = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))

                DbAgg(SQL, 2)
                IncrNumAdo = NUMERATORE
            Else
                SqlStep = "Gestione numeratore " & chiave_num
                SqlDesErr = "Esauriti Numeri"
                SqlCode = 100
                IncrNumAdo = 0
            End If

        End If

    End Function
    '       ******************************************************************************************************************************
    Public Function IncrNumAdoNOAGG(ByVal chiave_num As String) As Long
        Dim NUMERATORE As Long
        Dim MAX_NUMERA As Long
        Dim ControllaMax As Boolean = False

        sSQL = "SELECT NUMERATORE , MAX_NUMERA FROM NUMERA"
        sSQL = sSQL & " WHERE anno = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
        sSQL = sSQL & " AND   nome = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))

        CreaRsAdoNUM(sSQL, 2)

        If dtAdoNUM.Rows.Count = 0 Then
            dtAdoNUM.Dispose()

            SqlStep = "Gestione numeratore " & chiave_num
            SqlDesErr = "Numeratore non trovato"
            SqlCode = 100
            IncrNumAdoNOAGG = 0

        Else
            NUMERATORE = dbN2N(dtAdoNUM, 0, "numeratore")
            MAX_NUMERA = dbN2N(dtAdoNUM, 0, "max_numera")
            dtAdoNUM.Dispose()

            NUMERATORE = NUMERATORE + 1
            ' nuova  controllo sul max
            If NUMERATORE < MAX_NUMERA Then
                If ControllaMax = True Then
                    SQL = "UPDATE numera "
                    SQL = SQL & "SET numeratore = " & NUMERATORE
                    SQL = SQL & " WHERE anno = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
                    SQL = SQL & " AND   nome = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))

                    DbAgg(SQL, 2)

                End If
                IncrNumAdoNOAGG = NUMERATORE
            Else
                SqlStep = "Gestione numeratore " & chiave_num
                SqlDesErr = "Esauriti Numeri"
                SqlCode = 100
                IncrNumAdoNOAGG = 0
            End If
        End If
    End Function

    '       ******************************************************************************************************************************
    ' separa il fie della path dal nome di in file 
    Public Sub SeparaPathFile(ByVal spNomeCompleto As String, ByRef spPath As String, ByRef spFile As String)
        Dim indice As Integer
        If spNomeCompleto = "" Then
            spPath = ""
            spFile = ""
            Exit Sub
        End If
        spPath = ""
        spFile = ""
        For indice = Len(spNomeCompleto) To 1 Step -1
            If Mid(spNomeCompleto, indice, 1) = "\" Or Mid(spNomeCompleto, indice, 1) = "/" Then
                spPath = Microsoft.VisualBasic.Mid(spNomeCompleto, 1, indice - 1)
                spFile = Microsoft.VisualBasic.Mid(spNomeCompleto, indice + 1)
                indice = 0
            End If
        Next

    End Sub
    '       ******************************************************************************************************************************
    ' una finzone api
    Public Function GetDefaultPrinter() As String
        On Error GoTo errh
        Dim Buffer As String

        Buffer = Microsoft.VisualBasic.Space(1024)

        GetDefaultPrinter = Microsoft.VisualBasic.Left(Buffer, GetProfileString("windows", "Device", "", Buffer, Len(Buffer)))

        Buffer = Split(Buffer, ",")(0)
        Return Buffer

ext:
        Exit Function

errh:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Resume ext
    End Function
    '       ******************************************************************************************************************************
    Public Function gblDefaultPrinterName() As String
        Dim PrinterSettings As PrinterSettings = New PrinterSettings
        gblDefaultPrinterName = ""

        Try
            gblDefaultPrinterName = PrinterSettings.PrinterName()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Capturing Default Printer")
        Finally
            PrinterSettings = Nothing
        End Try
    End Function
    '       ******************************************************************************************************************************
    Public Function gblSetDefaultPrinterName(ByVal spPrinterName As String) As Boolean

        'Instantiate a new instance of the printerSettings class
        Dim PrinterSettings As PrinterSettings = New PrinterSettings

        Try

            'Set the .PrinterName to the name of the default 
            'printer you wish

            PrinterSettings.PrinterName = spPrinterName

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Setting Default Printer")
            gblSetDefaultPrinterName = False
            Exit Function
        Finally

            'release
            PrinterSettings = Nothing
        End Try

        gblSetDefaultPrinterName = True
    End Function
    '       ******************************************************************************************************************************
    Public Sub testMsXsl()
        On Error GoTo gesError

        gblAppPath = Microsoft.VisualBasic.Trim(gblAppPath)
        If Microsoft.VisualBasic.Right(gblAppPath, 1) <> "\" Then
            gblAppPath = gblAppPath + "\"
        End If
        Dim sOutputFilePath = gblAppPath & "cnscont.html"
        Dim sInputFilePath = gblAppPath & "cnscont.xml"
        Dim sXSLTFilePath = gblAppPath & "cnscont.xslt"
        ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Dim webClient As New WebClient()
        ScriviLOG("testIntelJpgLibrary inizio", LogMSG)
        '   controllo esistenza di msxsl.exe e dei fogli di stile della fattura elettronica
        If Dir(Microsoft.VisualBasic.Trim(gblAppPath & "msxsl.exe"), FileAttribute.Normal) = "" Then
            webClient.DownloadFile("https://downloads.example/cnscont/msxsl.exe", gblAppPath & "msxsl.exe")
            ScriviLOG("msxsl.exe SCARICATO IN" & gblAppPath, LogMSG)
        Else
            ScriviLOG("testMsXsl OK ", LogMSG)
        End If
        If Dir(Microsoft.VisualBasic.Trim(gblAppPath & "fatturapa_v1.1.xsl"), FileAttribute.Normal) = "" Then
            webClient.DownloadFile("https://downloads.example/cnscont/fatturapa_v1.1.xsl", gblAppPath & "fatturapa_v1.1.xsl")
            ScriviLOG("fatturapa_v1.1.xsl SCARICATO IN" & gblAppPath, LogMSG)
        Else
            ScriviLOG("test fatturapa_v1.1.xsl OK ", LogMSG)
        End If

        If Dir(Microsoft.VisualBasic.Trim(gblAppPath & "\fatturapa_v1.2.xsl"), FileAttribute.Normal) = "" Then
            webClient.DownloadFile("https://downloads.example/cnscont/fatturapa_v1.2.xsl", gblAppPath & "fatturapa_v1.2.xsl")
            ScriviLOG("fatturapa_v1.2.xsl SCARICATO IN" & gblAppPath, LogMSG)
        Else
            ScriviLOG("test fatturapa_v1.2.xsl OK ", LogMSG)
        End If

        If Dir(Microsoft.VisualBasic.Trim(gblAppPath & "\fatturaPA_v1.2.1.xsl"), FileAttribute.Normal) = "" Then
            webClient.DownloadFile("https://downloads.example/cnscont/fatturaPA_v1.2.1.xsl", gblAppPath & "fatturaPA_v1.2.1.xsl")
            ScriviLOG("fatturaPA_v1.2.1.xsl SCARICATO IN" & gblAppPath, LogMSG)
        Else
            ScriviLOG("test fatturaPA_v1.2.1.xsl OK ", LogMSG)
        End If

        If Dir(Microsoft.VisualBasic.Trim(gblAppPath & "\fatturaordinaria_v1.2.1.xsl"), FileAttribute.Normal) = "" Then
            webClient.DownloadFile("https://downloads.example/cnscont/fatturaordinaria_v1.2.1.xsl", gblAppPath & "fatturaordinaria_v1.2.1.xsl")
            ScriviLOG("fatturaordinaria_v1.2.1.xsl SCARICATO IN" & gblAppPath, LogMSG)
        Else
            ScriviLOG("test fatturaordinaria_v1.2.1.xsl OK ", LogMSG)
        End If

        On Error GoTo 0
        Exit Sub

gesError:

        On Error GoTo 0

        ScriviLOG("testMsXsl FALLITO ", LogERR)
    End Sub
    '       ******************************************************************************************************************************
    ' Applica l'XSLT al file di input e scrive il risultato su file
    ' (input e output = path completa di file)
    Public Function applyXslt2(ByVal sInputFilePath As String, ByVal sXSLTFilePath As String, ByVal sOutputFilePath As String) As String
        ' percorsi tra virgolette; si aspetta la fine di msxsl, e un risultato vecchio non vale come nuovo
        If Dir(sOutputFilePath, FileAttribute.Normal) <> "" Then Kill(sOutputFilePath)
        Shell(Chr(34) & gblAppPath + "\msxsl.exe" & Chr(34) & " " & Chr(34) & sInputFilePath & Chr(34) & " " & Chr(34) & sXSLTFilePath & Chr(34) & " -o " & Chr(34) & sOutputFilePath & Chr(34), , True)

        If Dir(sOutputFilePath, FileAttribute.Normal) <> "" Then
            applyXslt2 = True
        Else
            applyXslt2 = False
        End If
    End Function
    '       ******************************************************************************************************************************
    ' ritorna la path partendo dalla posizione della variabile spTipo per salvare i file esterni dento la struttura stile Metel
    ' db
    ' db\tipo\anno\tipomovi-num_registro
    Public Function RicavaPathDocumenti(ByVal spTipo As String, ByVal spAnno As String, ByVal spNum As String,
Optional ByVal spRegistro As String = "", Optional ByVal spMovimento As String = "") As String
        Dim sTemp As String
        Dim spacesubdir As String
        spRegistro = Microsoft.VisualBasic.Trim(spRegistro)
        spMovimento = Microsoft.VisualBasic.Trim(spMovimento)
        sTemp = ""
        If spMovimento <> "" Then
            sTemp = spMovimento & "-"
        End If
        If IsNumeric(spNum) Then
            sTemp = sTemp & Format(Val(spNum), "00000")
        Else
            sTemp = sTemp & Microsoft.VisualBasic.Trim(spNum)
            sTemp = Replace(sTemp, "\", "-")
            sTemp = Replace(sTemp, "/", "-")
        End If

        If spRegistro <> "" Then
            sTemp = sTemp & "_" & spRegistro
        End If
        spacesubdir = Microsoft.VisualBasic.Trim(spTipo) & "\"
        If spAnno <> "" Then
            spacesubdir = spacesubdir & Microsoft.VisualBasic.Trim(spAnno) & "\"
        End If
        spacesubdir = spacesubdir & Microsoft.VisualBasic.Trim(sTemp) & "\"
        'creo la path se non esiste nella diretory documenti
        If Not (System.IO.Directory.Exists(gblPathIniDOC)) Then
            MkDir(gblPathIniDOC)
            'Create file if it does not exist:
            Dim MyFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gblPathIniDOC & "ph.sp", True)
            MyFile.WriteLine(".")
            MyFile.Close()
        End If
        If Not (System.IO.Directory.Exists(gblPathIniDOC & spTipo & "\")) Then
            MkDir(gblPathIniDOC & spTipo & "\")
            'Create file if it does not exist:
            Dim MyFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gblPathIniDOC & spTipo & "\ph.sp", True)
            MyFile.WriteLine(".")
            MyFile.Close()
        End If
        If spAnno <> "" Then
            If Not (System.IO.Directory.Exists(gblPathIniDOC & spTipo & "\" & spAnno & "\")) Then
                MkDir(gblPathIniDOC & spTipo & "\" & spAnno & "\")
                'Create file if it does not exist:
                Dim MyFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gblPathIniDOC & spTipo & "\" & spAnno & "\ph.sp", True)
                MyFile.WriteLine(".")
                MyFile.Close()
            End If
            If Not (System.IO.Directory.Exists(gblPathIniDOC & spTipo & "\" & spAnno & "\" & sTemp & "\")) Then
                MkDir(gblPathIniDOC & spTipo & "\" & spAnno & "\" & sTemp & "\")
                'Create file if it does not exist:
                Dim MyFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gblPathIniDOC & spTipo & "\" & spAnno & "\" & sTemp & "\ph.sp", True)
                MyFile.WriteLine(".")
                MyFile.Close()
            End If
        Else
            If Not (System.IO.Directory.Exists(gblPathIniDOC & spTipo & "\" & sTemp & "\")) Then
                MkDir(gblPathIniDOC & spTipo & "\" & sTemp & "\")
                'Create file if it does not exist:
                Dim MyFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gblPathIniDOC & spTipo & "\" & sTemp & "\ph.sp", True)
                MyFile.WriteLine(".")
                MyFile.Close()
            End If
        End If

        RicavaPathDocumenti = spacesubdir
    End Function
    '       ******************************************************************************************************************************
    ' controlla l'esistenza della subdirectory in esame
    ' se non esiste la genera
    Public Function ControllaPath(ByVal spPath As String) As Boolean
        If Dir(spPath, FileAttribute.Directory) = "" Then
            On Error Resume Next
            MkDir(spPath)
            On Error GoTo 0
        End If
        ControllaPath = True
    End Function



    '       ******************************************************************************************************************************

    '       cambia formato al mouse
    Public Sub MouseP(ByVal pfrm As Object, ByVal tipo As Byte)
        If tipo = 1 Then
            pfrm.cursor = System.Windows.Forms.Cursors.WaitCursor
        Else
            pfrm.cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    '       ******************************************************************************************************************************
    'Procedura per la verifica della presenza o meno di un numeratore di numerazione
    Public Sub VerificaNumeratore(ByVal chiave_num As String, ByVal nome_num As String)
        sSQL = "SELECT * FROM NUMERA "
        sSQL = sSQL & " WHERE ANNO = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
        sSQL = sSQL & " AND   NOME = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))

        CreaRsAdoNUM(sSQL, 2)

        If (dtAdoNUM.Rows.Count = 0) Then

            dtAdoNUM.Dispose()
            ' inserisce un nuovo numeratore a zero
            sSQL = "INSERT INTO NUMERA  ( "
            sSQL = sSQL & " ANNO , "
            sSQL = sSQL & " NOME , "
            sSQL = sSQL & " DESCRIZIONE  , "
            sSQL = sSQL & " NUMERATORE , "
            sSQL = sSQL & " MAX_NUMERA ) VALUES ( "
            sSQL = sSQL & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4)) & " , "
            sSQL = sSQL & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5)) & " , "
            sSQL = sSQL & T2DB(nome_num) & " , "
            sSQL = sSQL & " 0 , "
            'modificato il 16/05/2002 da 29999 a 99999 altrimenti va in errore
            '     dopo i 39999 numeri
            sSQL = sSQL & " 99999 ) "
            DbAgg(sSQL, 2)
            SqlStep = "inserito numeratore " & chiave_num
            If SqlCode <> 0 Then
            End If
        Else
            rsAdoNUM.Dispose()
        End If
    End Sub
    '       ******************************************************************************************************************************
    'Procedura per la verifica della presenza o meno di un numeratore di numerazione
    Public Function VerificaNumeratoreX(ByVal chiave_num As String, ByVal nome_num As String) As Boolean
        sSQL = "SELECT * FROM NUMERA "
        sSQL = sSQL & " WHERE ANNO = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 1, 4))
        sSQL = sSQL & " AND   NOME = " & T2DB(Microsoft.VisualBasic.Mid(chiave_num, 5))
        CreaRsAdoNUM(sSQL, 2)

        If dtAdoNUM.Rows.Count = 0 Then
            rsAdoNUM.Dispose()
            VerificaNumeratoreX = False
        Else
            rsAdoNUM.Dispose()
            VerificaNumeratoreX = True
        End If
    End Function
    '       ******************************************************************************************************************************
    '       Procedura per la verifica della giusta impostazione dei numeratori
    '       in un anno
    Public Sub VerificaNumeratori(ByVal spAnno As String)
        Dim spAnnoPrec As String
        'controllo primo se esiste almeno un numeratore impostato
        'in allora trovo l'ultimo anno impostato
        sSQL = "SELECT MAX(ANNO) AS MAXANNO FROM NUMERA WHERE ANNO >  " & T2DB("0000")
        sSQL = sSQL & " AND ANNO < " & T2DB("9999")
        CreaRsAdoNUM(sSQL, 2)

        If (dtAdoNUM.Rows.Count = 0) Then
            spAnnoPrec = ""
        Else
            spAnnoPrec = DBT2T(dtAdoNUM, 0, "MAXANNO")
        End If

        rsAdoNUM.Dispose()
        'se non esiste o se sta ritrattando nello stesso anno esce altrmenti impara a numerare
        If spAnno <> spAnnoPrec Then
            ' leggo tutti i numeri con il loro corretto numeratore
            'e li trascrivo nell'anno in esame
            '       apro la transazione  ************************************************************************************
            dDbTrIni(2)
            Dim indice As Integer
            indice = 0

            sSQL = "SELECT DISTINCT NOME, DESCRIZIONE, MAX_NUMERA FROM NUMERA "
            sSQL = sSQL & " WHERE ANNO = " & T2DB(spAnnoPrec)
            'funziona giusto in quanto trova solo una distinct di record in numera
            CreaRsAdoNUM(sSQL, 2)

            If dtAdoNUM.Rows.Count = 0 Then
                dtAdoNUM.Dispose()
                dDbTrCommit(2)
                Exit Sub
            End If

            Do While indice < dtAdoNUM.Rows.Count
                sSQL = " INSERT INTO NUMERA ( "
                sSQL = sSQL & " ANNO , "
                sSQL = sSQL & " NOME , "
                sSQL = sSQL & " DESCRIZIONE , "
                sSQL = sSQL & " NUMERATORE , "
                sSQL = sSQL & " MAX_NUMERA ) "
                sSQL = sSQL & " VALUES  ( "
                sSQL = sSQL & T2DB(spAnno) & " , "
                sSQL = sSQL & T2DB(DBT2T(dtAdoNUM, indice, "NOME")) & " , "
                sSQL = sSQL & T2DB(DBT2T(dtAdoNUM, indice, "DESCRIZIONE")) & " , "
                sSQL = sSQL & 0 & " , "
                sSQL = sSQL & dbN2T(dtAdoNUM, indice, "MAX_NUMERA", "0") & " ) "

                SqlStep = "Insert numera"
                DbAgg(sSQL, 2)
                If SqlCode <> 0 Then
                    dDbTrRollback(2)
                    MsgBox("Errore nella creazione dei numeratori")
                    Exit Sub
                End If
                indice = indice + 1
            Loop
            ' chiudo la transizione

            dtAdoNUM.Dispose()
            dDbTrCommit(2)
        End If
    End Sub
    '   ******************************************************************************************************************************
    '   01/03/2001
    Public Sub CercaTipoEmail()
        Dim sOutlook, sThunderbird, sOutlookExp, sWinMail, sPredefinito As String
        sOutlook = ""
        sThunderbird = ""
        sOutlookExp = ""
        sWinMail = ""
        sPredefinito = ""

        sOutlook = GetMyIni("MAIN", "EMAIL_USA_OUTLOOK")    ' usa outlook standard
        If sOutlook = "" Then
            '       controllo se il pramtro esiste in database con il vecchio formato
            sOutlook = LeggiParametro("MAIN", "EMAIL_VIA_OUTLOOK")
            If sOutlook = "" Then
                sOutlook = "N"
            Else
                '           sono in input da db e lo devo spostare in ini e anullare in database
                ScriviParametro("MAIN", "EMAIL_VIA_OUTLOOK", "**NON USARE**")
            End If
            WriMyIni("MAIN", "EMAIL_USA_OUTLOOK", sOutlook)

        ElseIf sOutlook = "**NON USARE**" Then

            WriMyIni("MAIN", "EMAIL_USA_OUTLOOK", "N")
        End If


        sThunderbird = GetMyIni("MAIN", "EMAIL_USA_THUNDERBIRD")    '  usa thunderbird standard
        If sThunderbird = "" Then
            '       controllo se il pramtro esiste in database con il vecchio formato
            sThunderbird = LeggiParametro("MAIN", "EMAIL_VIA_THUNDERBIRD")
            If sThunderbird = "" Then
                sThunderbird = "N"
            Else
                '           sono in input da db e lo devo spostare in ini e anullare in database
                ScriviParametro("MAIN", "EMAIL_VIA_THUNDERBIRD", "**NON USARE**")
            End If
            WriMyIni("MAIN", "EMAIL_USA_THUNDERBIRD", sThunderbird)


        ElseIf sThunderbird = "**NON USARE**" Then
            WriMyIni("MAIN", "EMAIL_USA_THUNDERBIRD", "N")
        End If

        sGblPathThunderbird = ""
        sGblPathThunderbird = GetMyIni("MAIN", "THUNDERBIRD_PATH")    ' path di thunderbird
        If sGblPathThunderbird = "" Then
            '       controllo se il pramtro esiste in database con il vecchio formato
            sGblPathThunderbird = LeggiParametro("MAIN", "THUNDERBIRD_PATH")
            If sGblPathThunderbird = "" Then
                sGblPathThunderbird = ""
            Else
                '           sono in input da db e lo devo spostare in ini e anullare in database
                ScriviParametro("MAIN", "THUNDERBIRD_PATH", "**NON USARE**")
            End If
            WriMyIni("MAIN", "THUNDERBIRD_PATH", sGblPathThunderbird)
        ElseIf sGblPathThunderbird = "**NON USARE**" Then
            WriMyIni("MAIN", "THUNDERBIRD_PATH", "")
        End If

        sOutlookExp = ""
        sOutlookExp = GetMyIni("MAIN", "EMAIL_USA_OUTLOOKEXP")
        If sOutlookExp = "" Then
            '       controllo se il pramtro esiste in database con il vecchio formato
            sOutlookExp = LeggiParametro("MAIN", "EMAIL_VIA_OUTLOOKEXP")
            If sOutlookExp = "" Then
                sOutlookExp = "N"
            Else
                '           sono in input da db e lo devo spostare in ini e anullare in database
                ScriviParametro("MAIN", "EMAIL_VIA_OUTLOOKEXP", "**NON USARE**")
            End If
            WriMyIni("MAIN", "EMAIL_USA_OUTLOOKEXP", sOutlookExp)

        ElseIf sOutlookExp = "**NON USARE**" Then

            WriMyIni("MAIN", "EMAIL_USA_OUTLOOKEXP", "N")
        End If


        sWinMail = ""
        sWinMail = GetMyIni("MAIN", "EMAIL_USA_WINMAIL")
        If sWinMail = "" Then
            '       controllo se il pramtro esiste in database con il vecchio formato
            sWinMail = LeggiParametro("MAIN", "EMAIL_VIA_WINMAIL")
            If sWinMail = "" Then
                sWinMail = "N"
            Else
                '           sono in input da db e lo devo spostare in ini e anullare in database
                ScriviParametro("MAIN", "EMAIL_VIA_WINMAIL", "**NON USARE**")
            End If
            WriMyIni("MAIN", "EMAIL_USA_WINMAIL", sWinMail)
        ElseIf sWinMail = "**NON USARE**" Then
            WriMyIni("MAIN", "EMAIL_USA_WINMAIL", "N")
        End If

        sPredefinito = ""
        sPredefinito = GetMyIni("MAIN", "EMAIL_USA_PREDEFINITO")
        If sPredefinito = "" Then
            sPredefinito = "N"
            WriMyIni("MAIN", "EMAIL_USA_PREDEFINITO", sPredefinito)

        End If

        Dim RetF As String = ""
        sGblTipoEmail = ""

        If UCase(sOutlook) = "S" Or UCase(sOutlook) = "SI" Then
            RetF = "OUTLOOK"
        End If

        If UCase(sThunderbird) = "S" Or UCase(sThunderbird) = "SI" Then
            RetF = "THUNDERBIRD"
        End If

        If UCase(sOutlookExp) = "S" Or UCase(sOutlookExp) = "SI" Then
            RetF = "OUTLOOKEXP"
        End If

        If UCase(sWinMail) = "S" Or UCase(sWinMail) = "SI" Then
            RetF = "WINMAIL"
        End If

        If UCase(sPredefinito) = "S" Or UCase(sPredefinito) = "SI" Then
            RetF = "PREDEF"
        End If
        sGblTipoEmail = RetF

    End Sub
    '       ******************************************************************************************************************************
    '       file .eml
    Public Function CreaEML(ByVal spNomefile As String, ByVal spMailFrom As String, ByVal spMailTo As String, ByVal spMailSubject As String, ByVal spMailText As String, ByVal spFileAttach As String, ByVal spNomeFileAttach As String) As Boolean
        Dim myOutlook, myMail
        Dim sMsg As String

        CercaTipoEmail()

        ' SE IMPOSTATO UN MITTENTE DI MAIL e' ok, altrimenti vado a prendere quello  predefinito
        If spMailFrom = "" Then
            spMailFrom = LeggiParametro("MAIN", "INDIRIZZO_MAIL_AZIENDA")
            If Microsoft.VisualBasic.Trim(spMailFrom) = "" Then
                ScriviParametro("MAIN", "INDIRIZZO_MAIL_AZIENDA", "")
            End If
        End If
        ScriviLOG("MAIL - Tipoe-mail: " & sGblTipoEmail, LogMSG)

        If sGblTipoEmail = "OUTLOOKEXP" Or sGblTipoEmail = "WINMAIL" Or sGblTipoEmail = "PREDEF" Then
            '   UNA CLASSE :  fx31mail.vb
            Dim ml As New fx31Mail()
            ml.SendEmail(spMailFrom, spMailTo, spMailSubject, spMailText, spFileAttach)
            ml.Dispose()

            Return True

        ElseIf sGblTipoEmail = "OUTLOOK" Then
            ' Client mail detto "outlookstandard"
            myOutlook = CreateObject("Outlook.Application")
            myMail = myOutlook.CreateItem(0)

            With myMail
                .To = spMailTo
                .Cc = ""
                .subject = spMailSubject
                .body = spMailText
                If Microsoft.VisualBasic.Trim(spFileAttach) <> "" Then
                    .Attachments.Add(spFileAttach)
                End If
                .display
            End With
            myOutlook = Nothing
            Return True
        ElseIf sGblTipoEmail = "THUNDERBIRD" Then
            Dim sMailparms As String
            Dim sMailCommand As String

            If sGblPathThunderbird = "" Then
                MsgBox("Impostare nei parametri la posizione del file Thinderbird.exe", MsgBoxStyle.Exclamation, "Attenzione")
            Else
                sMsg = sGblPathThunderbird & "\thunderbird.exe"
                sMailparms = " -compose " & Chr(34) & "to='" & spMailTo & "',from='" & spMailFrom & "',subject='" & spMailSubject & "',body='" & spMailText & Chr(39)

                If Microsoft.VisualBasic.Trim(spFileAttach) <> "" Then
                    sMailparms = sMailparms & ",attachment='" & spFileAttach & Chr(39)

                End If
                sMailparms = sMailparms & Chr(34)
                ScriviLOG("MAIL  THUNDERBIRD - Comando: " & sMsg & sMailparms, LogMSG)
                Shell(sMsg & sMailparms, AppWinStyle.MaximizedFocus)
                ScriviLOG("MAIL  THUNDERBIRD - Comando eseguito ", LogMSG)
            End If

            Return True
        End If

        Return True
    End Function


    ' Verifica se il file è in uso
    Public Function FileInUse(ByVal sFile As String) As Boolean
        FileInUse = False
        If File.Exists(sFile) = True Then
            Try
                'if we can successfully open the file ... try to save over it
                Using writeit = New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using


            Catch
                'something went wrong .. file is in use by someone/something else
                FileInUse = True
            End Try
        End If
    End Function
    '       ******************************************************************************************************************************
    Public Function ListTab(ByVal NomeTab As String, ByVal tipodb As Integer, ByVal POSX As Integer,
    ByVal POSY As Integer, ByVal alt_ctr As Integer, ByVal NumRighe As Integer, ByVal Titolo As String, ByVal PrimaLista As Boolean) As Boolean
        Dim frm As New frmListTab

        frm.sCercaPass = ""
        frm.sTipoDbPass = tipodb

        frm.sTitolo = Titolo

        frm.ShowDialog()

        If V1_listchr(0) = "OK" Then
            ListTab = True
        Else
            ListTab = False
        End If

    End Function
    '       ******************************************************************************************************************************
    '       _____________________         generatore numeri random
    Public Function nGBLGetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Dim MyGenerator As System.Random = New System.Random()
        nGBLGetRandom = MyGenerator.Next(Min, Max)
    End Function
    '       ******************************************************************************************************************************
    '_____________________   FUNZIONE UTI: FORMATTAZIONE STRINGELE PER PRODUZIONE FILE
    Public Function FixedString(ByVal spStr As String, ByVal npLen As Integer, Optional ByVal spAlign As String = "S") As String
        Dim sTmp As String
        If spStr.Length > npLen Then
            sTmp = spStr.Substring(0, npLen)
        Else
            If spAlign = "S" Then
                sTmp = spStr.Trim()
                sTmp = sTmp.PadRight(npLen)

            Else
                sTmp = spStr.Trim()
                sTmp = spStr.PadLeft(npLen)
            End If
        End If
        Return sTmp
    End Function
    '       ******************************************************************************************************************************
    ' posizionare su elemento predifinito un combobox
    Public Sub SelezionaElementoCombo(ByRef pCtr As Object, ByVal pCod As String)
        Dim vIndice As Integer
        If Microsoft.VisualBasic.Trim(pCod) = "" Then
            pCtr.Text = ""
            Exit Sub
        End If
        vIndice = pCtr.FindString(pCod)
        pCtr.SelectedIndex = vIndice

    End Sub
    '       ******************************************************************************************************************************
    ' posizionare su elemento predifinito un combobox
    'Attenzione non funziona se per esempio il numero da mettere e 13532  si pianta al numero 1353
    Public Sub SelezionaElementoComboVet(ByRef pCtr As Object, ByVal pVetCod As Decimal(), ByVal pCod As Decimal)
        Dim vIndice As Integer
        Dim vTrovato As Boolean
        If pCod = 0 Then
            pCtr.Text = ""
            Exit Sub
        End If
        vIndice = 0
        vTrovato = False
        Do While vIndice <= UBound(pVetCod)
            If pVetCod(vIndice) = pCod Then
                vTrovato = True
                Exit Do
            End If
            vIndice = vIndice + 1
        Loop

        If vTrovato Then
            pCtr.SelectedIndex = vIndice
        End If

    End Sub

    '       ******************************************************************************************************************************
    'Routine per la lettura dei parametri
    '****************************************************************************
    'Function : LeggiParametro
    'Ritorna il valore associato alla chiave passata come argomento
    'nella tabella PARAMETRI
    '****************************************************************************
    Public Function LeggiParametro(ByVal Gruppo As String, ByVal Chiave As String) As String
        SQL = "SELECT VALORE FROM PARAMETRI  "
        SQL = SQL & " WHERE GRUPPO = " & T2DB(Gruppo)
        SQL = SQL & " AND   CHIAVE = " & T2DB(Chiave)

        CreaRsAdo99(SQL, 2)
        ' apre un Date set e un Data Table DtAdo99
        If dtAdo99.Rows.Count > 0 Then
            LeggiParametro = Microsoft.VisualBasic.Trim(DBT2T(dtAdo99, 0, "VALORE"))
        Else
            LeggiParametro = ""
        End If
        dtAdo99.Dispose()

    End Function
    '       ******************************************************************************************************************************
    'Procedure per la scrittura nella tabella dei parametri
    '****************************************************************************
    'Procedure : ScriviParametro
    'Sostituisce i valori posseduti dalla chiave passata, inserendo
    'la chiave se non trovata
    'Gruppo: Gruppo
    'Chiave: Nome della chiave
    'Valore: Valore da cambiare o inserire
    'ValoriPoss: Parametro opzionale stringa dei valori possibili
    '****************************************************************************
    Public Sub ScriviParametro(ByVal Gruppo As String, ByVal Chiave As String, ByVal valore As String, Optional valoriPoss As String = "")
        SQL = "SELECT * FROM PARAMETRI "
        SQL = SQL & " WHERE GRUPPO = " & T2DB(Gruppo)
        SQL = SQL & " AND   CHIAVE = " & T2DB(Chiave)

        ' apre un Date set e un Data Table DtAdo99
        CreaRsAdo99(SQL, 2)
        If dtAdo99.Rows.Count = 0 Then
            dtAdo99.Dispose()
            SQL = "INSERT INTO PARAMETRI  (GRUPPO, CHIAVE, VALORE, VALORI_POSS) VALUES ( "
            SQL = SQL & T2DB(Gruppo) & " , "
            SQL = SQL & T2DB(Chiave) & " , "
            SQL = SQL & T2DB(valore) & " , "
            SQL = SQL & T2DB(valoriPoss) & " ) "
            DbAgg(SQL, 2)
        Else
            dtAdo99.Dispose()
            SQL = "UPDATE PARAMETRI  SET "
            SQL = SQL & "   VALORE = " & T2DB(valore)
            SQL = SQL & " , VALORI_POSS = " & T2DB(valoriPoss)
            SQL = SQL & " WHERE GRUPPO = " & T2DB(Gruppo)
            SQL = SQL & " AND   CHIAVE = " & T2DB(Chiave)
            DbAgg(SQL, 2)
        End If
    End Sub
End Module
'   ******************************************************************************************************************************
