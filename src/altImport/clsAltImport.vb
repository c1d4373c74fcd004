' Copies records from an older Jet database file into the current database, through a clone of the
' session user's database adapter. A tmpImport table in the old file maps each old ID and kind to
' its new ID. The get queries return only rows without a mapping, so an interrupted import resumes
' where it stopped, and skipped rows are mapped to -1. ImportStarten checks a hash of that table
' against the value stored in the new database, then runs one worker per kind on a background
' thread. The workers share ProcessType, Anhalten and ProcessInfo, and look up owners and profiles
' through earlier mappings, so the order of runs matters.
Imports System.Security.Principal
Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen

Namespace altImport
Public Class clsAltImport
    Implements IDisposable

#Region " Member "
    'Member
    Private sm As clsSessionMan
    ''' <summary>
    ''' Clone of the session user's database adapter. Every write into the new database, each rights
    ''' transaction, the stored AltImportHash and the AlteDatenImportiert flag go through this
    ''' instance.
    ''' </summary>
    Private meltenorDB As clsDbAdapter
    Private benutzer As clsBenutzer
    ''' <summary>
    ''' Branches of the new database, loaded on first use by the Branche property and then filtered
    ''' repeatedly by brancheExists.
    ''' </summary>
    Private _Branche As DataTable
    Public Const DBPfad As String = "\..\..\alteDB\meltenor.mdb"

    ''' <summary>
    ''' UI culture of the thread that called ImportStarten. The workers run on a pool thread started
    ''' by BeginInvoke, so they read this field to localize their result messages.
    ''' </summary>
    Private cult As System.Globalization.CultureInfo
    ''' <summary>
    ''' Windows identity of the caller, captured in ImportStarten; setWindowsImpersonationContext
    ''' lets the worker thread run under it.
    ''' </summary>
    Private myIdentity As WindowsIdentity

    ''' <summary>
    ''' The kinds of old records handled here. objektToTabelle turns each one into the tabelle text
    ''' of tmpImport, and oNothing doubles as the "no import running" state of ProcessType.
    ''' </summary>
    Public Enum Objekte
        oBenutzer = 0
        oFirma
        oKlient
        oAnforderung
        oFaehigkeit
        oVergleich
        oNothing
    End Enum

    ''' <summary>
    ''' Shared counter of mappings actually written by objektEinordnen since the last ImportStarten;
    ''' rows rejected because an ID is empty are not counted.
    ''' </summary>
    Public Shared wurdeImportiert As Integer
    ''' <summary>
    ''' Shared across all instances. It holds the concatenation of every tmpImport row, and its Hash
    ''' is compared with the value stored in the new database.
    ''' </summary>
    Private Shared _altImportHash As nornetia.Hilfsklassen.clsVerschluesselteString
    ''' <summary>
    ''' Time at which ImportStarten last launched a worker.
    ''' </summary>
    Public Shared ImportBeginn As Date

    ''' <summary>
    ''' Builds the value from tmpImport on first access, so objektEinordnen can extend it even when
    ''' no earlier call has filled it.
    ''' </summary>
    Private ReadOnly Property altImportHash() As nornetia.Hilfsklassen.clsVerschluesselteString
        Get
            If IsNothing(_altImportHash) Then
                ' daten aus der DB holen
                createImportHash()
            End If
            Return _altImportHash
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the hash input from tmpImport in insertion order, appending altID, the first two
    ''' letters of tabelle and neuID for each row. This is the same format objektEinordnen appends,
    ''' so a rebuilt value equals the incrementally grown one. Example: altID "12", tabelle "firma",
    ''' neuID "345" gives "12fi345". The six kind names and "nothing" all differ in their first two
    ''' letters.
    ''' </summary>
    Private Sub createImportHash()
        Dim dt As DataTable
        Dim Row As DataRow
        Dim val As String = ""

        ' While a worker is running, the in-memory value is being extended row by row and must not
        ' be replaced.
        If ProcessType <> Objekte.oNothing Then Exit Sub
        If IsNothing(_altImportHash) Then
            _altImportHash = New nornetia.Hilfsklassen.clsVerschluesselteString
        End If

        ' id is a counter column, so ordering by it reproduces the order in which objektEinordnen
        ' inserted the rows.
        dt = getTable("select altID, tabelle, neuID from tmpImport order by id")
        For Each Row In dt.Rows
            val = val & Row.Item(0).ToString & Row.Item(1).ToString.Substring(0, 2) & Row.Item(2).ToString
        Next

        ' Mapping rows without a stored hash in the new database count as a broken seal. This
        ' check also guarantees that tmpImport is empty whenever the stored hash is empty.
        If val <> "" And meltenorDB.AltImportHash = "" Then
            ' wenn der hash _nicht_ vorhanden iss, dann darf tmpImport nicht vorhanden sein
            Throw New clsMeltenorException("FMSiegelStimmtNicht")
        End If

        _altImportHash.Wert = val

    End Sub

    ''' <summary>
    ''' Compares the hash stored in the new database with the one computed from tmpImport. An empty
    ''' stored value passes, which is the state before the first import run.
    ''' </summary>
    Private Sub testImportHash()

        Dim value As String = meltenorDB.AltImportHash
        If value <> "" And value <> altImportHash.Hash Then
            Throw New clsMeltenorException("FMSiegelStimmtNicht")
        End If
    End Sub

    ''' <summary>
    ''' Result or status text of the last worker. It is an HTML fragment joined with "&lt;br&gt;"
    ''' that names the record being processed when an error stopped the run.
    ''' </summary>
    Public Shared ReadOnly Property ProcessInfo() As String
        Get
            Return _ProcessInfo
        End Get
    End Property

    Private Delegate Sub MyDelegate()
    Private Shared _ProcessInfo As String = ""
    ''' <summary>
    ''' Shared stop request. Each worker checks it before every row and throws
    ''' MImportWurdeAngehalten; setting ProcessType clears it again.
    ''' </summary>
    Public Shared Anhalten As Boolean = False
    ''' <summary>
    ''' oNothing means no worker is running; ImportStarten refuses to start while it holds any other
    ''' value.
    ''' </summary>
    Private Shared _ProcessType As Objekte = Objekte.oNothing
    Public Shared Property ProcessType() As Objekte
        Get
            Return _ProcessType
        End Get
        Set(ByVal Value As Objekte)
            Anhalten = False
            _ProcessType = Value
            ' Starting a real kind clears the previous message. Setting oNothing keeps it, so the
            ' last result stays readable after a run.
            If value <> Objekte.oNothing Then _ProcessInfo = ""
        End Set
    End Property
    ''' <summary>
    ''' Loaded once per instance from the session user's database, not from the cloned adapter.
    ''' </summary>
    Private ReadOnly Property Branche() As DataTable
        Get
            If IsNothing(_Branche) Then
                _Branche = sm.Benutzer.DB.getDTBranchen
            End If
            Return _Branche
        End Get
    End Property
    ''' <summary>
    ''' Each count runs the matching get query against the old database, so it is the number of
    ''' records still without a mapping. importBenutzer treats a user count of 0 as the end of the
    ''' whole import.
    ''' </summary>
    Public ReadOnly Property BenutzerAnzahl() As Integer
        Get
            Return getBenutzer.Rows.Count
        End Get
    End Property
    Public ReadOnly Property FirmenAnzahl() As Integer
        Get
            Return getFirmen.Rows.Count
        End Get
    End Property
    Public ReadOnly Property KlientenAnzahl() As Integer
        Get
            Return getKlienten.Rows.Count
        End Get
    End Property
    Public ReadOnly Property AnforderungenAnzahl() As Integer
        Get
            Return getAnforderungen.Rows.Count
        End Get
    End Property
    Public ReadOnly Property FaehigkeitenAnzahl() As Integer
        Get
            Return getFaehigkeiten.Rows.Count
        End Get
    End Property
    Public ReadOnly Property VergleichAnzahl() As Integer
        Get
            Return getVergleiche.Rows.Count
        End Get
    End Property
#End Region

#Region " Connection "
    ''' <summary>
    ''' One connection to the old database. Conn opens it on demand and every query method closes it
    ''' again through Dispose, so the instance stays usable after Dispose.
    ''' </summary>
    Private _Connection As New System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Opens the connection if needed before returning it, so callers never see a closed
    ''' connection.
    ''' </summary>
    Private ReadOnly Property Conn() As System.Data.OleDb.OleDbConnection
        Get
            Me.open()
            Return _Connection
        End Get
    End Property
    ''' <summary>
    ''' Returns True whenever it returns; a failing Open throws instead of returning False.
    ''' </summary>
    Private Function open() As Boolean
        Dim erg As Boolean = False
        If _Connection.State <> ConnectionState.Open Then
            _Connection.Open()
        End If
        erg = True
        Return erg
    End Function
    ''' <summary>
    ''' Errors while closing are swallowed so that the Finally blocks that call Dispose cannot
    ''' replace the original exception.
    ''' </summary>
    Private Sub close()
        Try
            If _Connection.State <> ConnectionState.Closed Then
                _Connection.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only closes the connection; the connection object is kept and is reopened by the next Conn
    ''' access.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(_Connection) Then
            Me.close()
        End If
    End Sub
#End Region

#Region " Branchen "
    ''' <summary>
    ''' Tests the branch name against the new database's branch table through its DefaultView.
    ''' Quotes are doubled for the filter literal, and the filter stays set after the call.
    ''' </summary>
    Private Function brancheExists(ByVal Branche As String) As Boolean
        Me.Branche.DefaultView.RowFilter = "Branche='" & sqlText(Branche) & "'"
        Return (Me.Branche.DefaultView.Count > 0)
    End Function
#End Region

    ''' <summary>
    ''' Order matters. tmpImport must exist before createImportHash reads it, and testImportHash
    ''' then throws FMSiegelStimmtNicht if the mapping table and the stored hash disagree, so a
    ''' mismatching old file fails at construction.
    ''' </summary>
    Public Sub New(ByVal aAccessPWD As String, ByVal aAccessPfad As String, ByVal aSm As clsSessionMan)

        Me._Connection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + aAccessPfad + _
            ";User ID=Admin;Jet OLEDB:Database Password=" & aAccessPWD & ";"

        sm = aSm
        ' The clone gives the import its own adapter for transactions, separate from the session
        ' user's live one.
        meltenorDB = aSm.Benutzer.DB.clone
        Me.benutzer = aSm.Benutzer
        createTempTable()
        createImportHash()
        testImportHash()

    End Sub

