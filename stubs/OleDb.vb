' STAND-IN: sostituisce il motore Access (Jet/ACE via System.Data.OleDb), che Mono non implementa.
' Le classi OleDb usate dal programma passano il lavoro a SQLite (Mono.Data.Sqlite): il file di
' "Data Source=" della stringa di connessione Jet è il database SQLite. L'SQL Jet del programma
' resta com'è e viene tradotto: testi tra virgolette doppie, date #MM/dd/yyyy#, date in testo
' italiano date a colonne data (salvate come numeri OLE Automation, come fa Jet), MID, "+" tra
' testi, SELECT * INTO ... IN 'file'. Le colonne data tornano DateTime, le Sì/No Boolean, i nomi
' ripetuti di un SELECT * su più tabelle tornano come alias.NOME, le espressioni senza alias come
' ExprNNNN. Parametri posizionali "?".
' Compilato sia in valvaNor sia in CalteVia.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbException
        Inherits Runtime.InteropServices.ExternalException

        ''' <summary>
        ''' This public constructor lets the stub raise its own errors with a chosen ErrorCode.
        ''' System.Data.OleDb.OleDbException has no public constructor; it is filled from the
        ''' provider's error records.
        ''' </summary>
        Public Sub New(ByVal sMessaggio As String, ByVal nCodice As Integer)
            MyBase.New(sMessaggio, nCodice)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Friend Sqlite As SqliteConnection
        Private oColonneData As HashSet(Of String)

        Public Sub New(ByVal sConnessione As String)
            ConnectionString = sConnessione
        End Sub

        ''' <summary>
        ''' Only the Data Source value is read, and that file is opened as an existing SQLite
        ''' database, so a missing file raises OleDbException. The Provider and every other key are
        ''' ignored. System.Data.OleDb instead loads the OLE DB provider that the connection string
        ''' names.
        ''' </summary>
        Public Sub Open()
            Dim m As Match = Regex.Match(ConnectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            Sqlite = New SqliteConnection("Data Source=" & FileDb(m.Groups(1).Value) & ";FailIfMissing=True;Default Timeout=30")
            Try
                Sqlite.Open()
            Catch ex As SqliteException
                Throw New OleDbException("Impossibile trovare il file '" & m.Groups(1).Value & "'. " & ex.Message, -2147467259)
            End Try
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' pLivello is never read, so the transaction always starts with SQLite's own default.
        ''' OleDbConnection.BeginTransaction passes the requested isolation level to the provider.
        ''' </summary>
        Public Function BeginTransaction(Optional ByVal pLivello As IsolationLevel = IsolationLevel.Unspecified) As OleDbTransaction
            Return New OleDbTransaction(Sqlite.BeginTransaction())
        End Function

        ' colonne di una tabella (nome in NAME), come elenco
        Public Function GetSchema(ByVal sTabella As String) As DataTable
            Dim oCmd As New OleDbCommand("PRAGMA table_info(" & sTabella & ")", Me)
            Return oCmd.ExecuteReader().Tabella
        End Function

        ' percorso Windows del file -> percorso del file su questa macchina
        Friend Shared Function FileDb(ByVal sFile As String) As String
            Return sFile.Trim().Trim(""""c).Replace("\"c, "/"c)
        End Function

        ' nomi (maiuscoli) delle colonne di tipo data di tutte le tabelle del database
        Friend Function ColonneData() As HashSet(Of String)
            If oColonneData Is Nothing Then
                oColonneData = New HashSet(Of String)
                Dim vTabelle As New List(Of String)
                Using c As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", Sqlite)
                    Using r = c.ExecuteReader()
                        While r.Read()
                            vTabelle.Add(r.GetString(0))
                        End While
                    End Using
                End Using
                For Each sTabella As String In vTabelle
                    For Each oCol As DataColumn In ColonneTabella(sTabella)
                        If oCol.DataType Is GetType(DateTime) Then oColonneData.Add(oCol.ColumnName.ToUpperInvariant())
                    Next
                Next
            End If
            Return oColonneData
        End Function

        Friend Sub SchemaCambiato()
            oColonneData = Nothing
        End Sub

        ' colonne (nome e tipo) di una tabella, nell'ordine in cui SELECT * le restituisce
        Friend Function ColonneTabella(ByVal sTabella As String) As List(Of DataColumn)
            Dim vColonne As New List(Of DataColumn)
            Using c As New SqliteCommand("PRAGMA table_info(""" & sTabella & """)", Sqlite)
                Using r = c.ExecuteReader()
                    While r.Read()
                        vColonne.Add(New DataColumn(r.GetString(1), If(TipoDichiarato(r.GetString(2)), GetType(String))))
                    End While
                End Using
            End Using
            Return vColonne
        End Function

        ' tipo .NET del tipo dichiarato nello schema (Nothing se non dichiarato)
        Friend Shared Function TipoDichiarato(ByVal sTipo As String) As Type
            sTipo = If(sTipo, "").ToUpperInvariant()
            If sTipo = "" Then Return Nothing
            If sTipo.StartsWith("DATE") OrElse sTipo.StartsWith("TIME") Then Return GetType(DateTime)
            If sTipo.StartsWith("BIT") OrElse sTipo.StartsWith("YESNO") OrElse sTipo.StartsWith("BOOL") Then Return GetType(Boolean)
            If sTipo.StartsWith("DEC") OrElse sTipo.StartsWith("NUMERIC") OrElse sTipo.StartsWith("MONEY") OrElse sTipo.StartsWith("CURRENCY") Then Return GetType(Decimal)
            If sTipo.StartsWith("DOUBLE") OrElse sTipo.StartsWith("FLOAT") OrElse sTipo.StartsWith("REAL") OrElse sTipo.StartsWith("SINGLE") Then Return GetType(Double)
            If sTipo.Contains("INT") OrElse sTipo.StartsWith("LONG") OrElse sTipo.StartsWith("COUNTER") OrElse sTipo.StartsWith("BYTE") Then Return GetType(Integer)
            Return GetType(String)
        End Function
    End Class

    Public Class OleDbTransaction
        Implements IDisposable

        Private ReadOnly oTransazione As SqliteTransaction
        Private bChiusa As Boolean

        Friend Sub New(ByVal oTr As SqliteTransaction)
            oTransazione = oTr
        End Sub

        Public Sub Commit()
            oTransazione.Commit()
            bChiusa = True
        End Sub

        Public Sub Rollback()
            oTransazione.Rollback()
            bChiusa = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not bChiusa Then Rollback()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(ByVal sNome As String, ByVal oValore As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = sNome, .Value = oValore}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ' la transazione di SQLite è della connessione: i comandi vi partecipano comunque
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSql As String, ByVal oConnessione As OleDbConnection)
            CommandText = sSql
            Connection = oConnessione
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = Regex.Match(CommandText, "^\s*SELECT\s+\*\s+INTO\s+(\w+)\s+FROM\s+(\w+)\s+IN\s+'((?:[^']|'')*)'\s*;?\s*$", RegexOptions.IgnoreCase)
            If m.Success Then Return CopiaTabella(m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value.Replace("''", "'"))
            Using c As SqliteCommand = ComandoSqlite()
                Dim n As Integer = Esegui(Function() c.ExecuteNonQuery())
                If Regex.IsMatch(CommandText, "^\s*(CREATE|DROP|ALTER)\s", RegexOptions.IgnoreCase) Then Connection.SchemaCambiato()
                Return n
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Using c As SqliteCommand = ComandoSqlite()
                Return Esegui(Function()
                                  Using r As SqliteDataReader = c.ExecuteReader()
                                      Return New OleDbDataReader(r, NomiQualificati(r))
                                  End Using
                              End Function)
            End Using
        End Function

        ''' <summary>
        ''' The body is empty, so disposing a command here releases nothing. The real OleDbCommand
        ''' frees its provider resources on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Function ComandoSqlite() As SqliteCommand
            Dim c As New SqliteCommand(TraduttoreJet.Traduci(CommandText, Connection.ColonneData()), Connection.Sqlite)
            For Each p As OleDbParameter In Parameters
                c.Parameters.Add(New SqliteParameter With {.Value = ValoreSqlite(p.Value)})
            Next
            Return c
        End Function

        Friend Shared Function ValoreSqlite(ByVal v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate()
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is Decimal Then Return CDbl(v)
            Return v
        End Function

        ' gli errori di SQLite diventano OleDbException con il codice che Jet darebbe
        Private Shared Function Esegui(Of T)(ByVal f As Func(Of T)) As T
            Try
                Return f()
            Catch ex As SqliteException
                Dim sMsg As String = ex.Message.Replace(vbCr, " ").Replace(vbLf, " ")
                Throw New OleDbException(sMsg, If(sMsg.Contains("no such table"), -2147217865, -2147217900))
            End Try
        End Function

        ' SELECT * INTO t FROM s IN 'file': copia struttura e righe della tabella s del file
        Private Function CopiaTabella(ByVal sDest As String, ByVal sOrig As String, ByVal sFile As String) As Integer
            Using oOrig As New SqliteConnection("Data Source=" & OleDbConnection.FileDb(sFile) & ";FailIfMissing=True")
                oOrig.Open()
                Dim sCrea As String
                Using c As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", oOrig)
                    c.Parameters.Add(New SqliteParameter With {.Value = sOrig})
                    sCrea = TryCast(c.ExecuteScalar(), String)
                End Using
                If sCrea Is Nothing Then Throw New OleDbException("no such table: " & sOrig, -2147217865)
                sCrea = Regex.Replace(sCrea, "^\s*CREATE\s+TABLE\s+(""[^""]+""|\[[^\]]+\]|\w+)", "CREATE TABLE """ & sDest & """", RegexOptions.IgnoreCase)
                Esegui(Function() New SqliteCommand(sCrea, Connection.Sqlite).ExecuteNonQuery())
                Connection.SchemaCambiato()
                Dim n As Integer = 0
                ' ogni colonna (la tabella appena creata ha quelle dell'origine) letta come +colonna,
                ' senza tipo dichiarato: i valori arrivano come sono salvati (date come numeri,
                ' Sì/No -1), senza le conversioni del lettore
                Dim vColonne = Connection.ColonneTabella(sDest).Select(Function(oCol) "+""" & oCol.ColumnName & """")
                Using cLeggi As New SqliteCommand("SELECT " & String.Join(", ", vColonne) & " FROM """ & sOrig & """", oOrig)
                    Using r = cLeggi.ExecuteReader()
                        Dim sIns As String = "INSERT INTO """ & sDest & """ VALUES (" & String.Join(", ", Enumerable.Repeat("?", r.FieldCount)) & ")"
                        Dim vValori(r.FieldCount - 1) As Object
                        While r.Read()
                            r.GetValues(vValori)
                            Using cIns As New SqliteCommand(sIns, Connection.Sqlite)
                                For Each v As Object In vValori
                                    cIns.Parameters.Add(New SqliteParameter With {.Value = v})
                                Next
                                cIns.ExecuteNonQuery()
                            End Using
                            n += 1
                        End While
                    End Using
                End Using
                Return n
            End Using
        End Function

        ' Jet chiama alias.NOME le colonne con lo stesso nome in più tabelle (SELECT * su un join,
        ' o A.X e B.X nell'elenco): qui i nomi ripetuti vengono qualificati allo stesso modo
        Private Function NomiQualificati(ByVal r As SqliteDataReader) As String()
            Dim vNomi(r.FieldCount - 1) As String
            For i As Integer = 0 To r.FieldCount - 1
                vNomi(i) = r.GetName(i)
                ' un'espressione senza alias si chiama ExprNNNN, come in Jet
                If Not Regex.IsMatch(vNomi(i), "^\w+$") Then vNomi(i) = "Expr" & (1000 + i).ToString()
            Next
            If vNomi.Distinct(StringComparer.OrdinalIgnoreCase).Count() = vNomi.Length Then Return vNomi
            Dim vQualif As New List(Of String)
            Dim mSel As Match = Regex.Match(CommandText, "^\s*SELECT\s+(?:DISTINCT\s+)?(.*?)\s+FROM\s", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If mSel.Groups(1).Value.Trim() = "*" Then
                For Each mTab As Match In Regex.Matches(CommandText, "(?:FROM|JOIN)[\s(]+(\w+)(?:\s+AS)?(?:\s+(?!(?:ON|INNER|LEFT|RIGHT|JOIN|WHERE|ORDER|GROUP|IN)\b)(\w+))?", RegexOptions.IgnoreCase)
                    Dim sAlias As String = If(mTab.Groups(2).Success, mTab.Groups(2).Value, mTab.Groups(1).Value)
                    For Each oCol As DataColumn In Connection.ColonneTabella(mTab.Groups(1).Value)
                        vQualif.Add(sAlias)
                    Next
                Next
            Else
                For Each sVoce As String In mSel.Groups(1).Value.Split(","c)
                    Dim mVoce As Match = Regex.Match(sVoce.Trim(), "^(\w+)\.\w+$")
                    vQualif.Add(If(mVoce.Success, mVoce.Groups(1).Value, Nothing))
                Next
            End If
            Dim vOriginali As String() = CType(vNomi.Clone(), String())
            For i As Integer = 0 To vNomi.Length - 1
                Dim sNome As String = vNomi(i)
                If vOriginali.Count(Function(x) String.Equals(x, sNome, StringComparison.OrdinalIgnoreCase)) > 1 Then
                    Dim sQualif As String = If(vQualif.Count = vNomi.Length, vQualif(i), Nothing)
                    vNomi(i) = If(sQualif IsNot Nothing, sQualif & "." & sNome, sNome & i.ToString())
                End If
            Next
            Return vNomi
        End Function
    End Class

    ' risultato di una SELECT, letto tutto subito (così la connessione resta libera)
    Public Class OleDbDataReader
        Implements IDisposable

        Friend ReadOnly Tabella As New DataTable
        Private nRiga As Integer = -1

        Friend Sub New(ByVal r As SqliteDataReader, ByVal vNomi As String())
            Dim vRighe As New List(Of Object())
            While r.Read()
                Dim vValori(r.FieldCount - 1) As Object
                For i As Integer = 0 To r.FieldCount - 1
                    vValori(i) = Valore(r, i)
                Next
                vRighe.Add(vValori)
            End While
            For i As Integer = 0 To vNomi.Length - 1
                Dim oTipo As Type = OleDbConnection.TipoDichiarato(r.GetDataTypeName(i))
                If oTipo Is Nothing Then oTipo = TipoDaiValori(vRighe, i)
                Tabella.Columns.Add(vNomi(i), oTipo)
            Next
            For Each vValori As Object() In vRighe
                For i As Integer = 0 To vValori.Length - 1
                    If vValori(i) IsNot DBNull.Value AndAlso vValori(i).GetType() IsNot Tabella.Columns(i).DataType Then
                        Try
                            vValori(i) = Convert.ChangeType(vValori(i), Tabella.Columns(i).DataType, CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            vValori(i) = DBNull.Value
                        End Try
                    End If
                Next
                Tabella.Rows.Add(vValori)
            Next
            Tabella.AcceptChanges()
        End Sub

        ' valore di una colonna: le date (numeri OLE Automation) diventano DateTime
        Private Shared Function Valore(ByVal r As SqliteDataReader, ByVal i As Integer) As Object
            If r.IsDBNull(i) Then Return DBNull.Value
            If OleDbConnection.TipoDichiarato(r.GetDataTypeName(i)) Is GetType(DateTime) Then
                Try
                    Return DateTime.FromOADate(r.GetDouble(i))
                Catch ex As InvalidCastException
                    Dim d As DateTime
                    If DateTime.TryParse(r.GetString(i), d) Then Return d
                    Return DBNull.Value
                End Try
            End If
            Try
                Dim v As Object = r.GetValue(i)
                If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                Return v
            Catch ex As Exception
                Return r.GetString(i)
            End Try
        End Function

        Private Shared Function TipoDaiValori(ByVal vRighe As List(Of Object()), ByVal i As Integer) As Type
            Dim oTipo As Type = Nothing
            For Each vValori As Object() In vRighe
                If vValori(i) Is DBNull.Value Then Continue For
                Dim oQuesto As Type = vValori(i).GetType()
                If oTipo Is Nothing OrElse oTipo Is GetType(Integer) Then
                    oTipo = oQuesto
                ElseIf oTipo IsNot oQuesto AndAlso oQuesto IsNot GetType(Integer) Then
                    oTipo = GetType(String)
                End If
            Next
            Return If(oTipo, GetType(String))
        End Function

        Public ReadOnly Property FieldCount As Integer
            Get
                Return Tabella.Columns.Count
            End Get
        End Property

        Public Function Read() As Boolean
            nRiga += 1
            Return nRiga < Tabella.Rows.Count
        End Function

        Default Public ReadOnly Property Item(ByVal oColonna As Object) As Object
            Get
                Return Tabella.Rows(nRiga)(oColonna)
            End Get
        End Property

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand
        ' impostato da un OleDbCommandBuilder: Update ricava l'INSERT dalla SELECT
        Friend ConBuilder As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSql As String, ByVal oConnessione As OleDbConnection)
            SelectCommand = New OleDbCommand(sSql, oConnessione)
        End Sub

        Public Function Fill(ByVal ds As DataSet) As Integer
            Return Fill(ds, "Table")
        End Function

        ' come DbDataAdapter.Fill: le colonne mancanti si aggiungono alla tabella, le righe si accodano
        Public Function Fill(ByVal ds As DataSet, ByVal sTabella As String) As Integer
            ' The connection must already be open, because the SELECT runs directly on
            ' Connection.Sqlite. DbDataAdapter.Fill opens a closed connection by itself and closes
            ' it again afterwards.
            Dim oRis As DataTable = SelectCommand.ExecuteReader().Tabella
            Dim oDest As DataTable = If(ds.Tables.Contains(sTabella), ds.Tables(sTabella), ds.Tables.Add(sTabella))
            For Each oCol As DataColumn In oRis.Columns
                If Not oDest.Columns.Contains(oCol.ColumnName) Then oDest.Columns.Add(oCol.ColumnName, oCol.DataType)
            Next
            For Each oRiga As DataRow In oRis.Rows
                Dim oNuova As DataRow = oDest.NewRow()
                For Each oCol As DataColumn In oRis.Columns
                    oNuova(oCol.ColumnName) = oRiga(oCol)
                Next
                oDest.Rows.Add(oNuova)
                oNuova.AcceptChanges()
            Next
            Return oRis.Rows.Count
        End Function

        Public Function FillSchema(ByVal ds As DataSet, ByVal tipo As SchemaType) As DataTable()
            ' The SchemaType argument is ignored, and the table is always named Table. Only column
            ' names and types are copied, and the full query is executed to get them.
            ' DbDataAdapter.FillSchema applies table mappings according to SchemaType and also
            ' sets primary keys and constraints from the provider's key information.
            Dim oRis As DataTable = SelectCommand.ExecuteReader().Tabella.Clone()
            oRis.TableName = "Table"
            ds.Merge(oRis, False, MissingSchemaAction.Add)
            Return {ds.Tables("Table")}
        End Function

        ' senza InsertCommand/UpdateCommand/DeleteCommand, come OleDb, non si può salvare nessuna modifica
        Public Function Update(ByVal ds As DataSet) As Integer
            If ds.HasChanges() Then Throw New InvalidOperationException("Update requires a valid InsertCommand, UpdateCommand or DeleteCommand.")
            Return 0
        End Function

        ' le righe nuove della tabella vanno nella tabella della SELECT (INSERT del CommandBuilder),
        ' colonne per nome, nella transazione della connessione
        Public Function Update(ByVal dt As DataTable) As Integer
            Dim vRighe As List(Of DataRow) = dt.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Unchanged).ToList()
            If vRighe.Count = 0 Then Return 0
            ' Only rows in the Added state can be saved; a modified or deleted row throws even
            ' when an OleDbCommandBuilder was attached. With the real builder, UPDATE and DELETE
            ' commands are also generated for a single-table SELECT that returns a key.
            If Not ConBuilder OrElse vRighe.Any(Function(r) r.RowState <> DataRowState.Added) Then
                Throw New InvalidOperationException("Update requires a valid InsertCommand, UpdateCommand or DeleteCommand.")
            End If
            ' The target table is the first word after FROM in the SELECT text. For a join, only
            ' the first table receives the rows.
            Dim sTabella As String = Regex.Match(SelectCommand.CommandText, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
            Dim vColonne As List(Of String) = dt.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList()
            Dim sIns As String = "INSERT INTO " & sTabella & " (" & String.Join(", ", vColonne) & ") VALUES (" & String.Join(", ", vColonne.Select(Function(c) "?")) & ")"
            For Each oRiga As DataRow In vRighe
                Using c As New OleDbCommand(sIns, SelectCommand.Connection)
                    For Each sColonna As String In vColonne
                        c.Parameters.AddWithValue("?", oRiga(sColonna))
                    Next
                    c.ExecuteNonQuery()
                End Using
                oRiga.AcceptChanges()
            Next
            Return vRighe.Count
        End Function
    End Class

    ' OleDbCommandBuilder: con una SELECT di una sola tabella, l'adattatore salva le righe nuove
    Public Class OleDbCommandBuilder
        Public Sub New(ByVal oAdattatore As OleDbDataAdapter)
            ' Creating the builder only sets a flag on the adapter, which Update(DataTable)
            ' checks. The real OleDbCommandBuilder generates INSERT, UPDATE and DELETE commands
            ' for the adapter from the SELECT's metadata.
            oAdattatore.ConBuilder = True
        End Sub
    End Class

    ' traduzione dell'SQL di Jet in SQL di SQLite
    Friend Module TraduttoreJet
        Private ReadOnly rxDataItaliana As New Regex("^\s*(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2})[:.](\d{2})(?:[:.](\d{2}))?)?\s*$")
        Private ReadOnly rxDataJet As New Regex("^\s*(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2}))?)?\s*$")

        Private Enum TipoTok
            Testo
            Data
            Parola
            Altro
            Spazio
        End Enum

        Private Structure Token
            Dim Tipo As TipoTok
            Dim Valore As String
        End Structure

        Public Function Traduci(ByVal sSql As String, ByVal oColonneData As HashSet(Of String)) As String
            Dim vTok As List(Of Token) = Scomponi(sSql)
            Dim vColInsert As List(Of String) = ColonneInsert(vTok)
            Dim sb As New StringBuilder
            Dim nValore As Integer = -1, nLivello As Integer = 0, bInValues As Boolean = False
            For i As Integer = 0 To vTok.Count - 1
                Dim t As Token = vTok(i)
                Select Case t.Tipo
                    Case TipoTok.Testo
                        Dim sColonna As String = If(bInValues AndAlso nLivello = 1 AndAlso vColInsert IsNot Nothing AndAlso nValore < vColInsert.Count, vColInsert(nValore), ColonnaConfrontata(vTok, i))
                        Dim nData As Double
                        If sColonna IsNot Nothing AndAlso oColonneData.Contains(sColonna) AndAlso DataNumero(rxDataItaliana, t.Valore, 1, 2, nData) Then
                            sb.Append(nData.ToString(CultureInfo.InvariantCulture))
                        Else
                            sb.Append("'" & t.Valore.Replace("'", "''") & "'")
                        End If
                    Case TipoTok.Data
                        Dim nData As Double
                        If Not DataNumero(rxDataJet, t.Valore, 2, 1, nData) Then Throw New OleDbException("Data non valida: #" & t.Valore & "#", -2147217913)
                        sb.Append(nData.ToString(CultureInfo.InvariantCulture))
                    Case TipoTok.Parola
                        If t.Valore.ToUpperInvariant() = "MID" AndAlso Prossimo(vTok, i).Valore = "(" Then
                            sb.Append("SUBSTR")
                        Else
                            If t.Valore.ToUpperInvariant() = "VALUES" Then bInValues = True : nLivello = 0
                            sb.Append(t.Valore)
                        End If
                    Case Else
                        If t.Valore = "+" AndAlso (Prossimo(vTok, i).Tipo = TipoTok.Testo OrElse Precedente(vTok, i).Tipo = TipoTok.Testo) Then
                            sb.Append("||")
                        Else
                            If t.Valore = "(" Then
                                nLivello += 1
                                If bInValues AndAlso nLivello = 1 Then nValore = 0
                            ElseIf t.Valore = ")" Then
                                nLivello -= 1
                            ElseIf t.Valore = "," AndAlso bInValues AndAlso nLivello = 1 Then
                                nValore += 1
                            End If
                            sb.Append(t.Valore)
                        End If
                End Select
            Next
            Return sb.ToString()
        End Function

        ' testo in "..." o '...' (raddoppio per la virgoletta), #data#, parole, spazi, altri caratteri
        Private Function Scomponi(ByVal s As String) As List(Of Token)
            Dim v As New List(Of Token)
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = """"c OrElse c = "'"c Then
                    Dim sb As New StringBuilder
                    i += 1
                    While i < s.Length
                        If s(i) = c Then
                            If i + 1 < s.Length AndAlso s(i + 1) = c Then
                                sb.Append(c) : i += 2 : Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(s(i)) : i += 1
                    End While
                    i += 1
                    v.Add(New Token With {.Tipo = TipoTok.Testo, .Valore = sb.ToString()})
                ElseIf c = "#"c AndAlso s.IndexOf("#"c, i + 1) > i Then
                    Dim nFine As Integer = s.IndexOf("#"c, i + 1)
                    v.Add(New Token With {.Tipo = TipoTok.Data, .Valore = s.Substring(i + 1, nFine - i - 1)})
                    i = nFine + 1
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    Dim n As Integer = i
                    While n < s.Length AndAlso (Char.IsLetterOrDigit(s(n)) OrElse s(n) = "_"c OrElse s(n) = "."c)
                        n += 1
                    End While
                    v.Add(New Token With {.Tipo = TipoTok.Parola, .Valore = s.Substring(i, n - i)})
                    i = n
                ElseIf Char.IsWhiteSpace(c) Then
                    v.Add(New Token With {.Tipo = TipoTok.Spazio, .Valore = c})
                    i += 1
                ElseIf (c = "<"c OrElse c = ">"c) AndAlso i + 1 < s.Length AndAlso (s(i + 1) = "="c OrElse s(i + 1) = ">"c) Then
                    v.Add(New Token With {.Tipo = TipoTok.Altro, .Valore = s.Substring(i, 2)})
                    i += 2
                Else
                    v.Add(New Token With {.Tipo = TipoTok.Altro, .Valore = c})
                    i += 1
                End If
            End While
            Return v
        End Function

        ' INSERT INTO t (c1, c2, ...) VALUES (...): nomi delle colonne, in ordine
        Private Function ColonneInsert(ByVal vTok As List(Of Token)) As List(Of String)
            Dim vParole = vTok.Where(Function(t) t.Tipo <> TipoTok.Spazio).ToList()
            If vParole.Count < 4 OrElse vParole(0).Valore.ToUpperInvariant() <> "INSERT" OrElse vParole(3).Valore <> "(" Then Return Nothing
            Dim v As New List(Of String)
            For n As Integer = 4 To vParole.Count - 1
                If vParole(n).Valore = ")" Then Return v
                If vParole(n).Tipo = TipoTok.Parola Then v.Add(vParole(n).Valore.ToUpperInvariant())
            Next
            Return Nothing
        End Function

        ' colonna confrontata o assegnata al testo in posizione i (COLONNA = "x", A.COLONNA >= "x")
        Private Function ColonnaConfrontata(ByVal vTok As List(Of Token), ByVal i As Integer) As String
            Dim tOp As Token = Precedente(vTok, i)
            If tOp.Tipo <> TipoTok.Altro OrElse Not {"=", "<", ">", "<=", ">=", "<>"}.Contains(tOp.Valore) Then Return Nothing
            Dim j As Integer = i - 1
            While j >= 0 AndAlso vTok(j).Tipo = TipoTok.Spazio
                j -= 1
            End While
            Dim tCol As Token = Precedente(vTok, j)
            If tCol.Tipo <> TipoTok.Parola Then Return Nothing
            Dim sCol As String = tCol.Valore.ToUpperInvariant()
            Return sCol.Substring(sCol.LastIndexOf("."c) + 1)
        End Function

        Private Function Precedente(ByVal vTok As List(Of Token), ByVal i As Integer) As Token
            For j As Integer = i - 1 To 0 Step -1
                If vTok(j).Tipo <> TipoTok.Spazio Then Return vTok(j)
            Next
            Return New Token With {.Tipo = TipoTok.Spazio, .Valore = ""}
        End Function

        Private Function Prossimo(ByVal vTok As List(Of Token), ByVal i As Integer) As Token
            For j As Integer = i + 1 To vTok.Count - 1
                If vTok(j).Tipo <> TipoTok.Spazio Then Return vTok(j)
            Next
            Return New Token With {.Tipo = TipoTok.Spazio, .Valore = ""}
        End Function

        ' data del testo (giorno e mese nei gruppi indicati) come numero OLE Automation
        Private Function DataNumero(ByVal rx As Regex, ByVal s As String, ByVal nGiorno As Integer, ByVal nMese As Integer, ByRef nData As Double) As Boolean
            Dim m As Match = rx.Match(s)
            If Not m.Success Then Return False
            Try
                Dim d As New DateTime(CInt(m.Groups(3).Value), CInt(m.Groups(nMese).Value), CInt(m.Groups(nGiorno).Value),
                                      If(m.Groups(4).Success, CInt(m.Groups(4).Value), 0), If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0),
                                      If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0))
                nData = d.ToOADate()
                Return True
            Catch ex As ArgumentOutOfRangeException
                Return False
            End Try
        End Function
    End Module
End Namespace
