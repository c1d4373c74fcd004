' Implements user login, password change and user administration for the Oracle adapter. It
' combines stored procedures in PKG_Benutzerverwaltung with Oracle DDL that creates, alters and
' drops the matching database accounts. Names and passwords placed into that DDL first pass
' through oraName and oraKennwort, which throw rather than let malformed text reach the statement.
' The methods work on the Conn, Trans and Benutzer state inherited from clsDbAdapter, and most end
' by calling dispose() in a Finally block. Most saving methods open a transaction, call commit()
' on success and rollback() on failure, while the DDL, which Oracle commits implicitly, runs
' outside that transaction.
Imports System.Runtime.InteropServices
Imports System.Data.OracleClient
Imports System.Text
Imports nornetia.Hilfsklassen

Namespace Datenbank
Partial Public Class clsDBAdapterOracle8
    Inherits clsDbAdapter

    ''' <summary>
    ''' Accepts a name only if it starts with a letter and continues with letters, digits, _, $ or #
    ''' up to the end of the string. For example, Meyer_1 passes, while 1abc or "a b" throws
    ''' FMFehler. Nothing passes unchanged, and the name is returned unquoted because callers place
    ''' it directly into CREATE, ALTER, GRANT and DROP USER statements.
    ''' </summary>
    Private Shared Function oraName(ByVal name As String) As String
        If name IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(name, "^(\p{L}[\p{L}\p{N}_$#]*)?\z") Then
            Throw New clsMeltenorException("FMFehler")
        End If
        Return name
    End Function

    ''' <summary>
    ''' Rejects any password containing a double quote, because callers wrap the password in double
    ''' quotes after "identified by". A quote inside the password would end that quoted part early.
    ''' Nothing passes through unchanged.
    ''' </summary>
    Private Shared Function oraKennwort(ByVal kennwort As String) As String
        If kennwort IsNot Nothing AndAlso kennwort.IndexOf(""""c) >= 0 Then
            Throw New clsMeltenorException("FMFehler")
        End If
        Return kennwort
    End Function

    ''' <summary>
    ''' Logging out only releases the adapter's resources through dispose(); no stored procedure is
    ''' called.
    ''' </summary>
    Public Overrides Sub logout()
        dispose()
    End Sub

    ''' <summary>
    ''' Changes the password in two places: first the hash in the user table through
    ''' PROC_Benutzer_Kennwort_Aendern, committed on its own, then the Oracle account password
    ''' through ALTER USER. Returns True on success and rethrows every failure, so False never
    ''' reaches a caller.
    ''' </summary>
    Public Overrides Function loginAendern(ByVal KennwortNeu As String, ByVal kennwortAlt As String) As Boolean
        Try
            startTransaction()
            loginAendern = False
            ' All three checks run before any write, so a wrong old password, an unchanged
            ' password or one failing kennwortKomplexGenug leaves both the table and the Oracle
            ' account untouched.
            If Not Benutzer.Kennwort.gleich(kennwortAlt) Then
                Throw New clsMeltenorException("FMKennwortIstFalsch")
            End If
            If KennwortNeu = kennwortAlt Then
                Throw New clsMeltenorException("FMAltesUndNeuesKennwortSindGleich")
            End If
            If Not Benutzer.kennwortKomplexGenug(KennwortNeu) Then
                Throw New clsMeltenorException("FMKennwortEntsprichtDenKomplexAnforderungenNicht")
            End If
            Dim sp As New OracleCommand("PKG_Benutzerverwaltung.PROC_Benutzer_Kennwort_Aendern", Me.Conn, Trans)
            sp.CommandType = CommandType.StoredProcedure
            Benutzer.Kennwort.Wert = KennwortNeu
            sp.Parameters.Add((New OracleParameter("pKennwortNeu", OracleType.VarChar))).Value = Benutzer.Kennwort.Hash
            sp.ExecuteNonQuery()
            Me._pwd = KennwortNeu
            ' The hash change is committed before ALTER USER because Oracle DDL commits
            ' implicitly. For that reason, the catch block below must write the old hash in a new
            ' transaction instead of rolling back.
            Me.commit()
            Try
                Me.doSql("ALTER USER " + oraName(Benutzer.BenutzerID()) + " identified by """ + oraKennwort(KennwortNeu) + """")
            Catch
                ' If ALTER USER fails, the stored hash is set back to the old password.
                Me._pwd = kennwortAlt
                Benutzer.Kennwort.Wert = kennwortAlt
                startTransaction()
                ' The same command is reused for the compensating write, so it must be attached to
                ' the transaction that startTransaction has just opened.
                sp.Transaction = Trans
                sp.Parameters("pKennwortNeu").Value = Benutzer.Kennwort.Hash
                sp.ExecuteNonQuery()
                Me.commit()
                Throw
            End Try
            ' Once both stores are updated, the connection is closed and its string is rebuilt by
            ' getconnString while _pwd already holds the new password.
            Conn.Close()
            _Connection.ConnectionString = getconnString()
            ' Marking the user osNotModified records that the object in memory now matches the
            ' stored hash.
            Benutzer.State = clsBaseDbObject.ObjectState.osNotModified
            loginAendern = True
        Catch ex As Exception
            ' rollback() here only undoes work that has not been committed yet. Once the first
            ' commit has run, the hash change stays in place unless the inner catch restored it.
            Me.rollback()
            Throw ex
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' Checks that an ID and a password are present, then asks the database, in order, whether the
    ''' account is locked, still valid or past its failed-attempt limit before the password hash is
    ''' verified. On success it loads the user row from BenutzerVSel and applies the license rules,
    ''' and the Finally block returns the user object bound to this adapter.
    ''' </summary>
    Public Overrides Function login(ByVal LoginInfo As strLoginInfo) As clsBenutzer
        Try
            If LoginInfo.BenutzerID = "" Then
                Throw (New clsMeltenorException("FMBenutzerIDFehlt"))
            End If
            If LoginInfo.Kennwort = "" Then
                Throw (New clsMeltenorException("FMKennwortFehlt"))
            End If
            Benutzer = (New clsBenutzer(LoginInfo.BenutzerID, LoginInfo.Kennwort))
            ' An AdminID is kept only when it differs, ignoring case, from the user's own ID, so
            ' an administrator logging in under their own ID carries no AdminID.
            If (LoginInfo.AdminID) <> "" Then
                If Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then
                    Benutzer.AdminID = LoginInfo.AdminID
                End If
            End If
            ' [SeT] carries only a return-value parameter and is reused for three check functions
            ' by swapping its CommandText. setCom has no parameters and runs the bookkeeping
            ' procedures.
            Dim [SeT] As New OracleCommand()
            [SeT].Connection = Me.Conn
            [SeT].CommandType = CommandType.StoredProcedure
            Dim pRet As OracleParameter = New OracleParameter("Ret", OracleType.Number)
            pRet.Direction = ParameterDirection.ReturnValue
            [SeT].Parameters.Add(pRet)
            Dim setCom As New OracleCommand
            setCom.Connection = Me.Conn
            setCom.CommandType = CommandType.StoredProcedure
            [SeT].CommandText = "PKG_Benutzerverwaltung.is_Benutzer_gesperrt"
            [SeT].ExecuteNonQuery()
            ' A return value of 1 means the account is locked; the validity check below instead
            ' treats 0 as failure.
            If CInt(pRet.Value) = 1 Then
                Throw (New clsMeltenorException("FMIhrKontoIstGesperrt"))
            End If
            ' The validity check runs only when no software license is supplied. With a license,
            ' GueltigBis is copied from LoginInfo.IDGueltigBis further down and tested at the end.
            If LoginInfo.LizenzSoftware = "" Then
                [SeT].CommandText = "PKG_Benutzerverwaltung.is_Benutzer_noch_gueltig"
                [SeT].ExecuteNonQuery()
                If CInt(pRet.Value) = 0 Then
                    Throw (New clsMeltenorException("FMIhrKontoIstNichtMehrGueltig"))
                End If
            End If
            [SeT].CommandText = "PKG_Benutzerverwaltung.is_Anz_Login_Ueber"
            [SeT].ExecuteNonQuery()
            If CInt(pRet.Value) = 1 Then
                Throw (New clsMeltenorException("FMAnzahlDerFalschenVersucheIstUeberschrittet"))
            End If
            '----------------------------------------------------------------
            setCom.CommandText = "PKG_Benutzerverwaltung.set_letzter_Login_Versuch"
            setCom.ExecuteNonQuery()
            ' The last-attempt stamp is set before the password is checked, so a wrong password
            ' still leaves a recorded attempt. Only after a match are the failure count and the
            ' attempt stamp reset.
            Dim passSen As New OracleCommand("pkg_benutzerverwaltung.PROC_Kennwort_OK", Me.Conn)
            passSen.CommandType = CommandType.StoredProcedure
            Dim pKennwort As New OracleParameter("pKennwortVer", OracleType.VarChar)
            Dim okpar As New OracleParameter("pOK", OracleType.Number)
            pKennwort.Direction = ParameterDirection.Input
            ' pOK is InputOutput and preset to 0, so if the procedure leaves it unchanged the
            ' login is refused as invalid input.
            okpar.Direction = ParameterDirection.InputOutput
            passSen.Parameters.Add(pKennwort)
            passSen.Parameters.Add(okpar)
            okpar.Value = 0
            pKennwort.Value = Benutzer.Kennwort.Hash
            passSen.ExecuteNonQuery()
            If CInt(okpar.Value) = 0 Then
                Throw (New clsMeltenorException("FMIhreEingabeIstUngueltig"))
            End If
            setCom.CommandText = "PKG_Benutzerverwaltung.reset_Anzahl_Login_Fehl"
            setCom.ExecuteNonQuery()
            setCom.CommandText = "PKG_Benutzerverwaltung.reset_letzter_Login_Versuch"
            setCom.ExecuteNonQuery()
            ' BenutzerVSel
            Dim DA As New OracleDataAdapter(New OracleCommand("SELECT * FROM BenutzerVSel WHERE BID=meltenor.getBID", Me.Conn))
            Dim DT As New DataTable
            DA.Fill(DT)
            ' Rows(0) expects the view to return the logged-in user's row; an empty result throws
            ' here, and the general catch below then clears Benutzer.
            transferRowToBenutzer(DT.Rows(0), Benutzer)
            ' Only administrators take the language list and the adapter type from LoginInfo.
            If Benutzer.Admin Then
                Benutzer.setSprachen(LoginInfo.Sprachen)
                Benutzer.DBAdapter = LoginInfo.DbAdapterTyp
            End If
            ' A supplied LizenzSoftware overrides the stored license and validity. Without one, an
            ' administrator passes only when AdminID is present and names the user's own ID,
            ' ignoring case. Non-administrators go straight to softwareLizenzPruefen.
            If LoginInfo.LizenzSoftware <> "" Then
                Benutzer.LizenzSoftware = LoginInfo.LizenzSoftware
                Benutzer.GueltigBis = LoginInfo.IDGueltigBis
            ElseIf Benutzer.Admin Then
                If LoginInfo.AdminID = "" Then
                    Throw (New clsExSoftwareLizenzNichtGueltig)
                End If
                If Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then
                    ' LizenzInfo des BenutzerAccounts anzeigen statt des Admins
                    Throw (New clsExSoftwareLizenzNichtGueltig)
                End If
            End If
            If Not Benutzer.softwareLizenzPruefen Then
                Throw (New clsExSoftwareLizenzNichtGueltig)
            End If
            ' Year > 1 separates a real date from the default DateTime, whose year is 1. For
            ' example, an IDGueltigBis of yesterday fails, while an unset value skips the test.
            If LoginInfo.IDGueltigBis.Year > 1 And LoginInfo.IDGueltigBis < Today Then
                Throw (New clsExSoftwareLizenzNichtGueltig)
            End If
            ' The adapter is attached to the user object as the last step, reached only after
            ' every check has passed.
            Benutzer.DB = Me
        Catch OExep As OracleException
            ' ORA-01017 (invalid username or password) and ORA-28000 (account locked) are mapped
            ' to the same messages used by the procedure checks above; other Oracle errors are
            ' rethrown unchanged.
            If OExep.Code = 1017 Then
                Throw (New clsMeltenorException("FMIhreEingabeIstUngueltig"))
            ElseIf OExep.Code = 28000 Then
                Throw (New clsMeltenorException("FMIhrKontoIstGesperrt"))
            Else
                Throw (OExep)
            End If
        Catch ex As Exception
            ' For any other failure Benutzer is cleared, so the Finally block assigns Nothing as
            ' the result while the exception propagates.
            Benutzer = Nothing
            Throw (ex)
        Finally
            ' close() and dispose() run on every path through the Try block, whether the login
            ' succeeded or failed.
            close()
            dispose()
            login = Benutzer
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of BenutzerVSel in a new DataTable; dispose() runs only after Fill has
    ''' completed.
    ''' </summary>
    Public Overrides Function getBenutzerListe() As System.Data.DataTable
        Dim oraDa As New OracleDataAdapter
        Try
            oraDa.SelectCommand = New OracleCommand("SELECT * FROM BenutzerVSel", Me.Conn)
            Dim LDT As New DataTable
            oraDa.Fill(LDT)
            Return LDT
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' Passes the language to PROC_Benutzer_Sprache as its single parameter SP, without an explicit
    ''' transaction. Returns True once the call completes and rethrows any error.
    ''' </summary>
    Public Overrides Function setBenutzerSprache(ByVal sprache As String) As Boolean
        Try
            Dim SP As New System.Data.OracleClient.OracleCommand("PKG_Benutzerverwaltung.PROC_Benutzer_Sprache", Conn)
            SP.CommandType = CommandType.StoredProcedure

            SP.Parameters.Add((New OracleParameter("SP", OracleType.VarChar))).Value = sprache

            SP.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Throw ex
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads one user by BID and returns Nothing when no row matches. The BID is an Integer, so its
    ''' text is safe to embed directly in the SQL. The object is built with an empty password before
    ''' the row is copied in.
    ''' </summary>
    Public Overrides Function getBenutzer(ByVal bid As Integer) As clsBenutzer
        Try
            Dim SelBenutzerSW As New OracleCommand("SELECT * FROM BenutzerVSel WHERE BID=" + bid.ToString, Conn)
            Dim BenDA As New OracleDataAdapter(SelBenutzerSW)
            Dim BenDT As New DataTable
            BenDA.Fill(BenDT)
            If BenDT.Rows.Count < 1 Then
                Return Nothing
            End If
            Dim BenRow As DataRow = BenDT.Rows(0)
            Dim neuBen As New clsBenutzer(CStr(BenRow("BenutzerID")), "")
            transferRowToBenutzer(BenRow, neuBen)
            ' A NULL ASTATUS counts as 255, and any nonzero value sets Status to 255. A zero
            ' ASTATUS leaves the status that transferRowToBenutzer set.
            If (CInt(clsConverter.nz(BenDT.Rows(0)("ASTATUS"), 255))) <> 0 Then
                neuBen.Status = 255
            End If
            ' The failed-login count can only rise here. With AnzahlLoginFehl 2 from the row and
            ' LCOUNT 5, the result is 5; with LCOUNT 1 it stays 2. A NULL LCOUNT counts as 0.
            Dim lcount As Integer = CInt(clsConverter.nz(BenDT.Rows(0)("LCOUNT"), 0))
            If lcount > neuBen.AnzahlLoginFehl Then
                neuBen.AnzahlLoginFehl = lcount
            End If

            ' The state flag is reset after these adjustments so that they do not leave the
            ' freshly loaded object marked as changed.
            neuBen.State = clsBaseDbObject.ObjectState.osNotModified

            Return neuBen
        Finally
            dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fills the full parameter set of proc_benutzer_speichern from a user object, with fixed
    ''' VarChar sizes and dates passed through getDBDate. addBenutzer and speicherBenutzer share it,
    ''' while createAdmin builds an equivalent set by hand.
    ''' </summary>
    Private Sub ParameterBenutzer(ByVal pc As OracleParameterCollection, _
                                  ByVal bb As clsBenutzer)
        With pc
            .Add(New OracleParameter("pBID", OracleType.Number)).Value = bb.BID
            .Add(New OracleParameter("pBENUTZERID", OracleType.VarChar, 15)).Value = bb.BenutzerID
            .Add(New OracleParameter("pADMINID", OracleType.VarChar, 15)).Value = bb.AdminID
            .Add(New OracleParameter("pSYSTEMUSERID", OracleType.VarChar, 100)).Value = bb.SystemUserID
            ' Only the password hash goes into the table; the plaintext reaches Oracle through
            ' CREATE USER or ALTER USER instead.
            .Add(New OracleParameter("pKENNWORT", OracleType.VarChar, 255)).Value = bb.Kennwort.Hash
            .Add(New OracleParameter("pSPRACHE", OracleType.VarChar, 10)).Value = bb.Sprache
            .Add(New OracleParameter("pZUNAME", OracleType.VarChar, 60)).Value = bb.Zuname
            .Add(New OracleParameter("pVORNAME", OracleType.VarChar, 60)).Value = bb.Vorname
            .Add(New OracleParameter("pINSTITUTION", OracleType.VarChar, 60)).Value = bb.Institution
            .Add(New OracleParameter("pLIZENZIMBA", OracleType.VarChar, 12)).Value = bb.LizenzMELTENOR
            .Add(New OracleParameter("pLIZENZSOFTWARE", OracleType.VarChar, 255)).Value = bb.LizenzSoftware
            .Add(New OracleParameter("pADMIN", OracleType.Number)).Value = bb.Admin
            .Add(New OracleParameter("pSTATUS", OracleType.Number)).Value = bb.Status
            .Add(New OracleParameter("pANZAHLLOGINFEHL", OracleType.Number)).Value = bb.AnzahlLoginFehl
            .Add(New OracleParameter("pLETZTERLOGINVERSUCH", OracleType.DateTime)).Value = getDBDate(bb.LetzterLoginVersuch)
            .Add(New OracleParameter("pLETZTERLOGIN", OracleType.DateTime)).Value = getDBDate(bb.LetzterLogin)
            .Add(New OracleParameter("pGUELTIGBIS", OracleType.DateTime)).Value = getDBDate(bb.GueltigBis)
            .Add(New OracleParameter("pANGELEGTAM", OracleType.DateTime)).Value = getDBDate(bb.ErstelltAm)
            .Add(New OracleParameter("pGEAENDERTAM", OracleType.DateTime)).Value = getDBDate(bb.GeaendertAm)

        End With
    End Sub

    ''' <summary>
    ''' Creates the Oracle account, grants its roles and reads its User_ID from ALL_USERS, then
    ''' saves the user row and a read right in one transaction. Callers who are not administrators
    ''' get FMFehler before any work starts.
    ''' </summary>
    Public Overrides Function addBenutzer(ByRef BB As clsBenutzer) As Boolean
        ' Neuanlage
        If Not Benutzer.Admin Then
            Throw (New clsMeltenorException("FMFehler"))
        Else
            Dim angelegt As Boolean = False
            Try
                ' The BID is drawn before any DDL, so the same ID goes into the saved row and into
                ' the right granted below.
                BB.BID = getID("BID")
                doSql("CREATE USER " + oraName(BB.BenutzerID) + " identified by """ + oraKennwort(BB.Kennwort.Wert) + """ PROFILE ProMeltenor")
                ' CREATE USER commits implicitly and cannot be rolled back. This flag tells the
                ' catch block to drop the account if a later step fails.
                angelegt = True

                doSql("GRANT meltenorBenutzer TO " + oraName(BB.BenutzerID))
                doSql("GRANT Connect TO " + oraName(BB.BenutzerID))
                ' Oracle stores unquoted user names in upper case, so the lookup upper-cases the
                ' ID and doubles single quotes to keep the string literal valid.
                Dim selpar As String = "SELECT User_ID FROM ALL_USERS WHERE username='" + BB.BenutzerID.ToUpper.Replace("'", "''") + "'"
                Dim OraID As String = doSqlScalar(selpar)
                BB.SystemUserID = OraID

                startTransaction()
                Dim CMD As New OracleCommand("PKG_Benutzerverwaltung.proc_benutzer_speichern", Conn)
                With CMD
                    .CommandType = CommandType.StoredProcedure
                    .Transaction = Trans
                    ParameterBenutzer(.Parameters, BB)
                    .ExecuteNonQuery()
                End With
                BB.State = clsBaseDbObject.ObjectState.osNotModified
                ' The read right on object 0 is added in the same transaction as the row, so both
                ' persist or neither does.
                addRecht_T(0, BB.BID, ObjektRecht.orLESEN)
                commit()

                Return True
            Catch E As Exception
                rollback()
                ' rollback() undoes the row and the right, and DROP USER removes the account
                ' together with the grants given to it.
                If angelegt Then
                    doSql("DROP USER " + oraName(BB.BenutzerID))
                End If
                Throw (E)
            Finally
                dispose()
            End Try

        End If

    End Function

    ''' <summary>
    ''' Stores an administrator row for an Oracle account looked up by name in ALL_USERS. An
    ''' existing BenutzerVSel row with the same ID, compared in upper case, keeps its BID; otherwise
    ''' a new BID is drawn. No admin check, CREATE USER or grant takes place here.
    ''' </summary>
    Public Overrides Function createAdmin(ByRef BB As clsBenutzer) As Boolean
        Try
            Dim tst As String = "SELECT User_ID FROM ALL_USERS WHERE username='" + BB.BenutzerID.ToUpper.Replace("'", "''") + "'"
            Dim OraID As String = doSqlScalar(tst)
            tst = "SELECT BID FROM BenutzerVSel WHERE upper(benutzerID)='" + BB.BenutzerID.ToUpper.Replace("'", "''") + "'"
            Dim tab As DataTable = getTable(tst)
            If tab.Rows.Count > 0 Then
                BB.BID = CInt(clsConverter.dataToString(tab.Rows(0)("BID")))
            Else
                BB.BID = getID("BID")
            End If
            BB.SystemUserID = OraID
            startTransaction()
            Dim CMD As New OracleCommand("PKG_Benutzerverwaltung.proc_benutzer_speichern", Conn)
            With CMD
                .CommandType = CommandType.StoredProcedure
                .Transaction = Trans
                With .Parameters
                    .Add((New OracleParameter("pBID", OracleType.Number))).Value = BB.BID
                    .Add((New OracleParameter("pBENUTZERID", OracleType.VarChar))).Value = BB.BenutzerID
                    .Add((New OracleParameter("pADMINID", OracleType.VarChar, 15))).Value = BB.AdminID
                    .Add((New OracleParameter("pSYSTEMUSERID", OracleType.VarChar))).Value = BB.SystemUserID
                    .Add((New OracleParameter("pKENNWORT", OracleType.VarChar))).Value = BB.Kennwort.Hash
                    .Add((New OracleParameter("pSPRACHE", OracleType.VarChar))).Value = BB.Sprache
                    .Add((New OracleParameter("pZUNAME", OracleType.VarChar, 60))).Value = BB.Zuname
                    .Add((New OracleParameter("pVORNAME", OracleType.VarChar, 60))).Value = BB.Vorname
                    .Add((New OracleParameter("pINSTITUTION", OracleType.VarChar, 60))).Value = BB.Institution
                    .Add((New OracleParameter("pLIZENZIMBA", OracleType.VarChar, 12))).Value = BB.LizenzMELTENOR
                    .Add((New OracleParameter("pLIZENZSOFTWARE", OracleType.VarChar, 255))).Value = BB.LizenzSoftware
                    ' pADMIN is always True here, whatever BB.Admin holds; this is the difference
                    ' from the shared ParameterBenutzer path.
                    .Add((New OracleParameter("pADMIN", OracleType.Number))).Value = True
                    .Add((New OracleParameter("pSTATUS", OracleType.Number))).Value = BB.Status
                    .Add((New OracleParameter("pANZAHLLOGINFEHL", OracleType.Number))).Value = BB.AnzahlLoginFehl
                    .Add((New OracleParameter("pLETZTERLOGINVERSUCH", OracleType.DateTime))).Value = getDBDate(BB.LetzterLoginVersuch)
                    .Add((New OracleParameter("pLETZTERLOGIN", OracleType.DateTime))).Value = getDBDate(BB.LetzterLogin)
                    .Add((New OracleParameter("pGUELTIGBIS", OracleType.DateTime))).Value = getDBDate(BB.GueltigBis)
                    .Add((New OracleParameter("pANGELEGTAM", OracleType.DateTime))).Value = getDBDate(BB.ErstelltAm)
                    .Add((New OracleParameter("pGEAENDERTAM", OracleType.DateTime))).Value = getDBDate(BB.GeaendertAm)
                End With
                .ExecuteNonQuery()
            End With
            commit()
            ' The state is set only after commit, so a failed save leaves BB's state as it was.
            BB.State = clsBaseDbObject.ObjectState.osNotModified

            Return True
        Catch E As Exception
            rollback()
            Throw (E)
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates an existing user: it refreshes SystemUserID from ALL_USERS, saves the row through
    ''' the shared parameter set and adds a read right on object 0 only when the user has none. The
    ''' Oracle password is changed after the commit.
    ''' </summary>
    Public Overrides Function speicherBenutzer(ByRef BB As clsBenutzer) As Boolean
        ' Speicherung eines existierenden Benutzers
        If Not Benutzer.Admin Then
            Throw (New clsMeltenorException("FMFehler"))
        Else
            Try
                Dim tst As String = "SELECT User_ID FROM ALL_USERS WHERE username='" + BB.BenutzerID.ToUpper.Replace("'", "''") + "'"
                Dim OraID As String = doSqlScalar(tst)
                BB.SystemUserID = OraID
                startTransaction()
                Dim SC As New OracleCommand("PKG_Benutzerverwaltung.proc_benutzer_speichern", Conn)
                SC.Transaction = Trans
                SC.CommandType = CommandType.StoredProcedure
                ParameterBenutzer(SC.Parameters, BB)
                SC.ExecuteNonQuery()
                If getRecht_T(0, BB.BID) = ObjektRecht.orKEIN Then
                    addRecht_T(0, BB.BID, ObjektRecht.orLESEN)
                End If
                commit()
                ' With an empty Wert no ALTER USER is issued, and the Oracle account keeps its
                ' current password.
                If BB.Kennwort.Wert <> "" Then
                    doSql("ALTER USER " + oraName(BB.BenutzerID) + " identified by """ + oraKennwort(BB.Kennwort.Wert) + """")
                End If
                ' BB is ByRef, so the caller receives a freshly loaded object instead of the one
                ' it passed in. The new object is reattached to this adapter only when it is the
                ' logged-in user.
                BB = getBenutzer(BB.BID)
                If Benutzer.BID = BB.BID Then
                    BB.DB = Me
                End If
                Return True
            Catch E As Exception
                rollback()
                Throw (E)
            Finally
                dispose()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Drops the Oracle account, then deletes the user's data through proc_benutzer_loeschen and
    ''' returns the count that the procedure writes to anzObjekte.
    ''' </summary>
    Public Overrides Function deleteBenutzer(ByRef BB As clsBenutzer) As Integer
        If Not Benutzer.Admin Then
            Throw (New clsMeltenorException("FMFehler"))
        Else
            Try
                Dim anzahl As Integer
                ' Runs before the user's rows are removed and outside the transaction.
                doSql("DROP USER " + oraName(BB.BenutzerID))
                startTransaction()
                Dim SC As New OracleCommand("PKG_Benutzerverwaltung.proc_benutzer_loeschen", Conn)
                With SC
                    .CommandType = CommandType.StoredProcedure
                    With .Parameters
                        .Add(createPar("pBID", OracleType.Number, False, ParameterDirection.Input)).Value = BB.BID
                        .Add(createPar("anzObjekte", OracleType.Number, True, ParameterDirection.Output)).Value = -1
                    End With
                    .Transaction = Trans
                    .ExecuteNonQuery()
                    ' The count is read from the output parameter before commit and is returned
                    ' only if the commit succeeds.
                    anzahl = CInt(.Parameters("anzObjekte").Value)
                End With
                commit()
                Return anzahl

            Catch E As Exception
                rollback()
                Throw (E)
            Finally
                dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills TabellenName in DS with rows for the selected objects of liste, running sql in batches
    ''' of at most maxIN IDs. sql is a format string: {0} receives the logged-in user's BID and {1}
    ''' a comma-separated ID list. For example, with maxIN 3 and selected IDs 5, 7, 9 and 11, it
    ''' runs once with 5,7,9 and once with 11.
    ''' </summary>
    Public Overrides Sub getTableFromListe(ByVal liste As clsLBaseDBObject, ByVal sql As String, ByVal TabellenName As String, ByVal DS As DataSet)
        Dim O As clsBaseDbObject
        Dim DA As New OracleDataAdapter ' prepare new da
        Dim i As Integer = 0
        Dim part As String = ""
        Try

            For Each O In liste.Values
                If O.Flag(DbObjectFlags.flSelect) Then 'falls O ausgewählt
                    i += 1
                    If part <> "" Then
                        part &= ","
                    End If
                    part &= O.ID.ToString
                End If
                ' The batch is sent as soon as maxIN IDs are collected, which keeps each IN list
                ' within that limit; the counter and the list then start over.
                If i = maxIN Then ' abarbeitung der bisher gesammelten teilmenge
                    DA.SelectCommand = New OracleCommand(String.Format(sql, Benutzer.BID, part), Conn)
                    DA.Fill(DS, TabellenName)
                    i = 0
                    part = ""
                End If
            Next
            ' Any IDs left from a final partial batch are loaded here; with no selected objects,
            ' no query runs at all.
            If i > 0 Then
                DA.SelectCommand = New OracleCommand(String.Format(sql, Benutzer.BID, part), Conn)
                DA.Fill(DS, TabellenName)
            End If
        Finally
            dispose()
        End Try
    End Sub

    ''\addtogroup ImportBereich
    ''\{
    Protected Overrides Sub importTabelle(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)
        ' Writes one DataSet table back through the PKG_save_Object procedure for the given object
        ' type, binding row columns to procedure parameters with the matching bind_ROW_ helper. A
        ' table that is missing from the DataSet is skipped without error.
        Dim tabelle As String = getTabelleFromTyp(typ)
        Dim IDName As String = getIDFormTyp(typ)
        If Not GibtEsTabelle(ds, tabelle) Then
            Exit Sub
        End If
        Dim dt As DataTable = ds.Tables(tabelle)
        Try
            startTransaction()
            Dim DA As New OracleDataAdapter
            Dim com As OracleCommand
            com = getProcedure()
            com.Transaction = Trans
            ' Each supported type sets both the procedure name and its parameter bindings, and the
            ' two must stay paired because the binder decides which row columns feed the
            ' procedure.
            Select Case typ
                Case meltenorObjektTyp.meltenorOTFirma
                    com.CommandText = "PKG_save_Object.PROC_save_Firma"
                    bind_ROW_Firma_to_Proc(com.Parameters)
                Case meltenorObjektTyp.meltenorOTKlient
                    com.CommandText = "PKG_save_Object.PROC_save_Klient"
                    bind_ROW_Klient_to_Proc(com.Parameters)
                Case meltenorObjektTyp.meltenorOTAnforderung
                    com.CommandText = "PKG_save_Object.PROC_save_Anforderung"
                    bind_ROW_Anforderung_to_Proc(com.Parameters)
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    com.CommandText = "PKG_save_Object.PROC_save_Faehigkeit"
                    bind_ROW_Faehigkeit_to_Proc(com.Parameters)
                Case meltenorObjektTyp.meltenorOTVergleich
                    com.CommandText = "PKG_save_Object.PROC_save_Vergleich"
                    bind_ROW_Vergleich_to_Proc(com.Parameters)
            End Select
            DA.InsertCommand = com
            DA.InsertCommand.Prepare()
            ' Update sends rows through InsertCommand only, so rows in the Added state are written
            ' and unchanged rows are skipped; rows in other states would need update or delete
            ' commands, which are not set here.
            DA.Update(dt)
            ' Commit and rollback go through Trans directly, so either all rows of the table are
            ' written or none are.
            Trans.Commit()
        Catch ex As Exception
            Trans.Rollback()
            Throw (ex)
        Finally
            dispose()
        End Try
    End Sub
    ''\}

End Class
End Namespace