#Region " - das table zu fuellen "
    ''' <summary>
    ''' Runs a SELECT against the old database and returns the filled table. The Finally closes the
    ''' connection, so every call opens and closes it once, and exceptions propagate after the
    ''' close.
    ''' </summary>
    Public Function getTable(ByVal aSQL As String) As DataTable
        Dim dt As New DataTable
        Dim objCmd As System.Data.OleDb.OleDbCommand
        Dim objDa As System.Data.OleDb.OleDbDataAdapter

        Try
            objDa = New System.Data.OleDb.OleDbDataAdapter
            objCmd = New System.Data.OleDb.OleDbCommand(aSQL, Me.Conn)
            objDa.SelectCommand = objCmd
            objDa.Fill(dt)
        Finally
            Me.Dispose()
        End Try

        Return dt
    End Function
#End Region

#Region " Benutzer "

    ''' <summary>
    ''' Old users with no mapping row of kind "benutzer", i.e. those still to be assigned.
    ''' BenVorname is overwritten with a display text "BenutzerName, Vorname Zuname, Institution",
    ''' with empty parts left blank.
    ''' </summary>
    Public Function getBenutzer() As DataTable
        Dim sSQL As String
        sSQL = "SELECT b.BenutzerName, b.BenZuname, b.BenVorname, b.Institution, t.neuID " + _
                 "FROM Benutzer as b LEFT JOIN tmpImport as t ON (b.BenutzerName = t.altID and " + _
                  "  t.tabelle='" & objektToTabelle(Objekte.oBenutzer) & "') WHERE t.neuID  Is Null"
        Dim dt As DataTable = getTable(sSQL)
        ' jetzt den Anzeigetext für den Benutzer zusammenstellen
        dt.DefaultView.Sort = "BenutzerName"
        Dim dr, row As DataRow
        For Each dr In dt.Rows
            row = dr
            dr.Item("BenVorname") = row("BenutzerName").ToString & ", " & nz(row("BenVorname"), "").ToString & _
                " " & nz(row("BenZuname"), "").ToString & ", " & nz(row("Institution"), "").ToString
        Next

        Return dt
    End Function

#End Region

