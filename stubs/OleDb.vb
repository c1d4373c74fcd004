' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 OLE DB provider (Access .mdb files),
' which Mono does not implement. Only the members the code calls; the work is handed to SQLite
' through Mono.Data.Sqlite. The .mdb file is an SQLite file. Jet SQL is turned into SQLite SQL
' when a command text is set. SQLite here cannot encrypt, so the database password is kept in the
' table JetKennwort of the file itself and checked on Open as Jet does.
Imports System.Collections.Generic
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

	Public NotInheritable Class OleDbSchemaGuid
		Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
	End Class

	Public Class OleDbConnection
		Implements IDisposable

		Friend ReadOnly Sqlite As New SqliteConnection
		Friend Transaktion As OleDbTransaction
		Private _ConnectionString As String = ""

		Public Property ConnectionString() As String
			Get
				Return _ConnectionString
			End Get
			Set(ByVal Value As String)
				' The value is stored without parsing or checks. OleDbConnection parses it on
				' assignment and throws InvalidOperationException when it is set on an open
				' connection.
				_ConnectionString = Value
			End Set
		End Property

		Public ReadOnly Property State() As ConnectionState
			Get
				Return Sqlite.State
			End Get
		End Property

		''' <summary>Liest Data Source und Jet OLEDB:Database Password aus einer Jet-Verbindungszeichenfolge.</summary>
		Friend Shared Sub Zerlegen(ByVal Verbindung As String, ByRef Pfad As String, ByRef Kennwort As String)
			Dim b As New DbConnectionStringBuilder
			b.ConnectionString = Verbindung
			Dim o As Object = Nothing
			Pfad = If(b.TryGetValue("Data Source", o), CStr(o), "")
			Kennwort = If(b.TryGetValue("Jet OLEDB:Database Password", o), CStr(o), "")
			If IO.Path.DirectorySeparatorChar = "/"c Then Pfad = Pfad.Replace("\"c, "/"c)
		End Sub

		Private Shared Function GespeichertesKennwort(ByVal c As SqliteConnection) As String
			Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE name='JetKennwort'", c)
				If cmd.ExecuteScalar() Is Nothing Then Return ""
				cmd.CommandText = "SELECT Kennwort FROM JetKennwort"
				Return Convert.ToString(cmd.ExecuteScalar())
			End Using
		End Function

		Public Sub Open()
			Dim Pfad As String = "", Kennwort As String = ""
			Zerlegen(_ConnectionString, Pfad, Kennwort)
			Sqlite.ConnectionString = "Data Source=" & Pfad & ";FailIfMissing=True"
			Sqlite.Open()
			Dim Gespeichert As String = GespeichertesKennwort(Sqlite)
			' Wie Jet: eine Datei ohne Kennwort öffnet mit jedem Kennwort.
			If Gespeichert <> "" AndAlso Gespeichert <> Kennwort Then
				Sqlite.Close()
				' This is a plain Exception, where OleDb raises OleDbException, so a Catch for
				' OleDbException does not see a wrong password here.
				Throw New Exception("Not a valid password.")
			End If
		End Sub

		''' <summary>Schreibt die offene Datenbank verdichtet in die Zieldatei (für JRO.CompactDatabase).</summary>
		Friend Sub KomprimierenNach(ByVal ZielVerbindung As String)
			Dim Pfad As String = "", Kennwort As String = ""
			Zerlegen(ZielVerbindung, Pfad, Kennwort)
			Using cmd As New SqliteCommand("VACUUM INTO @ziel", Sqlite)
				cmd.Parameters.AddWithValue("@ziel", Pfad)
				cmd.ExecuteNonQuery()
			End Using
			Using Ziel As New SqliteConnection("Data Source=" & Pfad & ";FailIfMissing=True")
				Ziel.Open()
				Using cmd As New SqliteCommand("CREATE TABLE IF NOT EXISTS JetKennwort (Kennwort TEXT)", Ziel)
					cmd.ExecuteNonQuery()
					cmd.CommandText = "DELETE FROM JetKennwort"
					cmd.ExecuteNonQuery()
					cmd.CommandText = "INSERT INTO JetKennwort (Kennwort) VALUES (@k)"
					cmd.Parameters.AddWithValue("@k", Kennwort)
					cmd.ExecuteNonQuery()
				End Using
			End Using
		End Sub

		Public Function BeginTransaction() As OleDbTransaction
			If Transaktion IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
			Transaktion = New OleDbTransaction(Me, Sqlite.BeginTransaction())
			Return Transaktion
		End Function

		Public Sub Close()
			' Jet verwirft beim Schließen eine offene Transaktion.
			If Transaktion IsNot Nothing Then Transaktion.Rollback()
			Sqlite.Close()
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Close()
			Sqlite.Dispose()
		End Sub

		''' <summary>Nur Tabellen und Sichten (TABLE_TYPE 'TABLE' / 'VIEW'); Einschränkungen 3 (Name) und 4 (Typ).</summary>
		Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
			Dim dt As New DataTable
			Using cmd As New SqliteCommand("SELECT name AS TABLE_NAME, upper(type) AS TABLE_TYPE FROM sqlite_master" & _
			  " WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%' AND name <> 'JetKennwort'" & _
			  " AND (@n IS NULL OR name = @n) AND (@t IS NULL OR upper(type) = @t)", Sqlite)
				' The schema Guid is ignored, and the table has only TABLE_NAME and TABLE_TYPE.
				' OleDb also returns columns such as TABLE_CATALOG, TABLE_SCHEMA and DESCRIPTION.
				cmd.Parameters.AddWithValue("@n", If(restrictions IsNot Nothing AndAlso restrictions.Length > 2, restrictions(2), Nothing))
				cmd.Parameters.AddWithValue("@t", If(restrictions IsNot Nothing AndAlso restrictions.Length > 3, restrictions(3), Nothing))
				dt.Load(cmd.ExecuteReader())
			End Using
			Return dt
		End Function
	End Class

	Public Class OleDbTransaction
		Private _Connection As OleDbConnection
		Friend ReadOnly Sqlite As SqliteTransaction

		Friend Sub New(ByVal c As OleDbConnection, ByVal t As SqliteTransaction)
			_Connection = c
			Sqlite = t
		End Sub

		''' <summary>Nothing, sobald die Transaktion bestätigt, zurückgesetzt oder die Verbindung geschlossen ist.</summary>
		Public ReadOnly Property Connection() As OleDbConnection
			Get
				Return _Connection
			End Get
		End Property

		Public Sub Commit()
			Beenden(True)
		End Sub

		Public Sub Rollback()
			Beenden(False)
		End Sub

		Private Sub Beenden(ByVal Bestaetigen As Boolean)
			If _Connection Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
			If Bestaetigen Then Sqlite.Commit() Else Sqlite.Rollback()
			_Connection.Transaktion = Nothing
			_Connection = Nothing
		End Sub
	End Class

	Public Class OleDbCommand
		Implements IDisposable

		Friend ReadOnly Sqlite As SqliteCommand
		Private _CommandText As String = ""
		Private _Connection As OleDbConnection
		Private _Transaction As OleDbTransaction

		Public Sub New()
			Sqlite = New SqliteCommand
		End Sub

		Public Sub New(ByVal sql As String, ByVal c As OleDbConnection)
			Me.New()
			CommandText = sql
			Connection = c
		End Sub

		Public Sub New(ByVal sql As String, ByVal c As OleDbConnection, ByVal t As OleDbTransaction)
			Me.New(sql, c)
			Transaction = t
		End Sub

		''' <summary>Für die Befehle des CommandBuilders, die schon SQLite sprechen.</summary>
		Friend Sub New(ByVal cmd As SqliteCommand, ByVal c As OleDbConnection)
			Sqlite = cmd
			_CommandText = cmd.CommandText
			_Connection = c
		End Sub

		Public Property CommandText() As String
			Get
				Return _CommandText
			End Get
			Set(ByVal Value As String)
				_CommandText = Value
				Sqlite.CommandText = JetNachSqlite(Value)
			End Set
		End Property

		Public Property CommandType() As CommandType
			Get
				Return Sqlite.CommandType
			End Get
			Set(ByVal Value As CommandType)
				Sqlite.CommandType = Value
			End Set
		End Property

		Public Property Connection() As OleDbConnection
			Get
				Return _Connection
			End Get
			Set(ByVal Value As OleDbConnection)
				_Connection = Value
			End Set
		End Property

		Public Property Transaction() As OleDbTransaction
			Get
				Return _Transaction
			End Get
			Set(ByVal Value As OleDbTransaction)
				_Transaction = Value
			End Set
		End Property

		''' <summary>Parameter werden wie bei Jet nach ihrer Stellung ('?') gebunden, die Namen zählen nicht.</summary>
		Public ReadOnly Property Parameters() As SqliteParameterCollection
			Get
				' This returns a SqliteParameterCollection, not an OleDbParameterCollection, so
				' callers add SqliteParameter objects; OleDbParameter and OleDbType don't exist in
				' this stub.
				Return Sqlite.Parameters
			End Get
		End Property

		''' <summary>Überträgt Verbindung und (noch offene) Transaktion auf den SQLite-Befehl.</summary>
		Friend Function Bereit() As SqliteCommand
			Sqlite.Connection = If(_Connection Is Nothing, Nothing, _Connection.Sqlite)
			If Sqlite.Connection IsNot Nothing Then
				' A command without a transaction runs without complaint on a connection that has
				' an open one; OleDbCommand throws InvalidOperationException in that case.
				If _Transaction Is Nothing OrElse _Transaction.Connection Is Nothing Then
					Sqlite.Transaction = Nothing
				Else
					Sqlite.Transaction = _Transaction.Sqlite
				End If
			End If
			Return Sqlite
		End Function

		Public Function ExecuteNonQuery() As Integer
			Return Bereit().ExecuteNonQuery()
		End Function

		Public Function ExecuteScalar() As Object
			Return Bereit().ExecuteScalar()
		End Function

		Public Function ExecuteReader() As OleDbDataReader
			Return New OleDbDataReader(Bereit().ExecuteReader())
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			Sqlite.Dispose()
		End Sub

#Region " Jet-SQL -> SQLite "
		Private Shared Function IstName(ByVal t As String) As Boolean
			Return t.Length > 0 AndAlso (Char.IsLetter(t(0)) OrElse t(0) = "_"c)
		End Function

		Private Shared Function Naechstes(ByVal t As List(Of String), ByVal i As Integer, ByVal Schritt As Integer) As Integer
			i += Schritt
			While i >= 0 AndAlso i < t.Count AndAlso t(i).Trim() = ""
				i += Schritt
			End While
			Return i
		End Function

		Private Shared Function Klammer(ByVal t As List(Of String), ByVal i As Integer, ByVal Schritt As Integer) As Integer
			Dim Tiefe As Integer = 0
			Do
				If t(i) = "(" Then
					Tiefe += Schritt
				ElseIf t(i) = ")" Then
					Tiefe -= Schritt
				End If
				If Tiefe = 0 Then Return i
				i += Schritt
			Loop
		End Function

		''' <summary>
		''' Übersetzt: "..." und #m/d/yyyy# in SQLite-Literale, DELETE * FROM, DELETE FROM T Alias (ohne AS),
		''' IIf mit 2 Argumenten, cstr(x), counter (CREATE TABLE) und &amp; (Verkettung, NULL als '').
		''' </summary>
		Friend Shared Function JetNachSqlite(ByVal sql As String) As String
			If sql Is Nothing Then Return Nothing
			Dim t As New List(Of String)
			Dim i As Integer = 0
			While i < sql.Length
				Dim c As Char = sql(i)
				Dim j As Integer = i + 1
				If c = "'"c OrElse c = """"c OrElse c = "#"c OrElse c = "["c Then
					Dim Ende As Char = If(c = "["c, "]"c, c)
					Do
						Dim k As Integer = sql.IndexOf(Ende, j)
						j = If(k < 0, sql.Length, k + 1)
						' verdoppelte Anführungszeichen gehören zum Literal
						If k < 0 OrElse Ende = "#"c OrElse Ende = "]"c OrElse j >= sql.Length OrElse sql(j) <> Ende Then Exit Do
						j += 1
					Loop
				ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c Then
					While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "."c)
						j += 1
					End While
				ElseIf Char.IsWhiteSpace(c) Then
					While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
						j += 1
					End While
				End If
				Dim s As String = sql.Substring(i, j - i)
				If c = """"c AndAlso s.Length > 1 Then
					s = "'" & s.Substring(1, s.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
				ElseIf c = "#"c AndAlso s.Length > 1 Then
					s = "'" & Date.Parse(s.Substring(1, s.Length - 2), Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss") & "'"
				End If
				t.Add(s)
				i = j
			End While

			i = 0
			While i < t.Count
				Dim n As Integer = Naechstes(t, i, 1)
				If t(i).ToUpperInvariant() = "DELETE" AndAlso n < t.Count AndAlso t(n) = "*" Then
					t.RemoveAt(n)
					Continue While
				ElseIf t(i).ToUpperInvariant() = "DELETE" AndAlso n < t.Count AndAlso t(n).ToUpperInvariant() = "FROM" Then
					Dim a As Integer = Naechstes(t, Naechstes(t, n, 1), 1)
					If a < t.Count AndAlso IstName(t(a)) AndAlso t(a).ToUpperInvariant() <> "WHERE" AndAlso t(a).ToUpperInvariant() <> "AS" Then t.Insert(a, "AS ")
				ElseIf i + 1 < t.Count AndAlso t(i + 1) = "(" AndAlso t(i).ToUpperInvariant() = "IIF" Then
					Dim z As Integer = Klammer(t, i + 1, 1), Kommas As Integer = 0, k As Integer = i + 2
					While k < z
						If t(k) = "(" Then k = Klammer(t, k, 1)
						If t(k) = "," Then Kommas += 1
						k += 1
					End While
					If Kommas = 1 Then t.InsertRange(z, {",", "NULL"})
				ElseIf i + 1 < t.Count AndAlso t(i + 1) = "(" AndAlso t(i).ToUpperInvariant() = "CSTR" Then
					t.Insert(Klammer(t, i + 1, 1), " AS TEXT")
					t(i) = "CAST"
				ElseIf t(i).ToUpperInvariant() = "COUNTER" AndAlso t(0).ToUpperInvariant() = "CREATE" Then
					' Jet-Zähler: SQLite zählt nur im INTEGER PRIMARY KEY, ein Tabellenschlüssel wird dann UNIQUE
					t(i) = "INTEGER PRIMARY KEY AUTOINCREMENT"
					Dim p As Integer = t.FindIndex(Function(x) x.ToUpperInvariant() = "PRIMARY")
					If p > 0 Then t(p) = "UNIQUE" : t(Naechstes(t, p, 1)) = ""
				End If
				i += 1
			End While

			' a & b  ->  ifnull(a,'') || ifnull(b,'')
			i = t.IndexOf("&")
			While i >= 0
				Dim la As Integer = Naechstes(t, i, -1), le As Integer = la
				If t(la) = ")" Then
					la = Klammer(t, la, -1)
					If la > 0 AndAlso IstName(t(la - 1)) Then la -= 1
				End If
				Dim ra As Integer = Naechstes(t, i, 1), re As Integer = ra
				If t(ra) = "(" Then
					re = Klammer(t, ra, 1)
				ElseIf ra + 1 < t.Count AndAlso t(ra + 1) = "(" AndAlso IstName(t(ra)) Then
					re = Klammer(t, ra + 1, 1)
				End If
				t.InsertRange(re + 1, {",", "''", ")"})
				t.InsertRange(ra, {"ifnull", "("})
				t(i) = "||"
				t.InsertRange(le + 1, {",", "''", ")"})
				t.InsertRange(la, {"ifnull", "("})
				i = t.IndexOf("&")
			End While
			Return String.Join("", t)
		End Function
#End Region
	End Class

	''' <summary>
	''' Only Read, GetInt32 and Close exist here. There is no Dispose, Item or GetString as on
	''' OleDbDataReader.
	''' </summary>
	Public Class OleDbDataReader
		Private ReadOnly Sqlite As SqliteDataReader

		Friend Sub New(ByVal r As SqliteDataReader)
			Sqlite = r
		End Sub

		Public Function Read() As Boolean
			Return Sqlite.Read()
		End Function

		Public Function GetInt32(ByVal i As Integer) As Integer
			' The value is converted, so a text "42" reads as 42. OleDbDataReader.GetInt32 does no
			' conversion and throws InvalidCastException for other types.
			Return Convert.ToInt32(Sqlite.GetValue(i))
		End Function

		Public Sub Close()
			Sqlite.Close()
		End Sub
	End Class

	Public Class OleDbDataAdapter
		Implements IDisposable

		Friend ReadOnly Sqlite As New SqliteDataAdapter
		Private _SelectCommand, _InsertCommand, _UpdateCommand As OleDbCommand

		Public Sub New()
		End Sub

		Public Sub New(ByVal SelectCommand As OleDbCommand)
			Me.SelectCommand = SelectCommand
		End Sub

		Public Sub New(ByVal sql As String, ByVal c As OleDbConnection)
			Me.SelectCommand = New OleDbCommand(sql, c)
		End Sub

		Public Property SelectCommand() As OleDbCommand
			Get
				Return _SelectCommand
			End Get
			Set(ByVal Value As OleDbCommand)
				_SelectCommand = Value
			End Set
		End Property

		Public Property InsertCommand() As OleDbCommand
			Get
				Return _InsertCommand
			End Get
			Set(ByVal Value As OleDbCommand)
				_InsertCommand = Value
			End Set
		End Property

		Public Property UpdateCommand() As OleDbCommand
			Get
				Return _UpdateCommand
			End Get
			Set(ByVal Value As OleDbCommand)
				_UpdateCommand = Value
			End Set
		End Property

		Public Property MissingSchemaAction() As MissingSchemaAction
			Get
				Return Sqlite.MissingSchemaAction
			End Get
			Set(ByVal Value As MissingSchemaAction)
				Sqlite.MissingSchemaAction = Value
			End Set
		End Property

		''' <summary>
		''' Überträgt die Befehle auf den SQLite-Adapter und öffnet wie ein DataAdapter eine geschlossene
		''' Verbindung nur für die Dauer des Aufrufs.
		''' </summary>
		Friend Function Ausfuehren(Of T)(ByVal f As Func(Of T)) As T
			Sqlite.SelectCommand = If(_SelectCommand Is Nothing, Nothing, _SelectCommand.Bereit())
			Sqlite.InsertCommand = If(_InsertCommand Is Nothing, Nothing, _InsertCommand.Bereit())
			Sqlite.UpdateCommand = If(_UpdateCommand Is Nothing, Nothing, _UpdateCommand.Bereit())
			' With no command set, this throws NullReferenceException, where OleDbDataAdapter.Fill
			' reports a missing SelectCommand with InvalidOperationException.
			Dim c As OleDbConnection = If(_SelectCommand, If(_InsertCommand, _UpdateCommand)).Connection
			Dim Oeffnen As Boolean = c.State = ConnectionState.Closed
			If Oeffnen Then c.Open()
			Try
				Return f()
			Finally
				If Oeffnen Then c.Close()
			End Try
		End Function

		Public Function Fill(ByVal ds As DataSet) As Integer
			Return Ausfuehren(Function() Sqlite.Fill(ds))
		End Function

		Public Function Fill(ByVal ds As DataSet, ByVal Tabelle As String) As Integer
			Return Ausfuehren(Function() Sqlite.Fill(ds, Tabelle))
		End Function

		Public Function Fill(ByVal dt As DataTable) As Integer
			Return Ausfuehren(Function() Sqlite.Fill(dt))
		End Function

		Public Function Update(ByVal ds As DataSet, ByVal Tabelle As String) As Integer
			Return Ausfuehren(Function() Sqlite.Update(ds, Tabelle))
		End Function

		Public Function Update(ByVal dt As DataTable) As Integer
			Return Ausfuehren(Function() Sqlite.Update(dt))
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			Sqlite.Dispose()
		End Sub
	End Class

	''' <summary>
	''' Erzeugt INSERT/UPDATE zum SELECT des Adapters; fehlende Befehle entstehen wie bei Jet während
	''' Update. UPDATE sucht die Zeile nur über den Primärschlüssel.
	''' </summary>
	Public Class OleDbCommandBuilder
		Private ReadOnly da As OleDbDataAdapter
		Private ReadOnly Sqlite As SqliteCommandBuilder

		Public Sub New(ByVal adapter As OleDbDataAdapter)
			da = adapter
			Sqlite = New SqliteCommandBuilder(adapter.Sqlite)
			' The UPDATE finds rows by key alone, unlike OleDb's default
			' CompareAllSearchableValues. A row changed in the meantime is therefore overwritten
			' instead of raising DBConcurrencyException.
			Sqlite.ConflictOption = ConflictOption.OverwriteChanges
		End Sub

		Public Function GetInsertCommand() As OleDbCommand
			Return New OleDbCommand(da.Ausfuehren(Function() Sqlite.GetInsertCommand()), da.SelectCommand.Connection)
		End Function

		Public Function GetUpdateCommand() As OleDbCommand
			Return New OleDbCommand(da.Ausfuehren(Function() Sqlite.GetUpdateCommand()), da.SelectCommand.Connection)
		End Function
	End Class

End Namespace
