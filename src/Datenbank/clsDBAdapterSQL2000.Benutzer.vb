' Implements the user-related database work of the adapter against SQL Server: saving a folder
' tree, login and logout, changing the own password, and reading, creating, saving and deleting
' user records. Most methods mix two kinds of work. Server-level account commands (login, database
' access, role membership, password) are sent as SQL text through doSql. Row changes go through
' stored procedures inside a transaction that startTransaction opens and commit or rollback ends.
' Server commands run outside that transaction, so several catch blocks undo them by hand. Each
' public method calls dispose in its Finally block, and admin checks read the logged-in user held
' in Benutzer.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports nornetia.Hilfsklassen
Imports Microsoft.VisualBasic


#End Region

Namespace Datenbank

#Region " class clsDBAdapterSQL2000 "

    Partial Public Class clsDBAdapterSQL2000
        Inherits clsDbAdapter

#Region " Properties "
#End Region

#Region " Protected Member variables "

#End Region

#Region " Private Member variables "
#End Region

#Region " Constructors "
#End Region

#Region " PublicMethods "

        ''' <summary>
        ''' Speicherung der veränderten Ordnerstruktur und Bereinigung von Ordnereinträgen
        ''' die auf Ojekte zeigen, die gelöscht worden sind.
        ''' </summary>
        ''' <param name="dt">Datatable mit F_Ordnerstruktur_selNode</param>
        Public Overrides Sub saveOrdner(ByVal dt As DataTable)
            ' The table must not already contain a BID column, or Columns.Add throws; every row
            ' then gets the current user's BID for the @p7 insert parameter.
            dt.Columns.Add("BID", Type.GetType("System.Int64"))
            Dim row As DataRow
            For Each row In dt.Rows
                Dim OSID As Integer = CType(row("OSID"), Integer)
                row("BID") = Benutzer.BID
                ' OSID values of zero or below are temporary keys of new nodes. Each gets a real
                ' ID from getID, and every row whose VaterOSID holds the old key is repointed so
                ' children stay under their parent. Example: a new node -3 becomes 120, and its
                ' child with VaterOSID -3 gets VaterOSID 120. The order of the rows does not
                ' matter. Temporary keys must be unique in the table.
                If OSID <= 0 Then ' neue OSID
                    row("OSID") = getID("OSID")
                    ' The filter is built from the integer, so a negative key gives valid filter
                    ' text such as "VaterOSID = -3".
                    Dim als As DataRow() = dt.Select("VaterOSID = " & OSID.ToString)
                    Dim r As DataRow
                    For Each r In als
                        r("VaterOSID") = row("OSID")
                    Next
                End If
            Next
            Try
                ' IDs are assigned before the transaction starts, so the getID calls are not part
                ' of it.
                startTransaction()
                Dim da As SqlDataAdapter = New SqlDataAdapter
                ' PROC_Ordner_loeschen runs before any row is written. The same command object is
                ' reused for PROC_Ordner_Bereinigen once the inserts are done.
                Dim cmdLE As New SqlCommand("PROC_Ordner_loeschen", Me.Conn, Me.Trans)
                cmdLE.CommandType = CommandType.StoredProcedure
                cmdLE.ExecuteNonQuery()

                Dim dt_Temp As New DataTable
                da.SelectCommand = New SqlCommand("SELECT * FROM OrdnerstrukturVUpd", Me.Conn, Me.Trans)
                da.Fill(dt_Temp)

                ' Parameters bind to the row columns by source column name. Only an InsertCommand
                ' is set, so Update can only handle rows whose RowState is Added.
                da.InsertCommand = New SqlCommand("INSERT INTO OrdnerstrukturVUpd ( OSID , VaterOSID , Bezeichnung , Typ , ObjektID , Status , BID ) " & _
                 " VALUES ( @p1 , @p2 , @p3 , @p4 , @p5 , @p6 , @p7 )", Me.Conn)
                da.InsertCommand.Parameters.Add("@p1", SqlDbType.Decimal, 9, "OSID")
                da.InsertCommand.Parameters.Add("@p2", SqlDbType.Decimal, 9, "VaterOSID")
                da.InsertCommand.Parameters.Add("@p3", SqlDbType.VarChar, 250, "Bezeichnung")
                da.InsertCommand.Parameters.Add("@p4", SqlDbType.VarChar, 2, "Typ")
                da.InsertCommand.Parameters.Add("@p5", SqlDbType.Decimal, 9, "ObjektID")
                da.InsertCommand.Parameters.Add("@p6", SqlDbType.Decimal, 1, "Status")
                da.InsertCommand.Parameters.Add("@p7", SqlDbType.Decimal, 9, "BID")
                ' The insert command was created with only the connection. SqlClient rejects a
                ' command on a connection with a pending local transaction unless that transaction
                ' is attached, so it is set here.
                da.InsertCommand.Transaction = Me.Trans

                dt_Temp = dt
                da.Update(dt_Temp)

                ' The cleanup procedure runs in the same transaction as the delete step and the
                ' inserts, so all three are committed or rolled back together.
                cmdLE.CommandText = "PROC_Ordner_Bereinigen"
                cmdLE.ExecuteNonQuery()
                Trans.Commit()
            Catch ex As Exception
                ' Rollback undoes the delete step, the inserts and the cleanup, and the original
                ' exception is passed on to the caller.
                Trans.Rollback()
                Throw ex
            Finally
                dispose()
            End Try

        End Sub


        ''' <summary>
        ''' Logout only releases the adapter's resources through dispose.
        ''' </summary>
        Public Overrides Sub logout()
            dispose()
        End Sub

        ''' <summary>
        ''' Checks run in a fixed order: the old password must match the stored one, the new one
        ''' must differ from it, and the new one must pass kennwortKomplexGenug. Each failure throws
        ''' a message-key exception before anything changes on the server. serverGeaendert records
        ''' whether the server password was already changed and must be set back on failure.
        ''' </summary>
        Public Overrides Function loginAendern(ByVal KennwortNeu As String, _
                                        ByVal kennwortAlt As String) As Boolean
            Dim serverGeaendert As Boolean = False
            Try
                loginAendern = False
                If Not Benutzer.Kennwort.gleich(kennwortAlt) Then
                    Throw New clsMeltenorException("FMKennwortIstFalsch")
                End If
                If KennwortNeu = kennwortAlt Then
                    Throw New clsMeltenorException("FMAltesUndNeuesKennwortSindGleich")
                End If
                If Not Benutzer.kennwortKomplexGenug(KennwortNeu) Then _
                    Throw New clsMeltenorException("FMKennwortEntsprichtDenKomplexAnforderungenNicht")

                ' Single quotes are doubled because the values are embedded in SQL text, so a'b is
                ' sent as a''b. This runs before the transaction, which cannot undo it, so the catch
                ' below sets the server password back when a later step fails.
                doSql("exec sp_password @old  = '" & Replace(kennwortAlt, "'", "''") & _
                    "', @new= '" & Replace(KennwortNeu, "'", "''") & "'")
                serverGeaendert = True

                startTransaction()
                Dim cmdAendern As New SqlCommand("PROC_Benutzer_Kennwort_Aendern", Conn, Trans)
                cmdAendern.CommandType = CommandType.StoredProcedure
                ' The new value is set on the user object before its Hash is passed to the stored
                ' procedure.
                Benutzer.Kennwort.Wert = KennwortNeu
                Dim par As SqlParameter = New SqlParameter("@pKennwortNeu", SqlDbType.VarChar)
                cmdAendern.Parameters.Add(par)
                par.Value = Benutzer.Kennwort.Hash
                cmdAendern.ExecuteNonQuery()
                commit()
                ' The flag is cleared right after commit, because the stored hash now matches the
                ' new server password. A failure in the later steps must then not set the server
                ' password back.
                serverGeaendert = False
                Me._pwd = KennwortNeu
                ' SqlConnection lets ConnectionString change only while the connection is closed,
                ' so close comes before the new string from getconnString is assigned.
                Me.close()
                Me._Connection.ConnectionString = Me.getconnString()
                Benutzer.State = clsBaseDbObject.ObjectState.osNotModified
                loginAendern = True
            Catch ex As Exception
                rollback()
                ' Only when the server password was already changed are the object's value and the
                ' server password set back to the old one. Errors from this revert are dropped so
                ' the original exception reaches the caller.
                If serverGeaendert Then
                    Benutzer.Kennwort.Wert = kennwortAlt
                    Try
                        doSql("exec sp_password @old  = '" & Replace(KennwortNeu, "'", "''") & _
                            "', @new= '" & Replace(kennwortAlt, "'", "''") & "'")
                    Catch ex2 As Exception
                    End Try
                End If
                Throw ex
            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' Login checks the inputs, builds a new clsBenutzer, and sets AdminID only when
        ''' clsUtilites.compStrLCase reports it differs from the user ID. It then runs server checks
        ''' in a fixed order: lock state, account validity, failed-attempt limit, recording the
        ''' attempt, then the password hash check. After a successful check it resets the counters,
        ''' loads the user row and checks the license. The adapter is attached to the user only once
        ''' every step has passed.
        ''' </summary>
        Public Overrides Function login(ByVal LoginInfo As clsDbAdapter.strLoginInfo) As clsBenutzer
            Try
                If LoginInfo.BenutzerID = "" Then
                    Throw New clsMeltenorException("FMBenutzerIDFehlt")
                End If
                If LoginInfo.Kennwort = "" Then
                    Throw New clsMeltenorException("FMKennwortFehlt")
                End If
                Benutzer = New clsBenutzer(LoginInfo.BenutzerID, LoginInfo.Kennwort)
                If LoginInfo.AdminID <> "" Then
                    If Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then _
                        Benutzer.AdminID = LoginInfo.AdminID
                End If
                Dim cmdGesperrt As New SqlCommand
                cmdGesperrt.Connection = Conn
                cmdGesperrt.CommandType = CommandType.Text
                Dim cmdDummy As New SqlCommand
                cmdDummy.Connection = Conn
                cmdDummy.CommandType = CommandType.StoredProcedure
                cmdGesperrt.CommandText = "select dbo.is_Benutzer_gesperrt()"
                ' The function takes no arguments, so its result depends on the connection alone;
                ' only 1 rejects the login.
                Dim istGesperrt As Integer = CType(cmdGesperrt.ExecuteScalar, Integer)
                If istGesperrt = 1 Then
                    Throw New clsMeltenorException("FMIhrKontoIstGesperrt")
                End If

                ' Wenn Softwarelizenz durch Bennutzertabelle geprüft werden soll:
                If LoginInfo.LizenzSoftware = "" Then
                    ' This check runs only when the caller gives no LizenzSoftware. @pOK starts at
                    ' 0 and 0 rejects, so the login fails if the procedure leaves the value
                    ' unchanged.
                    Dim cmdLizenz As New SqlCommand("is_Benutzer_noch_gueltig", Conn)
                    cmdLizenz.CommandType = CommandType.StoredProcedure
                    Dim parLizenz As New SqlParameter("@pOK", SqlDbType.Int)
                    parLizenz.Direction = ParameterDirection.InputOutput
                    parLizenz.Value = 0
                    cmdLizenz.Parameters.Add(parLizenz)
                    cmdLizenz.ExecuteNonQuery()
                    If CType(parLizenz.Value, Integer) = 0 Then
                        Throw New clsMeltenorException("FMIhrKontoIstNichtMehrGueltig")
                    End If
                End If
                Dim istOK As Integer
                Dim cmdAnzLoginFalsch As New SqlCommand("is_Anz_Login_Ueber", Conn)
                cmdAnzLoginFalsch.CommandType = CommandType.StoredProcedure
                Dim parAnzLoginFalsch As New SqlParameter("@pOK", SqlDbType.Int)
                parAnzLoginFalsch.Direction = ParameterDirection.InputOutput
                cmdAnzLoginFalsch.Parameters.Add(parAnzLoginFalsch)
                ' Here the start value is 1 and 1 rejects, the opposite of the check above: the
                ' login fails if the procedure leaves the value unchanged.
                parAnzLoginFalsch.Value = 1
                cmdAnzLoginFalsch.ExecuteNonQuery()
                istOK = CType(parAnzLoginFalsch.Value, Integer)
                If istOK = 1 Then
                    Throw New clsMeltenorException("FMAnzahlDerFalschenVersucheIstUeberschrittet")
                End If
                ' The attempt is recorded before the password is checked, so a failed check still
                ' counts. The counters are reset only after a successful check further down.
                cmdDummy.CommandText = "set_letzter_Login_Versuch"
                cmdDummy.ExecuteNonQuery()
                Dim cmdKennwortOK As New SqlCommand("PROC_Kennwort_OK", Conn)
                cmdKennwortOK.CommandType = CommandType.StoredProcedure
                Dim parKennwort As New SqlParameter("@pKennwortVer", SqlDbType.VarChar)
                Dim parOK As New SqlParameter("@pOK", SqlDbType.Int)
                parKennwort.Direction = ParameterDirection.Input
                parOK.Direction = ParameterDirection.InputOutput
                cmdKennwortOK.Parameters.Add(parKennwort)
                cmdKennwortOK.Parameters.Add(parOK)
                parOK.Value = 0
                ' The hash of the entered password is sent to the procedure, not the plain text.
                parKennwort.Value = Benutzer.Kennwort.Hash
                cmdKennwortOK.ExecuteNonQuery()
                istOK = CType(parOK.Value, Integer)
                If istOK = 0 Then
                    Throw New clsMeltenorException("FMIhreEingabeIstUngueltig")
                End If
                cmdDummy.CommandText = "reset_Anzahl_Login_Fehl"
                cmdDummy.ExecuteNonQuery()
                cmdDummy.CommandText = "reset_letzter_Login_Versuch"
                cmdDummy.ExecuteNonQuery()

                ' current_user selects the row of the connected login. Rows(0) requires that row
                ' to exist; if it is missing, the exception goes to the general catch and Benutzer
                ' becomes Nothing.
                Dim daBenutzer As SqlDataAdapter = New SqlDataAdapter(New SqlCommand("SELECT * FROM BenutzerVSel WHERE BenutzerID=current_user", Conn))
                Dim dtBenutzer As New DataTable
                daBenutzer.Fill(dtBenutzer)
                transferRowToBenutzer(dtBenutzer.Rows(0), Benutzer)
                ' Languages and adapter type from LoginInfo are copied only for admins.
                If Benutzer.Admin Then
                    Benutzer.setSprachen(LoginInfo.Sprachen)
                    Benutzer.DBAdapter = LoginInfo.DbAdapterTyp
                End If
                ' A LizenzSoftware given by the caller is copied together with IDGueltigBis.
                ' Without one, an admin must give an AdminID for which compStrLCase reports a
                ' match with the user's own BenutzerID. Otherwise the login fails with a license
                ' exception, for example when AdminID is empty.
                If LoginInfo.LizenzSoftware <> "" Then
                    Benutzer.LizenzSoftware = LoginInfo.LizenzSoftware
                    Benutzer.GueltigBis = LoginInfo.IDGueltigBis
                Else
                    If Benutzer.Admin Then
                        If LoginInfo.AdminID = "" Then
                            Throw New clsExSoftwareLizenzNichtGueltig
                        Else
                            If Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then _
                                Throw New clsExSoftwareLizenzNichtGueltig
                        End If
                    End If
                End If
                If Not Benutzer.softwareLizenzPruefen() Then
                    Throw New clsExSoftwareLizenzNichtGueltig
                Else
                    ' Year 1 is the default Date and means no end date. Example: 0001-01-01
                    ' passes, while a date before today throws.
                    If LoginInfo.IDGueltigBis.Year > 1 And LoginInfo.IDGueltigBis < Today Then
                        Throw New clsExSoftwareLizenzNichtGueltig
                    End If
                End If

                Benutzer.DB = Me
            Catch ex As SqlClient.SqlException
                If ex.Number = 18456 Then ' Login or password not correct
                    Throw New clsMeltenorException("FMIhreEingabeIstUngueltig")
                ElseIf ex.Number = 4060 Then ' Datenbankzugriff nicht erlaubt
                    Throw New clsMeltenorException("FMIhrKontoIstGesperrt")
                Else
                    Throw ex
                End If
            Catch ex As Exception
                Benutzer = Nothing
                Throw ex
            Finally
                ' The connection is closed and released on every path. On success the return value
                ' is the fully loaded user.
                close()
                dispose()
                login = Benutzer
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of BenutzerVSel with no filter.
        ''' </summary>
        Public Overrides Function getBenutzerListe() As DataTable
            getBenutzerListe = Nothing
            Dim da As New SqlDataAdapter
            Try
                da.SelectCommand = New SqlCommand("SELECT * FROM BenutzerVSel", Conn)
                Dim dt As New DataTable
                da.Fill(dt)
                getBenutzerListe = dt
            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns True or throws; False is never returned.
        ''' </summary>
        Public Overrides Function setBenutzerSprache(ByVal sprache As String) As Boolean
            Try
                Dim cmd As New SqlCommand("PROC_Benutzer_Sprache", Conn)
                cmd.CommandType = CommandType.StoredProcedure
                Dim par As New SqlParameter("@SP", SqlDbType.VarChar)

                par.Value = sprache
                cmd.Parameters.Add(par)
                cmd.ExecuteNonQuery()
                setBenutzerSprache = True
            Catch ex As Exception
                Throw ex
            Finally
                dispose()
            End Try
        End Function


        ''' <summary>
        ''' Returns Nothing when no row has this BID. The object is built with an empty password,
        ''' filled from the row, and then marked unmodified whatever state the transfer left.
        ''' </summary>
        Public Overrides Function getBenutzer(ByVal bid As Integer) As clsBenutzer
            getBenutzer = Nothing
            Try
                Dim cmd As New SqlCommand("SELECT * FROM BenutzerVSel WHERE BID=" & bid.ToString, Conn)
                Dim drBenutzer As DataRow
                Dim daBenutzer As New SqlDataAdapter(cmd)
                Dim dtBenutzer As New DataTable
                daBenutzer.Fill(dtBenutzer)
                If dtBenutzer.Rows.Count < 1 Then
                    Exit Function
                End If
                drBenutzer = dtBenutzer.Rows(0)
                getBenutzer = New clsBenutzer(CStr(drBenutzer("BenutzerID")), "")
                transferRowToBenutzer(drBenutzer, getBenutzer)
                getBenutzer.State = clsBaseDbObject.ObjectState.osNotModified

            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' Fills the parameters of proc_benutzer_speichern from a user object for addBenutzer and
        ''' speicherBenutzer. SqlClient cuts input values longer than a parameter's Size. Dates go
        ''' through getDBDate, and the password is sent only as its Hash.
        ''' </summary>
        Private Sub ParameterBenutzer(ByVal pc As SqlParameterCollection, ByVal bb As clsBenutzer)

            With pc
                .Add(New SqlParameter("@pBID", SqlDbType.Int)).Value = bb.BID
                .Add(New SqlParameter("@pBENUTZERID", SqlDbType.VarChar, 15)).Value = bb.BenutzerID
                .Add(New SqlParameter("@pADMINID", SqlDbType.VarChar, 15)).Value = bb.AdminID
                .Add(New SqlParameter("@pSYSTEMUSERID", SqlDbType.VarChar, 100)).Value = bb.SystemUserID
                .Add(New SqlParameter("@pKENNWORT", SqlDbType.VarChar, 255)).Value = bb.Kennwort.Hash

                .Add(New SqlParameter("@pSPRACHE", SqlDbType.VarChar, 10)).Value = bb.Sprache
                .Add(New SqlParameter("@pZUNAME", SqlDbType.VarChar, 60)).Value = bb.Zuname
                .Add(New SqlParameter("@pVORNAME", SqlDbType.VarChar, 60)).Value = bb.Vorname
                .Add(New SqlParameter("@pINSTITUTION", SqlDbType.VarChar, 60)).Value = bb.Institution


                .Add(New SqlParameter("@pLIZENZIMBA", SqlDbType.VarChar, 12)).Value = bb.LizenzMELTENOR
                .Add(New SqlParameter("@pLIZENZSOFTWARE", SqlDbType.VarChar, 255)).Value = bb.LizenzSoftware
                .Add(New SqlParameter("@pADMIN", SqlDbType.Int)).Value = bb.Admin
                .Add(New SqlParameter("@pSTATUS", SqlDbType.Int)).Value = bb.Status
                .Add(New SqlParameter("@pANZAHLLOGINFEHL", SqlDbType.Int)).Value = bb.AnzahlLoginFehl
                .Add(New SqlParameter("@pLETZTERLOGINVERSUCH", SqlDbType.SmallDateTime)).Value = getDBDate(bb.LetzterLoginVersuch)
                .Add(New SqlParameter("@pLETZTERLOGIN", SqlDbType.SmallDateTime)).Value = getDBDate(bb.LetzterLogin)
                .Add(New SqlParameter("@pGUELTIGBIS", SqlDbType.SmallDateTime)).Value = getDBDate(bb.GueltigBis)
                .Add(New SqlParameter("@pANGELEGTAM", SqlDbType.SmallDateTime)).Value = getDBDate(bb.ErstelltAm)
                .Add(New SqlParameter("@pGEAENDERTAM", SqlDbType.SmallDateTime)).Value = getDBDate(bb.GeaendertAm)

            End With

        End Sub


        ''' <summary>
        ''' Only an admin may add users. The server login is created first, and its errors are
        ''' dropped so an existing login is reused. Database access is granted when needed and the
        ''' role is assigned; then the row and a read right on object 0 are saved in one
        ''' transaction. Any failure rolls back the transaction and tries to remove database access
        ''' and the login again.
        ''' </summary>
        Public Overrides Function addBenutzer(ByRef BB As clsBenutzer) As Boolean
            If Not Benutzer.Admin Then Throw New clsMeltenorException("FMFehler")
            Try
                Dim cmd As SqlCommand
                Dim res As String

                Try

                    ' Anlegen SQL-Login
                    doSql("exec sp_addlogin '" & Replace(BB.BenutzerID, "'", "''") & _
                     "', '" & Replace(BB.Kennwort.Wert, "'", "''") & "'")
                Catch ex As Exception
                    'Test ob Login schon in sysusers frei ist
                End Try

                ' ist Benutzer in meltenor_base.dbo.sysusers ?
                res = "select count(BenutzerID) from BenutzerVSel B " & _
                " where B.BenutzerID='" & Replace(BB.BenutzerID, "'", "''") & "' and B.uid is null "
                ' sp_grantDbAccess runs only when BenutzerVSel has no row with this BenutzerID and
                ' a null uid.
                If CInt(doSqlScalar(res)) = 0 Then
                    ' Anlegen meltenor_base.dbo.sysuser
                    doSql("exec sp_grantDbAccess '" & Replace(BB.BenutzerID, "'", "''") & "'")
                    ' und Rollen zuweisen
                End If  ' Ende sysuser
                doSql("exec sp_addRoleMember 'meltenorBenutzer', '" & Replace(BB.BenutzerID, "'", "''") & "'")

                ' BB is passed ByRef, so the caller's object receives the cleared SystemUserID and
                ' the new BID.
                BB.SystemUserID = ""
                BB.BID = getID("BID")
                startTransaction()
                cmd = New SqlCommand("proc_benutzer_speichern", Conn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Transaction = Trans
                ParameterBenutzer(cmd.Parameters, BB)
                cmd.ExecuteNonQuery()
                BB.State = clsBaseDbObject.ObjectState.osNotModified
                addRecht_T(0, BB.BID, ObjektRecht.orLESEN)

                commit()
                ' An end date in the past locks the account after the commit, outside the
                ' transaction; year 1 means no end date.
                If BB.GueltigBis.Year > 1 And BB.GueltigBis < Today Then
                    doSql("exec dbo.Benutzer_sperren '" & Replace(BB.BenutzerID, "'", "''") & "'")
                End If
                Return True
            Catch ex As Exception
                rollback()
                ' Errors from these cleanup commands are dropped so the original exception is the
                ' one passed on.
                Try
                    doSql("exec sp_revokedbaccess  '" & Replace(BB.BenutzerID, "'", "''") & "'")
                    doSql("exec sp_droplogin '" & Replace(BB.BenutzerID, "'", "''") & "'")
                Catch ex2 As Exception
                End Try
                Throw ex

            Finally
                dispose()

            End Try
        End Function

        Public Overrides Function createAdmin(ByRef BB As clsBenutzer) As Boolean
            Try

                BB.SystemUserID = ""
                Dim res As String
                ' ist Admin schon angelegt ?
                res = "SELECT BID FROM BenutzerVSel WHERE upper(benutzerID)='" & Replace(BB.BenutzerID.ToUpper, "'", "''") & "'"
                Dim dt As DataTable = getTable(res)
                If dt.Rows.Count > 0 Then
                    ' The BID value goes through clsConverter.dataToString and is then converted
                    ' to Integer.
                    BB.BID = CType(clsConverter.dataToString(dt.Rows(0)("BID")), Integer)
                Else
                    BB.BID = getID("BID")
                End If
                startTransaction()
                Dim cmd As New SqlCommand("proc_benutzer_speichern", Conn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Transaction = Trans
                With cmd.Parameters
                    .Add(New SqlParameter("@pBID", SqlDbType.Int)).Value = BB.BID
                    .Add(New SqlParameter("@pBENUTZERID", SqlDbType.VarChar)).Value = BB.BenutzerID
                    .Add(New SqlParameter("@pADMINID", SqlDbType.VarChar, 15)).Value = BB.AdminID
                    .Add(New SqlParameter("@pSYSTEMUSERID", SqlDbType.VarChar)).Value = BB.SystemUserID
                    .Add(New SqlParameter("@pKENNWORT", SqlDbType.VarChar)).Value = BB.Kennwort.Hash

                    .Add(New SqlParameter("@pSPRACHE", SqlDbType.VarChar)).Value = BB.Sprache
                    .Add(New SqlParameter("@pZUNAME", SqlDbType.VarChar, 60)).Value = BB.Zuname
                    ' Vorname is cut at 60 characters here, as in ParameterBenutzer.
                    .Add(New SqlParameter("@pVORNAME", SqlDbType.VarChar, 60)).Value = BB.Vorname
                    .Add(New SqlParameter("@pINSTITUTION", SqlDbType.VarChar, 60)).Value = BB.Institution


                    .Add(New SqlParameter("@pLIZENZIMBA", SqlDbType.VarChar, 12)).Value = BB.LizenzMELTENOR
                    .Add(New SqlParameter("@pLIZENZSOFTWARE", SqlDbType.VarChar, 255)).Value = BB.LizenzSoftware
                    .Add(New SqlParameter("@pADMIN", SqlDbType.Int)).Value = True
                    .Add(New SqlParameter("@pSTATUS", SqlDbType.Int)).Value = BB.Status
                    .Add(New SqlParameter("@pANZAHLLOGINFEHL", SqlDbType.Int)).Value = BB.AnzahlLoginFehl
                    .Add(New SqlParameter("@pLETZTERLOGINVERSUCH", SqlDbType.SmallDateTime)).Value = getDBDate(BB.LetzterLoginVersuch)
                    .Add(New SqlParameter("@pLETZTERLOGIN", SqlDbType.SmallDateTime)).Value = getDBDate(BB.LetzterLogin)
                    .Add(New SqlParameter("@pGUELTIGBIS", SqlDbType.SmallDateTime)).Value = getDBDate(BB.GueltigBis)
                    .Add(New SqlParameter("@pANGELEGTAM", SqlDbType.SmallDateTime)).Value = getDBDate(BB.ErstelltAm)
                    .Add(New SqlParameter("@pGEAENDERTAM", SqlDbType.SmallDateTime)).Value = getDBDate(BB.GeaendertAm)

                End With

                cmd.ExecuteNonQuery()
                BB.State = clsBaseDbObject.ObjectState.osNotModified

                commit()
                Return True
            Catch ex As Exception
                rollback()
                Throw ex
            Finally
                dispose()
            End Try
        End Function

        Public Overrides Function speicherBenutzer(ByRef BB As clsBenutzer) As Boolean
            If Not Benutzer.Admin Then Throw New clsMeltenorException("FMFehler")
            Try
                Dim cmd As SqlCommand
                If BB.Kennwort.Wert <> "" Then
                    ' Kennwort ändern 
                    doSql("exec sp_password @new = '" & Replace(BB.Kennwort.Wert, "'", "''") & "', @loginame = '" & Replace(BB.BenutzerID, "'", "''") & "'")
                End If
                startTransaction()
                cmd = New SqlCommand("proc_benutzer_speichern", Conn)
                cmd.Transaction = Trans
                cmd.CommandType = CommandType.StoredProcedure
                ParameterBenutzer(cmd.Parameters, BB)
                cmd.ExecuteNonQuery()
                If getRecht_T(0, BB.BID) = ObjektRecht.orKEIN Then _
                    addRecht_T(0, BB.BID, ObjektRecht.orLESEN)
                commit()
                ' Any one condition locks the account, otherwise it is unlocked. Examples: 6
                ' failed logins lock and 5 do not; Status 255 locks; an end date in the past
                ' locks, unless its year is 1.
                If BB.AnzahlLoginFehl > 5 Or _
                   BB.Status = 255 Or _
                   (BB.GueltigBis.Year > 1 And BB.GueltigBis < Today) Then
                    doSql("exec dbo.Benutzer_sperren '" & Replace(BB.BenutzerID, "'", "''") & "'")
                Else
                    doSql("exec dbo.Benutzer_entsperren '" & Replace(BB.BenutzerID, "'", "''") & "'")
                End If
                ' The caller's ByRef object is replaced by a fresh copy read from the database.
                ' When that user is the logged-in one, the adapter is attached to it.
                BB = getBenutzer(BB.BID)
                If Benutzer.BID = BB.BID Then BB.DB = Me
                Return True
            Catch ex As Exception
                rollback()
                Throw ex
            Finally
                dispose()
            End Try
        End Function

        Public Overrides Function deleteBenutzer(ByRef BB As clsBenutzer) As Integer
            If Not Benutzer.Admin Then Throw New clsMeltenorException("FMFehler")
            Try
                Dim res As Integer
                Dim cmd As SqlCommand
                startTransaction()
                cmd = New SqlCommand("proc_benutzer_loeschen", Conn)
                cmd.CommandType = CommandType.StoredProcedure
                With cmd.Parameters
                    .Add(createPar("@pBID", SqlDbType.Int, False, ParameterDirection.Input)).Value = BB.BID
                    .Add(createPar("@anzObjekte", SqlDbType.Int, True, ParameterDirection.Output)).Value = -1
                End With
                cmd.Transaction = Trans
                cmd.ExecuteNonQuery()
                res = CInt(cmd.Parameters("@anzObjekte").Value)
                commit()
                doSql("exec sp_revokeDbAccess '" & Replace(BB.BenutzerID, "'", "''") & "'")
                doSql("exec sp_dropLogin '" & Replace(BB.BenutzerID, "'", "''") & "'")

                Return res
            Catch ex As Exception
                rollback()
                Throw ex
            Finally
                dispose()
            End Try
        End Function

#End Region

#Region " Protected Methods "
#End Region

#Region " Private Methods "
#End Region

#Region " Private functions "
#End Region

    End Class

#End Region

End Namespace