#Region " Temp Table "

    ''' <summary>
    ''' The counter id keeps insertion order for the hash. The primary key (altID, tabelle) allows
    ''' one mapping per old record and kind, so a second objektEinordnen for the same pair fails
    ''' with a key violation.
    ''' </summary>
    Private Sub createTempTable()
        Dim Sql As String

        Sql = "create table tmpImport ("
        Sql += " id counter,"
        Sql += " altID varchar(100) not null,"
        Sql += " tabelle varchar(100) not null,"
        Sql += " neuID varchar(100) not null, "
        Sql += " primary key(altID, tabelle))"

        If Not Me.tabelleVorhanden("tmpImport") Then doSql(Sql)
    End Sub

    Public Sub deleteTempTable()
    End Sub

    ''' <summary>
    ''' Executes a non-query statement on the old database and returns the affected row count,
    ''' closing the connection afterwards.
    ''' </summary>
    Private Function doSql(ByVal sql As String) As Integer
        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim erg As Integer = 0
        cmd.Connection = Conn
        cmd.CommandText = sql
        cmd.CommandType = CommandType.Text
        Try
            erg = cmd.ExecuteNonQuery
        Finally
            Me.Dispose()
        End Try

        Return erg

    End Function

    ''' <summary>
    ''' Reads the schema list restricted to user tables (type "TABLE") and filters it by name;
    ''' closes the connection afterwards.
    ''' </summary>
    Private Function tabelleVorhanden(ByVal aTabelleName As String) As Boolean
        Dim dt As DataTable
        Dim erg As Boolean

        Try
            dt = Me.Conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            dt.DefaultView.RowFilter = "Table_Name='" & aTabelleName & "'"
            erg = (dt.DefaultView.Count > 0)
        Finally
            Me.Dispose()
        End Try

        Return erg
    End Function

#End Region

#Region " Objekte Einordnen "

    ''' <summary>
    ''' The returned text is stored in tmpImport.tabelle and its first two letters enter the hash,
    ''' so changing these strings would break the check for existing old files. Unknown values map
    ''' to "nothing".
    ''' </summary>
    Public Function objektToTabelle(ByVal objekt As Objekte) As String
        Select Case objekt
            Case Objekte.oBenutzer
                Return "benutzer"
            Case Objekte.oFirma
                Return "firma"
            Case Objekte.oKlient
                Return "klient"
            Case Objekte.oAnforderung
                Return "anforderung"
            Case Objekte.oFaehigkeit
                Return "faehigkeit"
            Case Objekte.oVergleich
                Return "vergleich"
            Case Else
                Return "nothing"
        End Select
    End Function

    ''' <summary>
    ''' Records that an old record now has a new ID. Calls with an empty ID do nothing. For users,
    ''' rights are transferred first, so a failure there leaves no mapping. The insert runs before
    ''' the hash is extended, so a duplicate key leaves the hash unchanged. Example: ("7", "-1",
    ''' oKlient) marks client 7 as skipped, and getKlienten will no longer return it.
    ''' </summary>
    Public Sub objektEinordnen(ByVal AltID As String, ByVal NeuID As String, ByVal objekt As Objekte)
        Dim sql As String
        Dim tabelle As String

        If AltID <> "" And NeuID <> "" Then
            ' CInt requires a numeric new user ID; a non-numeric value throws before any mapping
            ' is written.
            If objekt = Objekte.oBenutzer Then rechteUebertragen(AltID, CInt(NeuID))
            tabelle = objektToTabelle(objekt)

            sql = "insert into tmpImport (tabelle, altID, neuID)"
            sql = sql & " values ('" & tabelle & "', '" & sqlText(AltID) & "','" & sqlText(NeuID) & "')"
            doSql(sql)

            ' Appends in the same format createImportHash uses when rebuilding, keeping both
            ' values identical.
            With altImportHash
                .Wert = .Wert & AltID & tabelle.Substring(0, 2) & NeuID
            End With
            ' Stored after every row, so the stored hash matches tmpImport even if the run stops
            ' midway.
            meltenorDB.AltImportHash = altImportHash.Hash
            wurdeImportiert += 1
        End If

    End Sub

    ''' <summary>
    ''' Returns the new ID of a mapped old record, or -1 when none exists. Records mapped as skipped
    ''' also yield -1, because "-1" is what was stored for them.
    ''' </summary>
    Public Function getNeuID(ByVal AltID As String, ByVal objekt As Objekte) As Integer
        Dim sql As String
        Dim dt As DataTable

        sql = "select neuID from tmpImport where altID='" & sqlText(AltID) & "' and tabelle='" & objektToTabelle(objekt) & "'"

        dt = getTable(sql)
        If dt.Rows.Count > 0 Then
            Return CInt(dt.Rows(0).Item(0))
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Unmapped firms with FaNr above 1 that have at least one owner right (rechte=4) held by a
    ''' user still present in Benutzer. cstr is needed because altID is text while FaNr is numeric.
    ''' </summary>
    Public Function getFirmen() As DataTable
        Dim SQL As String
        SQL = _
            "SELECT t.*  " + _
                 "FROM Firmen as t LEFT JOIN tmpImport as i ON (cstr(t.FaNr) = i.altID  and " + _
                  "i.tabelle='" & objektToTabelle(Objekte.oFirma) & "') " + _
                    "WHERE i.neuID  Is Null  and t.FaNr > 1 " + _
                    " and exists (select b.BenutzerName from FirmenZugrRechte zr, Benutzer b " + _
                                "where b.BenutzerName = zr.Benutzername  and zr.Ident=t.FaNr and zr.rechte=4)"
        Return getTable(SQL)
    End Function

    ''' <summary>
    ''' Same selection as for firms, without a lower bound on the number.
    ''' </summary>
    Public Function getKlienten() As DataTable
        Dim SQL As String
        SQL = _
            "SELECT t.*  " + _
                 "FROM Klienten as t LEFT JOIN tmpImport as i ON (cstr(t.KlientNr) = i.altID  and " + _
                  "i.tabelle='" & objektToTabelle(Objekte.oKlient) & "') " + _
                    "WHERE i.neuID  Is Null and exists (select b.BenutzerName from KlientenZugrRechte zr, Benutzer b " + _
                                "where b.BenutzerName = zr.Benutzername  and zr.Ident=t.KlientNr and zr.rechte=4)"
        Return getTable(SQL)
    End Function

    ''' <summary>
    ''' The inner join keeps only requirements whose firm still exists in the old file, limited to
    ''' FaNr above 1 and to those with an existing owner.
    ''' </summary>
    Public Function getAnforderungen() As DataTable
        Dim SQL As String
        SQL = _
            "SELECT t.*  " + _
                 "FROM Firmen as f INNER JOIN( Anforderungen as t  LEFT JOIN tmpImport as i ON (cstr(t.AIdent) = i.altID  and " + _
                  "i.tabelle='" & objektToTabelle(Objekte.oAnforderung) & "'))  ON f.FaNr = t.FaNr " + _
                    " WHERE i.neuID Is Null and t.FaNr > 1 and exists (select b.BenutzerName from AZugrRechte zr, Benutzer b " + _
                                "where b.BenutzerName = zr.Benutzername  and zr.Ident=t.AIdent and zr.rechte=4)"
        Return getTable(SQL)
    End Function

    ''' <summary>
    ''' Counts mappings of one kind, skipped ones with neuID -1 included. The aggregate query
    ''' returns one row, so Rows(0) is present.
    ''' </summary>
    Public Function getAnzahlBearbeitet(ByVal type As Objekte) As Integer
        Dim SQL As String
        SQL = _
            "SELECT count(i.neuID)  " + _
                 "FROM tmpImport as i " + _
                    " WHERE i.tabelle='" & objektToTabelle(type) & "'"
        Return CInt(getTable(SQL).Rows(0).Item(0))

    End Function

    ''' <summary>
    ''' The inner join keeps only abilities whose client still exists in the old file.
    ''' </summary>
    Public Function getFaehigkeiten() As DataTable
        Dim SQL As String
        SQL = _
            "SELECT t.*  " + _
                 "FROM Klienten as k INNER JOIN( Faehigkeiten as t  LEFT JOIN tmpImport as i ON (cstr(t.FIdent) = i.altID  and " + _
                  "i.tabelle='" & objektToTabelle(Objekte.oFaehigkeit) & "'))  ON k.KlientNr = t.KlientNr " + _
                    "WHERE i.neuID Is Null and exists (select b.BenutzerName from FZugrRechte zr, Benutzer b " + _
                                "where b.BenutzerName = zr.Benutzername  and zr.Ident=t.FIdent and zr.rechte=4)"
        Return getTable(SQL)
    End Function

    ''' <summary>
    ''' Unmapped comparisons that have an existing owner.
    ''' </summary>
    Public Function getVergleiche() As DataTable
        Dim SQL As String
        SQL = _
            "SELECT t.*  " + _
                 "FROM Vergleiche as t LEFT JOIN tmpImport as i ON (cstr(t.VIdent) = i.altID  and " + _
                  "i.tabelle='" & objektToTabelle(Objekte.oVergleich) & "') " + _
                    "WHERE i.neuID  Is Null and exists (select b.BenutzerName from VZugrRechte zr, Benutzer b " + _
                                "where b.BenutzerName = zr.Benutzername  and zr.Ident=t.VIdent and zr.rechte=4)"
        Return getTable(SQL)
    End Function

#End Region

#Region " Objekte Importieren "

#Region " Firmen "
    ''' <summary>
    ''' Creates a firm for each unmapped old row. Blank street, postcode, author, licence and
    ''' location become "-", unknown branches become "Sonstige", and creation dates in year 1 become
    ''' 1 January 1900. Rows without a name are mapped to -1 without saving. sHtml holds the current
    ''' row's description until the row completes, so an error message names the failing record.
    ''' </summary>
    Private Sub ImportFirmen()

        Dim Fir As nornetia.Profile.clsFirma
        Dim dt As New DataTable
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()
            dt = getFirmen()
            Dim dr As DataRow
            For Each dr In dt.Rows
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                With dr
                    sHtml = "Firma: " & nz(.Item("Firma"), "").ToString
                    sHtml += ", ID " & nz(.Item("FaNr"), "").ToString
                    ' Old firm number 1 is loaded from the new database as its sample firm instead
                    ' of being created.
                    If nz(.Item("FaNr"), "").ToString = "1" Then
                        Fir = meltenorDB.getBeispielFirma
                    Else
                        Fir = New nornetia.Profile.clsFirma(benutzer)
                    End If
                    Fir.FirmaAbteilung = nz(.Item("Firma"), "").ToString.Trim
                    Fir.Branche = nz(.Item("Branche"), "").ToString.Trim
                    If Not brancheExists(Fir.Branche) Then Fir.Branche = "Sonstige"
                    ' The employee count is turned into the new size category; a missing count is
                    ' passed as 0.
                    Fir.Betriebsgroesse = drpBetriebsgroesse.convertZahlToText(CInt(nz(.Item("AnzahlMA"), 0)))
                    Fir.Strasse = nz(.Item("Strasse"), "").ToString.Trim
                    If Fir.Strasse = "" Then Fir.Strasse = "-"
                    Fir.NPlz = nz(.Item("NPlz"), "").ToString.Trim
                    Fir.PLZ = nz(.Item("Plz"), "").ToString.Trim
                    If Fir.PLZ = "" Then Fir.PLZ = "-"
                    Fir.Ort = nz(.Item("Ort"), "").ToString.Trim
                    If Fir.Ort = "" Then Fir.Ort = "-"
                    Fir.Telefon = nz(.Item("Telefon"), "").ToString
                    Fir.Bemerkung = nz(.Item("Bemerkung"), "").ToString


                    Fir.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString.Trim
                    If Fir.ErstelltVon = "" Then Fir.ErstelltVon = "-"
                    Fir.ErstelltAm = CDate(nz(.Item("ErstelltAm")))
                    If Fir.ErstelltAm.Year < 2 Then Fir.ErstelltAm = New Date(1900, 1, 1)
                    Fir.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                    Fir.GeaendertAm = CDate(nz(.Item("VeraendertAm")))
                    Fir.LizenzMELTENOR = nz(.Item("Lizenzschlüssel"), "").ToString.Trim
                    If Fir.LizenzMELTENOR = "" Then Fir.LizenzMELTENOR = "-"
                    ' Der Stand wurde bei alten Firmen nicht enthalten

                    Fir.Stand = Fir.BearbeitungsDatum

                    Fir.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                    Fir.GeaendertAm = CDate(nz(.Item("VeraendertAm")))
                    If Fir.FirmaAbteilung <> "" Then
                        meltenorDB.add(Fir)
                    Else
                        Fir.ID = -1
                    End If
                    ' Uses the ID the firm has after saving, or -1 when it was skipped.
                    objektEinordnen(.Item("FaNr").ToString, Fir.ID.ToString, Objekte.oFirma)
                End With
                sHtml = ""
            Next
            ' Reaching this line means every row was processed, so the description is replaced by
            ' the success message.
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, cult)
        Catch ex As clsMeltenorException
            sHtml += "<br>" & sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml += "<br>" & ex2.Message
        Finally
            ' Closes the old connection and publishes the message even when the loop stopped with
            ' an error.
            Me.Dispose()
            _ProcessInfo = sHtml
        End Try


    End Sub
#End Region

#Region " Klienten "
    ''' <summary>
    ''' Creates a client for each unmapped old row. The licence is always "-", the disability degree
    ''' keeps only digits, and a missing status defaults to 6. A row with both first and last name
    ''' empty is mapped to -1 without saving; if only one is missing it becomes "-".
    ''' </summary>
    Private Sub importKlienten()

        Dim Kl As nornetia.Profile.clsKlient
        Dim dt As New DataTable
        ' Copies the instance culture into a local for the messages built in this worker.
        Dim cult As System.Globalization.CultureInfo = Me.cult
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()
            dt = getKlienten()
            Dim dr As DataRow
            For Each dr In dt.Rows
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                With dr
                    sHtml = "Klient: " & nz(.Item("Vorname"), "").ToString & " " & nz(.Item("Zuname"), "").ToString
                    sHtml += ", ID " & nz(.Item("KlientNr"), "").ToString

                    Kl = New nornetia.Profile.clsKlient(benutzer)
                    ' der Lizenzschluessl wurde beim Import nicht gespeichert
                    ' falls die lizenz irgendwann noch geprüft wird, dann fehlen die alten Daten um zu urteilen, ob der Klient
                    ' lizensiert war
                    Kl.LizenzMELTENOR = "-"

                    Kl.Anrede = nz(.Item("Anrede"), "").ToString
                    Kl.Titel = nz(.Item("Titel"), "").ToString
                    Kl.Zuname = nz(.Item("Zuname"), "").ToString.Trim
                    Kl.Vorname = nz(.Item("Vorname"), "").ToString.Trim
                    Kl.Geburtsdatum = CDate(nz(.Item("Geburtsdatum")))
                    If Kl.Geburtsdatum.Year < 2 Then Kl.Geburtsdatum = New Date(1900, 1, 1)
                    Kl.ICD_Diagnose = nz(.Item("ICD_Diagnose"), "").ToString
                    Kl.Hauptdiagnose = nz(.Item("Hauptdiagnose"), "").ToString
                    Kl.Diagnose = nz(.Item("Diagnose"), "").ToString
                    Kl.GDB_Behinderung = convertStringToZahlString(nz(.Item("GDB_Behinderung"), "").ToString.Trim)
                    Kl.Strasse = nz(.Item("Strasse"), "").ToString.Trim
                    If Kl.Strasse = "" Then Kl.Strasse = "-"
                    Kl.NPlz = nz(.Item("NPlz"), "").ToString
                    Kl.PLZ = nz(.Item("PLZ"), "").ToString.Trim
                    If Kl.PLZ = "" Then Kl.PLZ = "-"
                    Kl.Ort = nz(.Item("Ort"), "").ToString.Trim
                    If Kl.Ort = "" Then Kl.Ort = "-"
                    Kl.Telefon = nz(.Item("Telefon"), "").ToString
                    Kl.Familienstand = nz(.Item("Familienstand"), "").ToString
                    Kl.AnzahlKinder = CInt(nz(.Item("AnzahlKinder"), 0))
                    Kl.Taetigkeit = nz(.Item("Taetigkeit"), "").ToString
                    Kl.Status = CInt(nz(.Item("Status"), 6))
                    Kl.Arbeitsunfaehig = CInt(nz(.Item("Arbeitsunfaehig"), 0))
                    Kl.Arzt = nz(.Item("BetrArzt"), "").ToString
                    Kl.RehaMassnahmen = nz(.Item("RehaMassnahmen"), "").ToString
                    Kl.Berufsanamnese = nz(.Item("Berufsanamnese"), "").ToString
                    Kl.Bemerkung = nz(.Item("Bemerkungen"), "").ToString
                    Kl.Schwerbehindert = CInt(nz(.Item("schwerbehindert"), 0))
                    Kl.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString
                    If Kl.ErstelltVon = "" Then Kl.ErstelltVon = "-"
                    Kl.ErstelltAm = CDate(nz(.Item("ErstelltAm")))
                    If Kl.ErstelltAm.Year < 2 Then Kl.ErstelltAm = New Date(1900, 1, 1)
                    Kl.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                    Kl.GeaendertAm = CDate(nz(.Item("VeraendertAm")))
                    ' der Stand wurde früher nicht abgespeichert
                    ' bei der Bestimmung des Standes dürfen die Daten deshalb niemsl als veraltet prüfen
                    Kl.Stand = Kl.BearbeitungsDatum
                    If Kl.Zuname = "" And Kl.Vorname = "" Then
                        Kl.ID = -1
                    Else
                        If Kl.Zuname = "" Then Kl.Zuname = "-"
                        If Kl.Vorname = "" Then Kl.Vorname = "-"
                        Kl.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                        Kl.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                        meltenorDB.add(Kl)
                    End If
                    objektEinordnen(.Item("KlientNr").ToString, Kl.ID.ToString, Objekte.oKlient)
                End With
                sHtml = ""
            Next
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, cult)
        Catch ex As clsMeltenorException
            sHtml += "<br>" & sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml += "<br>" & ex2.Message
        Finally
            Me.Dispose()
            _ProcessInfo = sHtml
        End Try


    End Sub
#End Region

#Region " Anforderungen "
    ''' <summary>
    ''' Runs on the caller's thread: captures the culture, rebuilds and checks the hash (throwing
    ''' before anything starts), and picks the worker for the requested kind. Unknown kinds and
    ''' calls made while a run is active return without effect. The worker is started with
    ''' BeginInvoke and this method returns at once; progress and results arrive only through
    ''' ProcessType, ProcessInfo and wurdeImportiert.
    ''' </summary>
    Public Sub ImportStarten(ByVal type As Objekte, ByVal aBenutzerEinordnung As Collections.Specialized.NameValueCollection)

        Dim d As MyDelegate
        cult = Threading.Thread.CurrentThread.CurrentUICulture
        createImportHash()
        testImportHash()

        Select Case type
            Case Objekte.oFirma
                d = New MyDelegate(AddressOf Me.ImportFirmen)
            Case Objekte.oAnforderung
                d = New MyDelegate(AddressOf Me.importAnforderungen)
            Case Objekte.oKlient
                d = New MyDelegate(AddressOf Me.importKlienten)
            Case Objekte.oFaehigkeit
                d = New MyDelegate(AddressOf Me.importFaehigkeiten)
            Case Objekte.oVergleich
                d = New MyDelegate(AddressOf Me.importVergleiche)
            Case Objekte.oBenutzer
                ' The user worker takes its old-to-new assignments from this collection, so it
                ' must be stored before the worker starts.
                Me.benutzerEinordnung = aBenutzerEinordnung
                d = New MyDelegate(AddressOf Me.importBenutzer)
            Case Else
                Return
        End Select

        If ProcessType <> Objekte.oNothing Then Exit Sub
        ProcessType = type

        ' On a first run no hash is stored yet, and createImportHash has just ensured that
        ' tmpImport is empty. A seed row ("-1", "nothing", a random number) is written so that a
        ' stored hash exists from now on, and later runs require the two to agree.
        If meltenorDB.AltImportHash = "" Then
            objektEinordnen("-1", Guid.NewGuid.GetHashCode.ToString, Objekte.oNothing)
        End If


        wurdeImportiert = 0
        ImportBeginn = Now
        ' Captured here because the worker thread needs the caller's identity.
        myIdentity = WindowsIdentity.GetCurrent()
        d.BeginInvoke(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Creates a requirement for each unmapped old row under the firm found through the firm
    ''' mapping. If no firm is found, the row is mapped to -1. If no attribute values exist or the
    ''' activity is empty, it is mapped to -1 without saving. An unknown branch is replaced by the
    ''' firm's branch and branch detail.
    ''' </summary>
    Private Sub importAnforderungen()

        Dim Besitzer As nornetia.Profile.clsFirma
        Dim Anf As nornetia.Profile.clsAnforderung
        Dim MList As nornetia.Merkmale.clsLMerkmale
        Dim dt As New DataTable
        Dim cult As System.Globalization.CultureInfo = Me.cult
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()
            dt = getAnforderungen()
            Dim dr As DataRow
            For Each dr In dt.Rows
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                With dr
                    sHtml = "Tätigkeit: " & nz(.Item("Taetigkeit"), "").ToString
                    sHtml += ", ID " & nz(.Item("AIdent"), "").ToString


                    Besitzer = meltenorDB.getFirma(ObjektRecht.orLESEN, getNeuID(.Item("FaNr").ToString, Objekte.oFirma))
                    If Not IsNothing(Besitzer) Then
                        Anf = New nornetia.Profile.clsAnforderung(Besitzer)
                        'Strucktur: AMerkmWerte
                        'old: AIdent, long(Zahl)
                        'new: LProfilID, EigenschaftID, Wert
                        MList = meltenorDB.getLMerkmale(Anf)

                        Anf.Branche = nz(.Item("Branche"), "").ToString.Trim
                        If Not brancheExists(Anf.Branche) Then
                            Anf.Branche = Besitzer.Branche
                            Anf.BrancheDetail = Besitzer.BrancheDetail
                        Else : Anf.BrancheDetail = ""
                        End If
                        Anf.Taetigkeit = nz(.Item("Taetigkeit"), "").ToString.Trim
                        Anf.EinzelneAufgaben = nz(.Item("TaetigkeitBeschr"), "").ToString
                        ' The four old description columns are joined without a separator.
                        Anf.EinzelneAufgaben += nz(.Item("TaetigkeitBeschr2"), "").ToString
                        Anf.EinzelneAufgaben += nz(.Item("TaetigkeitBeschr3"), "").ToString
                        Anf.EinzelneAufgaben += nz(.Item("TaetigkeitBeschr4"), "").ToString
                        Anf.Ansprechpartner = nz(.Item("Ansprechpartner"), "").ToString.Trim
                        If Anf.Ansprechpartner = "" Then Anf.Ansprechpartner = "-"
                        Anf.Telefon = nz(.Item("Telefon"), "").ToString
                        Anf.NotQualDetail = nz(.Item("Qualifikationen"), "").ToString
                        Anf.LohnGehalt = nz(.Item("Einkommen"), "").ToString                ' Lohn/Gehalt wurde überspielt
                        Anf.Bemerkung = nz(.Item("Bemerkung"), "").ToString

                        Anf.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString.Trim
                        If Anf.ErstelltVon = "" Then Anf.ErstelltVon = "-"
                        Anf.ErstelltAm = CDate(nz(.Item("ErstelltAm")))
                        If Anf.ErstelltAm.Year < 2 Then Anf.ErstelltAm = New Date(1900, 1, 1)

                        If importAnforderungsMerkmale(MList.getAlleMerkmale, .Item("AIdent").ToString) And Anf.Taetigkeit <> "" Then
                            Anf.LizenzMELTENOR = nz(.Item("Lizenz"), "").ToString.Trim
                            If Anf.LizenzMELTENOR = "" Then Anf.LizenzMELTENOR = "-"
                            Anf.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                            Anf.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                            Anf.Stand = Anf.BearbeitungsDatum

                            Anf.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                            Anf.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                            meltenorDB.add(Anf, MList)
                        Else
                            Anf.ID = -1
                        End If
                        objektEinordnen(.Item("AIdent").ToString, Anf.ID.ToString, Objekte.oAnforderung)
                    Else
                        objektEinordnen(.Item("AIdent").ToString, "-1", Objekte.oAnforderung)
                    End If

                End With
                sHtml = ""
            Next
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, cult)
        Catch ex As clsMeltenorException
            sHtml += "<br>" & sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml += "<br>" & ex2.Message
        Finally
            Me.Dispose()
            _ProcessInfo = sHtml
        End Try

    End Sub


    ''' <summary>
    ''' Fills the requirement's attributes from the old tables. BWert and Bmodus each hold one
    ''' character per attribute, at position ID-1. Text attributes come from AMerkmText. Others are
    ''' decoded to a number minus an offset: 1, or 0 for ID 40 and IDs 47 to 70. Example: ID 5 with
    ''' "3" gives 2, ID 50 with "3" gives 3, and "0" gives NullWert in both. Returns False only when
    ''' no value row exists. A string shorter than an attribute's ID throws and ends the whole run.
    ''' </summary>
    Private Function importAnforderungsMerkmale(ByVal MListe As nornetia.Merkmale.clsLMerkmale, ByVal AltID As String) As Boolean

        Dim Merkm As nornetia.Merkmale.clsMerkmal
        Dim dt, dtText, dtBemerkung As New DataTable
        Dim bmodus, bWert As String
        Dim value As Integer
        Dim ZeroBased As Integer

        ' AltID is the old numeric ID turned into text, so it is appended without quotes.
        Dim sql As String = "SELECT * FROM AMerkmWerte WHERE AIdent=" & AltID
        Dim dr As DataRow

        'lmw.AIdent, lmw.MerkmalNr, lmw.Wert, lmw.BWert, lmw.Bmodus, lmw.BemNr 
        dt = getTable(sql)

        ' Only the first value row is read; it holds the complete character strings.
        If dt.Rows.Count < 1 Then Return False
        dr = dt.Rows(0)
        bmodus = dr.Item("Bmodus").ToString
        bWert = dr.Item("BWert").ToString

        sql = "SELECT * FROM AMerkmText WHERE AIdent=" & AltID
        dtText = getTable(sql)

        sql = "SELECT * FROM ABemerkungen WHERE AIdent=" & AltID
        dtBemerkung = getTable(sql)


        For Each Merkm In MListe.Values

            Select Case Merkm.Typ
                Case nornetia.Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalTxt
                    ' MerkmalTextFelder
                    Merkm.Wert = ""
                    dtText.DefaultView.RowFilter = "MerkmalNr='" & Merkm.ID & "'"
                    If dtText.DefaultView.Count > 0 Then Merkm.Wert = nz(dtText.DefaultView.Item(0).Item("MerkmalText"), "").ToString
                Case Else
                    ZeroBased = 1
                    ' die Kinderbetreuung beginnt bei 0
                    If Merkm.ID = 40 Or (Merkm.ID >= 47 And Merkm.ID <= 70) Then ZeroBased = 0

                    ' ":" and ";" stand for 10 and 11 (see convertMerkmalWert). Example: ID 12
                    ' with ";" gives 11 - 1 = 10.
                    value = CInt(convertMerkmalWert(bWert.Substring(Merkm.ID - 1, 1))) - ZeroBased

                    ' bei Nullwert -1 zuweisen oder Nullwert
                    If value < 1 - ZeroBased Then
                        Merkm.Wert = Merkm.NullWert
                    Else
                        Merkm.Wert = value
                    End If

            End Select

            Merkm.BModus = bmodus.Substring(Merkm.ID - 1, 1)
            ' "X" in the old mode string means no mode.
            If Merkm.BModus = "X" Then Merkm.BModus = ""
            'Bemerkungen
            Merkm.Bemerkung = ""
            dtBemerkung.DefaultView.RowFilter = "NrMerkmal='" & Merkm.ID & "'"
            If dtBemerkung.DefaultView.Count > 0 Then
                ' Remarks were stored in numbered pieces; sorting by NrFolge joins them in their
                ' original order.
                dtBemerkung.DefaultView.Sort = "NrFolge"
                Dim i As Integer
                For i = 0 To dtBemerkung.DefaultView.Count - 1
                    Merkm.Bemerkung += nz(dtBemerkung.DefaultView.Item(i).Item("Bemerkung"), "").ToString
                Next
            End If

        Next Merkm

        Return True
    End Function

#End Region

#Region " Faehigkeiten "

    ''' <summary>
    ''' Creates an ability for each unmapped old row under the client found through the client
    ''' mapping. If no client is found, or no attribute values exist, the row is mapped to -1.
    ''' Unlike requirements, there is no check on an empty text field.
    ''' </summary>
    Private Sub importFaehigkeiten()

        Dim Besitzer As nornetia.Profile.clsKlient
        Dim Faeh As nornetia.Profile.clsFaehigkeit
        Dim MList As nornetia.Merkmale.clsLMerkmale
        Dim dt As New DataTable
        Dim cult As System.Globalization.CultureInfo = Me.cult
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()
            dt = getFaehigkeiten()
            Dim dr As DataRow
            For Each dr In dt.Rows
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                With dr
                    sHtml = "Fähigkeit: ID " & nz(.Item("FIdent"), "").ToString

                    Besitzer = meltenorDB.getKlient(ObjektRecht.orLESEN, getNeuID(.Item("KlientNr").ToString, Objekte.oKlient))
                    If Not IsNothing(Besitzer) Then
                        sHtml += " Klient: " & Besitzer.Vorname & " " & Besitzer.Zuname
                        Faeh = New nornetia.Profile.clsFaehigkeit(Besitzer)
                        MList = meltenorDB.getLMerkmale(Faeh)

                        Faeh.ICD_Diagnose = nz(.Item("ICD_Diagnose"), "").ToString
                        Faeh.Hauptdiagnose = nz(.Item("Hauptdiagnose"), "").ToString
                        Faeh.Diagnose = nz(.Item("Diagnose"), "").ToString
                        Faeh.Untersuchungsgrund = nz(.Item("GrundUntersuchung"), "").ToString                ' wurde überspielt
                        Faeh.Auftraggeber = nz(.Item("Auftraggeber"), "").ToString
                        Faeh.Kostentraeger = nz(.Item("Kostentraeger"), "").ToString
                        Faeh.Bemerkung = nz(.Item("Bemerkung"), "").ToString

                        Faeh.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString.Trim
                        If Faeh.ErstelltVon = "" Then Faeh.ErstelltVon = "-"
                        Faeh.ErstelltAm = CDate(nz(.Item("ErstelltAm")))
                        If Faeh.ErstelltAm.Year < 2 Then Faeh.ErstelltAm = New Date(1900, 1, 1)

                        If importFaegihkeitsMerkmale(MList.getAlleMerkmale, .Item("FIdent").ToString) Then
                            Faeh.LizenzMELTENOR = nz(.Item("Lizenz"), "").ToString.Trim
                            If Faeh.LizenzMELTENOR = "" Then Faeh.LizenzMELTENOR = "-"
                            Faeh.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                            Faeh.GeaendertAm = CDate(nz(.Item("VeraendertAm")))
                            ' der Stand wurde früher nicht abgespeichert
                            ' bei der Bestimmung des Standes dürfen die Daten deshalb niemsl als veraltet prüfen
                            Faeh.Stand = Faeh.BearbeitungsDatum

                            Faeh.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                            Faeh.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                            meltenorDB.add(Faeh, MList)
                        Else
                            Faeh.ID = -1
                        End If
                        objektEinordnen(.Item("FIdent").ToString, Faeh.ID.ToString, Objekte.oFaehigkeit)
                    Else
                        objektEinordnen(.Item("FIdent").ToString, "-1", Objekte.oFaehigkeit)
                    End If

                End With
                sHtml = ""
            Next
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, cult)
        Catch ex As clsMeltenorException
            sHtml += "<br>" & sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml += "<br>" & ex2.Message
        Finally
            Me.Dispose()
            _ProcessInfo = sHtml
        End Try

    End Sub


    ''' <summary>
    ''' Same decoding as importAnforderungsMerkmale, reading the FMerkmWerte, FMerkmText and
    ''' FBemerkungen tables by FIdent. Example: ID 3 with ":" gives 10 - 1 = 9, and "0" gives
    ''' NullWert.
    ''' </summary>
    Private Function importFaegihkeitsMerkmale(ByVal MListe As nornetia.Merkmale.clsLMerkmale, ByVal AltID As String) As Boolean

        Dim Merkm As nornetia.Merkmale.clsMerkmal
        Dim dt, dtText, dtBemerkung As New DataTable
        Dim bmodus, bWert As String
        Dim value As Integer
        Dim ZeroBased As Integer

        Dim sql As String = "SELECT * FROM FMerkmWerte WHERE FIdent=" & AltID
        Dim dr As DataRow

        'lmw.AIdent, lmw.MerkmalNr, lmw.Wert, lmw.BWert, lmw.Bmodus, lmw.BemNr 
        dt = getTable(sql)

        If dt.Rows.Count < 1 Then Return False
        dr = dt.Rows(0)
        bmodus = dr.Item("Bmodus").ToString
        bWert = dr.Item("BWert").ToString

        sql = "SELECT * FROM FMerkmText WHERE FIdent=" & AltID
        dtText = getTable(sql)

        sql = "SELECT * FROM FBemerkungen WHERE FIdent=" & AltID
        dtBemerkung = getTable(sql)


        For Each Merkm In MListe.Values

            Select Case Merkm.Typ
                Case nornetia.Merkmale.clsMerkmal.MerkmalTyp.mtMerkmalTxt
                    ' MerkmalTextFelder
                    Merkm.Wert = ""
                    dtText.DefaultView.RowFilter = "MerkmalNr='" & Merkm.ID & "'"
                    If dtText.DefaultView.Count > 0 Then Merkm.Wert = nz(dtText.DefaultView.Item(0).Item("MerkmalText"), "").ToString
                Case Else
                    ZeroBased = 1
                    ' die Kinderbetreuung beginnt bei 0
                    If Merkm.ID = 40 Or (Merkm.ID >= 47 And Merkm.ID <= 70) Then ZeroBased = 0

                    value = CInt(convertMerkmalWert(bWert.Substring(Merkm.ID - 1, 1))) - ZeroBased

                    ' bei Nullwert -1 zuweisen oder Nullwert
                    If value < 1 - ZeroBased Then
                        Merkm.Wert = Merkm.NullWert
                    Else
                        Merkm.Wert = value
                    End If

            End Select

            Merkm.BModus = bmodus.Substring(Merkm.ID - 1, 1)
            If Merkm.BModus = "X" Then Merkm.BModus = ""
            'Bemerkungen
            Merkm.Bemerkung = ""
            dtBemerkung.DefaultView.RowFilter = "NrMerkmal='" & Merkm.ID & "'"
            If dtBemerkung.DefaultView.Count > 0 Then
                dtBemerkung.DefaultView.Sort = "NrFolge"
                Dim i As Integer
                For i = 0 To dtBemerkung.DefaultView.Count - 1
                    Merkm.Bemerkung += nz(dtBemerkung.DefaultView.Item(i).Item("Bemerkung"), "").ToString
                Next
            End If
        Next Merkm

        Return True


    End Function

#End Region

#Region " Vergleiche "

    ''' <summary>
    ''' Creates a comparison for each unmapped old row. Typ "AA", "FF" or "AF" decides which
    ''' mappings are used to find the two profiles and sets the comparison type; any other Typ
    ''' leaves both profiles Nothing. A missing profile is recorded as ID -100, dated 1 January
    ''' 1900, with "#Import#" as editor. Rows without attribute values are mapped to -1.
    ''' </summary>
    Private Sub importVergleiche()

        Dim profilA, profilF As nornetia.Profile.clsProfil
        Dim ver As nornetia.Profile.clsVergleich
        Dim MList As nornetia.Merkmale.clsLMerkmale
        Dim dt As New DataTable
        Dim cult As System.Globalization.CultureInfo = Me.cult
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()
            dt = getVergleiche()
            Dim dr As DataRow
            For Each dr In dt.Rows
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                With dr
                    sHtml = "Vergleich: ID " & nz(.Item("VIdent"), "").ToString

                    ver = New nornetia.Profile.clsVergleich(Me.benutzer)
                    MList = meltenorDB.getLMerkmale(ver)

                    ver.LAnzeigeW = nz(.Item("FirmaAnzeige"), "").ToString.Trim
                    ' The emptiness test reads the display without its Stand part, after the raw
                    ' text has been assigned.
                    If ver.LAnzeigeOhneStand = "" Then ver.LAnzeigeW = "-"
                    ver.RAnzeigeW = nz(.Item("KlientAnzeige"), "").ToString.Trim
                    If ver.RAnzeigeOhneStand = "" Then ver.RAnzeigeW = "-"
                    sHtml += "<br>" & ver.LAnzeige & "<br>" & ver.RAnzeige
                    ver.LLizenz = nz(.Item("LizenzA"), "").ToString.Trim
                    If ver.LLizenz = "" Then ver.LLizenz = "-"
                    ver.RLizenz = nz(.Item("LizenzF"), "").ToString.Trim
                    If ver.RLizenz = "" Then ver.RLizenz = "-"
                    ver.Bemerkung = nz(.Item("Bemerkung"), "").ToString

                    ver.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString.Trim
                    If ver.ErstelltVon = "" Then ver.ErstelltVon = "-"
                    ver.ErstelltAm = CDate(nz(.Item("ErstelltAm")))
                    If ver.ErstelltAm.Year < 2 Then ver.ErstelltAm = New Date(1900, 1, 1)

                    Dim ltype As String = nz(.Item("Typ"), "").ToString
                    profilA = Nothing
                    profilF = Nothing
                    If ltype = "AA" Then
                        'Strucktur AA
                        'old: AIdent, FIdent
                        'new: ProfilRID, Profil
                        profilA = meltenorDB.getAnforderung(ObjektRecht.orLESEN, getNeuID(.Item("AIdent").ToString, Objekte.oAnforderung))
                        profilF = meltenorDB.getAnforderung(ObjektRecht.orLESEN, getNeuID(.Item("FIdent").ToString, Objekte.oAnforderung))
                        ver.LProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptAnforderung
                        ver.RProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptAnforderung
                        ver.profilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtA_AAmax
                    ElseIf ltype = "FF" Then
                        profilA = meltenorDB.getFaehigkeit(ObjektRecht.orLESEN, getNeuID(.Item("AIdent").ToString, Objekte.oFaehigkeit))
                        profilF = meltenorDB.getFaehigkeit(ObjektRecht.orLESEN, getNeuID(.Item("FIdent").ToString, Objekte.oFaehigkeit))
                        ver.LProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptFaehigkeit
                        ver.RProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptFaehigkeit
                        ver.profilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtF_FFmin

                    ElseIf ltype = "AF" Then
                        profilA = meltenorDB.getAnforderung(ObjektRecht.orLESEN, getNeuID(.Item("AIdent").ToString, Objekte.oAnforderung))
                        profilF = meltenorDB.getFaehigkeit(ObjektRecht.orLESEN, getNeuID(.Item("FIdent").ToString, Objekte.oFaehigkeit))
                        ver.LProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptAnforderung
                        ver.RProfilTyp = nornetia.Profile.clsProfil.ProfilTyp.ptFaehigkeit
                        ver.profilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtA_FFmin
                        'strucktur AF

                    End If

                    ' The conversion depends on profilVergleichTyp, so it must run after the Typ
                    ' branch above has set it.
                    If importVergleichsMerkmale(MList.getAlleMerkmale, .Item("VIdent").ToString, ver.profilVergleichTyp) Then

                        ver.LizenzMELTENOR = "#Import#"
                        ' Profildaten zuweisen
                        If Not IsNothing(profilA) Then
                            ver.LProfil = profilA.ID
                            ver.LAnzeigeW = profilA.AnzeigeOhneStand
                            ver.LGeaendertAm = profilA.GeaendertAm
                            ver.LStand = profilA.Stand
                            ver.LBearbeiter = profilA.Bearbeiter
                        Else
                            ver.LProfil = -100
                            ver.LStand = stringToDate("01.01.1900")
                            ver.LGeaendertAm = stringToDate("01.01.1900")
                            ver.LBearbeiter = "#Import#"
                        End If

                        If Not IsNothing(profilF) Then
                            ver.RProfil = profilF.ID
                            ver.RAnzeigeW = profilF.AnzeigeOhneStand
                            ver.RGeaendertAm = profilF.GeaendertAm
                            ver.RStand = profilF.Stand
                            ver.RBearbeiter = profilF.Bearbeiter
                        Else
                            ver.RProfil = -100
                            ver.RStand = stringToDate("01.01.1900")
                            ver.RGeaendertAm = stringToDate("01.01.1900")
                            ver.RBearbeiter = "#Import#"
                        End If
                        ' The counts are read after importVergleichsMerkmale has filled the list,
                        ' so they reflect the imported differences.
                        ver.anzHM = MList.anzahlWerteHauptebene
                        ver.anzHMUeber = MList.anzahlUeberforderungenHauptebene
                        ver.anzHMUnter = MList.anzahlUnterforderungenHauptebene
                        ver.anzDM = MList.anzahlWerteDetailebene
                        ver.anzDMUeber = MList.anzahlUeberforderungenDetailebene
                        ver.anzDMUnter = MList.anzahlUnterforderungenDetailebene

                        ver.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                        ver.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                        ver.Stand = ver.BearbeitungsDatum

                        ver.GeaendertVon = nz(.Item("VeraendertVon"), "").ToString
                        ver.GeaendertAm = CDate(nz(.Item("VeraendertAm")))

                        meltenorDB.add(ver, MList)
                    Else
                        ver.ID = -1
                    End If
                    objektEinordnen(.Item("VIdent").ToString, ver.ID.ToString, Objekte.oVergleich)
                End With
                sHtml = ""
            Next
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, cult)
        Catch ex As clsMeltenorException
            sHtml += "<br>" & sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml += "<br>" & ex2.Message
        Finally
            Me.Dispose()
            _ProcessInfo = sHtml
        End Try


    End Sub


    ''' <summary>
    ''' Like the other attribute importers, but for comparisons. After the character is decoded,
    ''' yes/no differences lose 1 more and numeric ones lose their Max, because the old values were
    ''' stored with an offset. For A_FFmin and AA_Fmin the sign is then flipped. Example: numeric
    ''' attribute ID 5, Max 4, character "6": 6 - 1 = 5, minus 4 gives 1, stored as -1 for A_FFmin.
    ''' Text values and remarks get "&lt;br&gt;" turned into line breaks.
    ''' </summary>
    Private Function importVergleichsMerkmale(ByVal MListe As nornetia.Merkmale.clsLMerkmale, ByVal AltID As String, ByVal VerTyp As nornetia.Profile.clsVergleich.pvTyp) As Boolean

        Dim Merkm As nornetia.Merkmale.clsMerkmal
        Dim dt, dtText, dtBemerkung As New DataTable
        Dim bmodus, bWert As String
        Dim value As Integer
        Dim ZeroBased As Integer

        Dim sql As String = "SELECT * FROM VMerkmWerte WHERE VIdent=" & AltID
        Dim dr As DataRow

        'lmw.AIdent, lmw.MerkmalNr, lmw.Wert, lmw.BWert, lmw.Bmodus, lmw.BemNr 
        dt = getTable(sql)

        If dt.Rows.Count < 1 Then Return False
        dr = dt.Rows(0)
        bmodus = dr.Item("Bmodus").ToString
        bWert = dr.Item("BWert").ToString

        sql = "SELECT * FROM VMerkmText WHERE VIdent=" & AltID
        dtText = getTable(sql)

        sql = "SELECT * FROM VBemerkungen WHERE VIdent=" & AltID
        dtBemerkung = getTable(sql)


        For Each Merkm In MListe.Values

            Select Case Merkm.Typ
                Case nornetia.Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalTxt
                    Merkm.Wert = ""
                    dtText.DefaultView.RowFilter = "MerkmalNr='" & Merkm.ID & "'"
                    If dtText.DefaultView.Count > 0 Then
                        Merkm.Wert = nz(dtText.DefaultView.Item(0).Item("MerkmalText"), "").ToString
                        'vermerkliste beschlagen
                        If Merkm.Wert.ToString <> "" Then
                            Merkm.Wert = Merkm.Wert.ToString.Replace("<br>", vbNewLine)
                        End If
                    End If
                Case Else
                    ZeroBased = 1
                    ' die Kinderbetreuung beginnt bei 0
                    If Merkm.ID = 40 Or (Merkm.ID >= 47 And Merkm.ID <= 70) Then ZeroBased = 0

                    value = CInt(convertMerkmalWert(bWert.Substring(Merkm.ID - 1, 1))) - ZeroBased

                    ' bei Nullwert -1 zuweisen oder Nullwert
                    If value < 1 - ZeroBased Then
                        Merkm.Wert = Merkm.NullWert
                    Else
                        ' der Distanzwert wurde im alten MELTENOR bereits offset-y berechnet, 
                        ' jetzt muss es umgewandelt werden
                        Select Case Merkm.Typ
                            Case nornetia.Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalJN
                                value -= 1
                            Case nornetia.Merkmale.clsMerkmal.MerkmalTyp.mtVMerkmalNr
                                value -= CType(Merkm, nornetia.Merkmale.clsVMerkmalNr).Max
                        End Select
                        ' f/A wurde im alten MELTENOR verkehrt gerechnet.
                        ' in den beiden anderen vergleichen wurde A-F gerechnet, jetzt muss es umgedreht werden
                        Select Case VerTyp
                            Case nornetia.Profile.clsVergleich.pvTyp.pvtA_FFmin, nornetia.Profile.clsVergleich.pvTyp.pvtAA_Fmin
                                value = value * -1
                        End Select
                        Merkm.Wert = value
                    End If
            End Select

            Merkm.BModus = bmodus.Substring(Merkm.ID - 1, 1)
            ' Only "N" maps to no mode; every other character, "X" included, becomes "H".
            If Merkm.BModus = "N" Then Merkm.BModus = "" Else Merkm.BModus = "H"
            'Bemerkungen
            Merkm.Bemerkung = ""
            dtBemerkung.DefaultView.RowFilter = "NrMerkmal='" & Merkm.ID & "'"
            If dtBemerkung.DefaultView.Count > 0 Then
                dtBemerkung.DefaultView.Sort = "NrFolge"
                Dim i As Integer
                For i = 0 To dtBemerkung.DefaultView.Count - 1
                    Merkm.Bemerkung += nz(dtBemerkung.DefaultView.Item(i).Item("Bemerkung"), "").ToString
                Next
            End If
            ' die Bemerkung vom alten Import in die neue Form bringen
            If Merkm.Bemerkung <> "" Then
                Merkm.Bemerkung = Merkm.Bemerkung.Replace("<br>", vbNewLine)
            End If

        Next Merkm

        Return True

    End Function

#End Region

#Region " Benutzer "
    ''' <summary>
    ''' Assignments passed to ImportStarten, with keys "Benutzer:&lt;old name&gt;" and values
    ''' holding the new user ID.
    ''' </summary>
    Private benutzerEinordnung As Collections.Specialized.NameValueCollection

    ''' <summary>
    ''' Maps each old user named in benutzerEinordnung to the given new ID, which also transfers
    ''' that user's rights. Keys without the prefix are ignored. When the loop succeeded and no
    ''' unmapped old users remain, the import is completed: the session user's extra ownerships are
    ''' removed, AlteDatenImportiert is set, and the final message replaces the success text.
    ''' </summary>
    Private Sub importBenutzer()

        Dim ok As Boolean = False
        Dim altID, newID, key As String
        Dim sHtml As String = ""
        Try
            setWindowsImpersonationContext()

            Dim keyEinordnen As Collections.Specialized.NameValueCollection = benutzerEinordnung
            For Each key In keyEinordnen.AllKeys
                If Anhalten Then Throw New clsMeltenorException("MImportWurdeAngehalten")
                If Not IsNothing(key) AndAlso key.StartsWith("Benutzer:") Then
                    ' AltBenutzer
                    altID = nz(key.Split(":"c)(1), "").ToString
                    newID = nz(keyEinordnen.Item(key), "").ToString
                    objektEinordnen(altID, newID, Objekte.oBenutzer)
                End If
            Next key
            sHtml = sm.Resourcemanager.getMeldung("MImportWurdeDurchgefuehrt", True, Nothing)
            ok = True
        Catch ex As clsMeltenorException
            ' Unlike the other workers, errors replace the message instead of being appended to a
            ' record description.
            sHtml = sm.Resourcemanager.getMeldung(ex)
        Catch ex2 As Exception
            sHtml = ex2.Message
        Finally
            If ok AndAlso BenutzerAnzahl = 0 Then
                ' - der Besitz des alten Benutzers ist bereits VOR dem Import dem neuen Benutzer zugewiesen. BESITZ entfernen
                eigenerBesitzLoeschen()
                ' - das DB-Feld AlteDatenImportiert wird auf True gesetzt, damit der Hinweis nicht mehr angezeigt wird.
                meltenorDB.AlteDatenImportiert = True
                deleteTempTable()
                sHtml = sm.Resourcemanager.getMeldung("MImportIstAbgeschlossen", True, Nothing)

            End If
            _ProcessInfo = sHtml
        End Try

    End Sub


    ''' <summary>
    ''' Moves an old user's rights to a new user, for each kind first the non-owner rights and then
    ''' ownership. Nothing happens when the new user is the session user. Each kind runs in its own
    ''' transaction, so a failure in a later kind leaves earlier kinds committed.
    ''' </summary>
    Private Sub rechteUebertragen(ByVal AltID As String, ByVal NeuID As Integer)
        If Me.benutzer.ID = NeuID Then Exit Sub
        rechteUebertragen(AltID, NeuID, Objekte.oFirma)
        rechteUebertragen(AltID, NeuID, Objekte.oKlient)
        rechteUebertragen(AltID, NeuID, Objekte.oAnforderung)
        rechteUebertragen(AltID, NeuID, Objekte.oFaehigkeit)
        rechteUebertragen(AltID, NeuID, Objekte.oVergleich)

        besitzUebertragen(AltID, NeuID, Objekte.oFirma)
        besitzUebertragen(AltID, NeuID, Objekte.oKlient)
        besitzUebertragen(AltID, NeuID, Objekte.oAnforderung)
        besitzUebertragen(AltID, NeuID, Objekte.oFaehigkeit)
        besitzUebertragen(AltID, NeuID, Objekte.oVergleich)
    End Sub

    ''' <summary>
    ''' Transfers the old user's non-owner rights of one kind. Only objects already mapped to a new
    ''' ID above 0 are affected, so skipped or not yet imported objects are left out. A right is
    ''' added when the new user has none and raised when it is lower, and never lowered. The old
    ''' rows are read before the transaction starts; on error it is rolled back and the exception
    ''' rethrown.
    ''' </summary>
    Private Sub rechteUebertragen(ByVal aAltID As String, ByVal NeuID As Integer, _
                ByVal Objekt As Objekte)

        Dim sql, tabelle As String
        Dim AltRecht, AbsoluteRechte As ObjektRecht
        Dim ObjektID As Integer
        Dim dt As DataTable
        Select Case Objekt
            Case Objekte.oFirma
                tabelle = "FirmenZugrRechte"
            Case Objekte.oKlient
                tabelle = "KlientenZugrRechte"
            Case Objekte.oAnforderung
                tabelle = "AZugrRechte"
            Case Objekte.oFaehigkeit
                tabelle = "FZugrRechte"
            Case Objekte.oVergleich
                tabelle = "VZugrRechte"
        End Select

        sql = "select * from " & tabelle & " where Benutzername='" & sqlText(aAltID) & "' and Rechte <> 4"
        dt = getTable(sql)
        Try
            meltenorDB.startTransaction()

            Dim dr As DataRow
            For Each dr In dt.Rows
                With dr
                    AltRecht = CType(nz(.Item("Rechte"), 0), ObjektRecht)
                    ObjektID = getNeuID(.Item("Ident").ToString, Objekt)

                    If ObjektID > 0 Then
                        Select Case AltRecht
                            Case Is > 0
                                AbsoluteRechte = meltenorDB.getRecht_T(ObjektID, NeuID)
                                If AbsoluteRechte = ObjektRecht.orKEIN Then
                                    meltenorDB.addRecht_T(ObjektID, NeuID, AltRecht)
                                ElseIf AbsoluteRechte < AltRecht Then
                                    meltenorDB.saveRecht_T(ObjektID, NeuID, AltRecht)
                                End If


                        End Select
                    End If
                End With
            Next dr

            meltenorDB.commit()
        Catch ex As Exception
            meltenorDB.Trans.Rollback()
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Same as rechteUebertragen, but only for rows with Rechte = 4 whose value also equals
    ''' orBESITZER, giving the new user ownership of each mapped object.
    ''' </summary>
    Private Sub besitzUebertragen(ByVal aAltID As String, ByVal NeuID As Integer, ByVal Objekt As Objekte)

        Dim sql, tabelle As String
        Dim AltRecht, AbsoluteRechte As ObjektRecht
        Dim ObjektID As Integer
        Dim dt As DataTable
        Select Case Objekt
            Case Objekte.oFirma
                tabelle = "FirmenZugrRechte"
            Case Objekte.oKlient
                tabelle = "KlientenZugrRechte"
            Case Objekte.oAnforderung
                tabelle = "AZugrRechte"
            Case Objekte.oFaehigkeit
                tabelle = "FZugrRechte"
            Case Objekte.oVergleich
                tabelle = "VZugrRechte"
        End Select

        sql = "select * from " & tabelle & " where Benutzername='" & sqlText(aAltID) & "' and Rechte = 4"
        dt = getTable(sql)
        Try
            meltenorDB.startTransaction()

            Dim dr As DataRow
            For Each dr In dt.Rows
                With dr
                    AltRecht = CType(nz(.Item("Rechte"), 0), ObjektRecht)
                    ObjektID = getNeuID(.Item("Ident").ToString, Objekt)

                    If ObjektID > 0 Then
                        Select Case AltRecht
                            Case ObjektRecht.orBESITZER
                                AbsoluteRechte = meltenorDB.getRecht_T(ObjektID, NeuID)
                                If AbsoluteRechte = ObjektRecht.orKEIN Then
                                    meltenorDB.addRecht_T(ObjektID, NeuID, AltRecht)
                                ElseIf AbsoluteRechte < AltRecht Then
                                    meltenorDB.saveRecht_T(ObjektID, NeuID, AltRecht)
                                End If


                        End Select
                    End If
                End With
            Next dr

            meltenorDB.commit()
        Catch ex As Exception
            meltenorDB.Trans.Rollback()
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' For every distinct new ID in tmpImport that has more than one owner, the session user's
    ''' right is deleted in one transaction, so where the session user was one of the owners,
    ''' another one remains.
    ''' </summary>
    Public Sub eigenerBesitzLoeschen()
        Dim sql As String
        Dim ID As Integer
        Dim dt As DataTable

        sql = "select neuID from tmpImport group by neuID"
        dt = getTable(sql)
        Try
            meltenorDB.startTransaction()

            Dim dr As DataRow
            For Each dr In dt.Rows
                With dr
                    ID = CInt(.Item("neuID"))
                    Dim anz As Integer
                    anz = meltenorDB.anzahlRecht_T(ID, ObjektRecht.orBESITZER)
                    If anz > 1 Then
                        meltenorDB.deleteRecht_T(ID, benutzer.ID)
                    End If
                End With
            Next dr

            meltenorDB.commit()
        Catch ex As Exception
            meltenorDB.Trans.Rollback()
            Throw ex
        End Try


    End Sub

#End Region

#Region " Private Hilfsfunktionen "
    ''' <summary>
    ''' Maps the old one-character codes ":" and ";" to 10 and 11 and returns any other character
    ''' unchanged for the caller's CInt. Example: "7" stays "7" and converts to 7; a character that
    ''' is neither a digit nor one of these two makes CInt throw.
    ''' </summary>
    Private Function convertMerkmalWert(ByVal w As String) As Object
        Dim s As String = w.ToString

        Select Case s
            Case ":"
                Return 10
            Case ";"
                Return 11
            Case Else
                ' nix ändern
                Return w
        End Select
    End Function
    ''' <summary>
    ''' Keeps only the characters "0" to "9", in order. Example: "50 %" becomes "50", and input
    ''' without digits becomes "".
    ''' </summary>
    Private Function convertStringToZahlString(ByVal zahl As String) As String
        Dim ch As Char
        Dim erg As String = ""
        Dim ord As Integer
        For Each ch In zahl.ToCharArray
            ord = Asc(ch)
            If ord >= Asc("0") AndAlso ord <= Asc("9") Then erg &= ch
        Next ch
        Return erg
    End Function
    ''' <summary>
    ''' Makes the current thread act under the identity captured in ImportStarten. The workers call
    ''' it first, since BeginInvoke runs them on a pool thread.
    ''' </summary>
    Private Sub setWindowsImpersonationContext()
        Dim impersonatedIdentity As WindowsImpersonationContext = myIdentity.Impersonate()
    End Sub
    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL or RowFilter literal, e.g.
    ''' "a'b" becomes "a''b". Nothing is returned as it is.
    ''' </summary>
    Private Function sqlText(ByVal wert As String) As String
        If IsNothing(wert) Then Return wert
        Return wert.Replace("'", "''")
    End Function

#End Region

#End Region

End Class
End Namespace
