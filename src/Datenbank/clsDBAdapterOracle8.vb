' Implements Oracle data access on top of clsDbAdapter: plain SQL and stored-procedure calls,
' rights management for objects and users, and loading and saving of the folder tree. Every
' command reaches the database through the Conn property, which opens the inherited connection on
' demand, and the transactional "_T" methods also go through Trans, which starts a transaction
' lazily and keeps it in _Transaction. The public entry points usually start a transaction, call
' the "_T" helpers, then commit or roll back, and always end in dispose, which closes the
' connection so that the next call reopens it. Saving the rights of one object cascades to
' dependent objects through setzteAbhaengigkeiten_T, which recurses back into
' saveRechtverwaltungRID_T. The folder tree is rebuilt recursively from one flat table linked by
' OSID and VaterOSID.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.OracleClient
Imports nornetia.Hilfsklassen
Imports nornetia.Datenbank

Namespace Datenbank
    Partial Public Class clsDBAdapterOracle8

        Inherits clsDbAdapter
        '-----------------------------------------------
        '               Konstanten
        '-----------------------------------------------
        Private Const VARCHAR As OracleType = OracleType.VarChar
        Private Const NUMBER As OracleType = OracleType.Number
        Private Const DATETIME As OracleType = OracleType.DateTime
        Private Const DirIN As ParameterDirection = ParameterDirection.Input
        Private Const DirOUT As ParameterDirection = ParameterDirection.Output
        Private Const DirINOUT As ParameterDirection = ParameterDirection.InputOutput
        Private Const maxIN As Integer = 50

#Region "Datenelmente"

        '-----------------------------------------------
        '               Elemente
        '-----------------------------------------------
        ' Verbindungselement zur DB
        Protected _Transaction As OracleTransaction
        Private _instance As String
        Private _userid As String
        Private _pwd As String
#End Region

#Region "Properties"
        '-----------------------------------------------
        '               Properties
        '-----------------------------------------------
        Protected Shadows ReadOnly Property Conn() As OracleConnection
            Get
                ' Opening here, on every access, lets callers use Conn right after dispose has
                ' closed the connection; open leaves an already open connection alone.
                Me.open()
                Return Me._Connection
            End Get
        End Property
        Public Shadows ReadOnly Property Trans() As OracleTransaction
            Get
                ' A transaction is created only when none is stored, so several "_T" calls in a
                ' row share one transaction; after Commit or Rollback the field still holds the
                ' finished object until close clears it.
                If Me._Transaction Is Nothing Then
                    Me._Transaction = Me.Conn.BeginTransaction()
                End If
                Return Me._Transaction
            End Get
        End Property
#End Region


        Public Overrides Sub startTransaction()
            ' Unlike Trans, this always begins a new transaction and replaces any stored one, so
            ' public methods call it first to get a fresh unit of work.
            Me._Transaction = Me.Conn.BeginTransaction()
        End Sub
        Public Overrides Sub commit()
            ' If no transaction exists yet, Trans first begins one, so commit then commits an
            ' empty transaction rather than failing.
            Me.Trans.Commit()
        End Sub
        Public Overrides Sub rollback()
            Me.Trans.Rollback()
        End Sub

        Protected Overrides Function open() As Boolean
            Dim b As Boolean = False
            ' Any state other than Open triggers Open, so a closed connection is reopened; the
            ' result is True whenever Open does not throw.
            If (Me._Connection.State <> ConnectionState.Open) Then
                Me._Connection.Open()
            End If
            b = True
            Return b
        End Function

        Private Sub close()
            Try
                ' A transaction still in _Transaction is committed, not rolled back, on close, but
                ' only while it still reports a Connection; either way the field is reset so the
                ' next Trans starts anew.
                If Not Me._Transaction Is Nothing Then
                    If Not Me._Transaction.Connection Is Nothing Then
                        Me._Transaction.Commit()
                    End If
                    Me._Transaction = Nothing
                End If
                If (Me._Connection.State <> ConnectionState.Closed) Then
                    Me._Connection.Close()
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Overridable Shadows Sub dispose()
            ' Most public methods call this in Finally, so they leave the connection closed and
            ' end any pending transaction through close.
            If Not IsNothing(Me._Connection) Then
                Me.close()
            End If
        End Sub

        Protected Overrides Function doSql(ByVal sql As String) As Integer
            ' Runs outside any transaction and returns the affected row count; the command is
            ' disposed even when execution throws.
            Dim c As OracleCommand = New OracleCommand(sql, Me.Conn)
            Try
                Return c.ExecuteNonQuery()
            Finally
                c.Dispose()
            End Try
        End Function

        Protected Overrides Function doSql_T(ByVal sql As String) As Integer
            ' Same as doSql, but enlisted in the shared transaction through Trans, which may start
            ' that transaction.
            Dim c As OracleCommand = New OracleCommand(sql, Me.Conn, Me.Trans)
            Try
                Return c.ExecuteNonQuery()
            Finally
                c.Dispose()
            End Try
        End Function

        Protected Overrides Function doSqlScalar_T(ByVal sql As String) As String
            Dim c As OracleCommand = New OracleCommand(sql, Me.Conn, Me.Trans)
            Try
                ' The scalar result is turned into text by clsConverter.dataToString, so callers
                ' get a string whatever column type the query returns.
                Return clsConverter.dataToString(c.ExecuteScalar())
            Finally
                c.Dispose()
            End Try
        End Function

        Protected Function doSqlScalar(ByVal sql As String) As String
            Dim c As OracleCommand = New OracleCommand(sql, Me.Conn)
            Try
                Return clsConverter.dataToString(c.ExecuteScalar())
            Finally
                c.Dispose()
            End Try
        End Function

        Public Overrides Function getDTBranchen() As DataTable
            Try
                Dim SQL As String = "SELECT Branche FROM BranchenVSel ORDER BY Branche"
                Dim DBCmd As New OracleCommand(SQL, Conn)
                Dim DBDap As New OracleDataAdapter(DBCmd)
                Dim DTBra As New DataTable

                DBDap.Fill(DTBra)

                Return DTBra
            Finally
                ' dispose in Finally closes the connection whether or not Fill succeeded, so the
                ' returned table is already fully in memory.
                dispose()
            End Try
        End Function

        Protected Overrides Function getID(ByVal id As String) As Integer
            Try
                ' The argument is a sequence name placed straight into the SQL text; for example
                ' getID("OSID") runs "SELECT OSID.NEXTVAL AS ID FROM dual" and returns the next
                ' number.
                Dim cmd As New OracleClient.OracleCommand("SELECT " & id & ".NEXTVAL AS ID FROM dual", Conn)
                Dim intValue As Integer
                intValue = CInt(cmd.ExecuteScalar())
                Return intValue
            Catch ex As Exception
                Throw ex
            Finally
                ' Closing here also commits any pending transaction through close, which is why
                ' saveOrdner fetches its new IDs before starting its own transaction.
                Me.dispose()
            End Try
        End Function

        Protected Overrides Function getTypFromRID_T(ByVal rid As Integer) As meltenorObjektTyp
            ' Runs inside the shared transaction so that it sees rights and objects written
            ' earlier in the same save.
            Dim cmd As New OracleClient.OracleCommand("meltenor.GET_TYP_FROM_RID", Conn, Trans)

            With cmd
                .CommandType = System.Data.CommandType.StoredProcedure
                .Parameters.Add(New OracleParameter("pRID", OracleType.Number)).Value = rid
                ' The stored function's result comes back through the ReturnValue parameter and is
                ' mapped to meltenorObjektTyp.
                .Parameters.Add(New OracleParameter("pRetValue", OracleType.Number)).Direction = ParameterDirection.ReturnValue
                .ExecuteNonQuery()
            End With
            Return CType(CInt(cmd.Parameters("pRetValue").Value), meltenorObjektTyp)
        End Function

        ''' <summary>
        ''' Builds a stored-procedure command on the open connection with no CommandText; the caller
        ''' must set the procedure name before executing.
        ''' </summary>
        Private Function getProcedure() As OracleCommand
            Dim cmd As New OracleCommand()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = Me.Conn
            Return cmd
        End Function

        Private Function getProcedure(ByVal text As String) As OracleCommand
            Dim cmd As New OracleCommand()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = Me.Conn
            cmd.CommandText = text
            Return cmd
        End Function

        ''' <summary>
        ''' Like getProcedure(text), but also bound to the shared transaction; getCommandTrans and
        ''' getCommand are the plain-SQL equivalents.
        ''' </summary>
        Private Function getProcedureTrans(ByVal text As String) As OracleCommand
            Dim cmd As New OracleCommand()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = Me.Conn
            cmd.Transaction = Me.Trans
            cmd.CommandText = text
            Return cmd
        End Function

        Private Function getCommandTrans(ByVal text As String) As OracleCommand
            Dim cmd As New OracleCommand()
            cmd.CommandType = CommandType.Text
            cmd.Connection = Me.Conn
            cmd.Transaction = Me.Trans
            cmd.CommandText = text
            Return cmd
        End Function

        Private Function getCommand(ByVal text As String) As OracleCommand
            Dim cmd As New OracleCommand()
            cmd.CommandType = CommandType.Text
            cmd.Connection = Me.Conn
            cmd.CommandText = text
            Return cmd
        End Function

        Private Function getTable(ByVal sqlText As String) As DataTable
            ' Runs without a transaction and leaves the connection open; callers decide when to
            ' call dispose.
            Dim cmd As New System.Data.OracleClient.OracleCommand(sqlText, Conn)
            Dim da As New System.Data.OracleClient.OracleDataAdapter(cmd)
            Dim table As New DataTable()
            da.Fill(table)
            Return table
        End Function
#Region "Rechtverwaltung"
        ''' <summary>
        ''' addRecht_T and saveRecht_T send identical calls to PROC_save_Recht, so adding and
        ''' changing a right are the same operation in the database.
        ''' </summary>
        Public Overrides Sub addRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)
            Dim cmd As New OracleCommand("PKG_Rechteverwaltung.PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New OracleParameter("pRID", OracleType.Number)).Value = rid
            cmd.Parameters.Add(New OracleParameter("pBID", OracleType.Number)).Value = bid
            cmd.Parameters.Add(New OracleParameter("pRecht", OracleType.Number)).Value = recht
            cmd.ExecuteNonQuery()
        End Sub
        Public Overrides Sub deleteRecht_T(ByVal rid As Integer, ByVal bid As Integer)
            Dim cmd As New OracleCommand("PKG_Rechteverwaltung.PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New OracleParameter("pRID", OracleType.Number)).Value = rid
            cmd.Parameters.Add(New OracleParameter("pBID", OracleType.Number)).Value = bid
            ' Removing a right is expressed as saving the value 0 for the pair of RID and BID.
            cmd.Parameters.Add(New OracleParameter("pRecht", OracleType.Number)).Value = 0
            cmd.ExecuteNonQuery()
        End Sub
        Public Overrides Sub saveRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)
            Dim cmd As New OracleCommand("PKG_Rechteverwaltung.PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New OracleParameter("pRID", OracleType.Number)).Value = rid
            cmd.Parameters.Add(New OracleParameter("pBID", OracleType.Number)).Value = bid
            cmd.Parameters.Add(New OracleParameter("pRecht", OracleType.Number)).Value = recht
            cmd.ExecuteNonQuery()
        End Sub

        Public Overrides Function anzahlRecht_T(ByVal rid As Integer, ByVal recht As ObjektRecht) As Integer
            Dim cmd As OracleCommand = Nothing
            Try
                ' Counts the rows for one object that hold exactly the given right; ExecuteScalar
                ' returns the count in column c.
                Dim sqlText As String = "SELECT count(Recht) as c FROM Rechte WHERE RID=" & rid.ToString & " AND Recht=" & CStr(recht)
                cmd = New OracleCommand(sqlText, Conn, Trans)
                Dim i As Integer = 0

                i = CInt(cmd.ExecuteScalar())
                Return i
            Finally
                cmd.Dispose()
            End Try
        End Function
        Public Overrides Function getRecht_T(ByVal rid As Integer, ByVal bid As Integer) As ObjektRecht
            Dim cmd As OracleCommand = Nothing
            Try
                Dim sqlText As String = "SELECT Recht FROM Rechte WHERE RID=" & rid.ToString & " AND BID=" & bid.ToString
                cmd = New OracleCommand(sqlText, Conn, Trans)
                Dim i As Integer = 0

                ' With no matching row ExecuteScalar gives Nothing, which CInt turns into 0, so a
                ' missing entry yields orKEIN; for example a stored Recht of 2 returns ObjektRecht
                ' value 2, while 0 or a negative value returns orKEIN.
                i = CInt(cmd.ExecuteScalar())
                If i > 0 Then
                    ' The query is executed a second time to produce the returned value rather
                    ' than reusing i.
                    Return CType(CInt(cmd.ExecuteScalar()), ObjektRecht)
                End If
                Return ObjektRecht.orKEIN
            Finally
                cmd.Dispose()
            End Try
        End Function
        Public Overrides Sub setRechteBeispielprofile()
            Try
                ' Runs outside a transaction, and dispose then closes the connection.
                Dim cmd As OracleCommand = Me.getProcedure("PKG_Rechteverwaltung.PROC_setRechteBeispielprofile")
                cmd.ExecuteNonQuery()
            Finally
                Me.dispose()
            End Try
        End Sub
        Public Overloads Overrides Function getRechtverwaltung(ByVal bid As Integer, ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
            Try
                ' Loading runs in its own transaction so the "_T" helper reads consistent data; on
                ' failure it rolls back and rethrows the original exception.
                Me.startTransaction()
                Dim rv As clsRechteverwaltung = getRechtverwaltung_T(bid, rid, ridliste)
                Me.Trans.Commit()
                Return rv
            Catch ex As Exception
                Me.Trans.Rollback()
                Throw
            Finally
                Me.dispose()
            End Try
        End Function

        Protected Overrides Function getRechtverwaltung_T(ByVal bid As Integer, ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
            Dim da As New OracleClient.OracleDataAdapter()
            Try
                Dim SQLCode As String
                ' An RID of -1 means several objects at once, listed in ridliste, and reads the
                ' fixed view RechteverwaltungVLeer; any other RID lists every user from
                ' BenutzerVSel with that user's right on the object.
                If rid = -1 Then
                    SQLCode = "SELECT * FROM RechteverwaltungVLeer"
                Else
                    ' The user name is built as "Zuname, Vorname" followed by ", Institution" when
                    ' an institution is set; DECODE appends a single space when it is Null.
                    SQLCode = "SELECT B.BID AS BID, (b.Zuname || ', ' || b.Vorname || "
                    SQLCode &= "  DECODE(B.Institution, Null,' ', ', ' || b.Institution)) AS Benutzer, "
                    ' The correlated subquery gives Null for users without a row in Rechte for
                    ' this RID, and the loop below turns that into 0.
                    SQLCode &= " (SELECT Recht FROM meltenor.Rechte R WHERE R.BID=B.BID AND RID=" _
                     & rid.ToString & ") AS Recht"
                    SQLCode &= " FROM meltenor.BenutzerVSel B "
                End If

                da.SelectCommand = New OracleCommand(SQLCode, Me.Conn, Me.Trans)

                Dim ds As New DataSet()
                da.Fill(ds, "BenutzerRechte")
                Dim dtBenutzerRechte As New DataTable
                dtBenutzerRechte = ds.Tables("BenutzerRechte")

                Dim pk(0) As DataColumn
                ' BID becomes the primary key so clsRechteverwaltung and the Select calls in
                ' saveRechtverwaltungRID_T can find a user's row by BID; duplicate BIDs would make
                ' this assignment throw.
                pk(0) = dtBenutzerRechte.Columns("BID")
                dtBenutzerRechte.PrimaryKey = pk

                For Each dr As DataRow In dtBenutzerRechte.Rows
                    ' Null becomes 0, so every row holds a number that later CType(...Integer)
                    ' calls can read.
                    If IsDBNull(dr.Item("Recht")) Then
                        dr.Item("Recht") = 0
                    End If
                Next
                ' The ridliste constructor is used for the multi-object case and the single-RID
                ' constructor otherwise, matching how saveRechtverwaltung later tells the two
                ' cases apart.
                If rid = -1 Then
                    Return New clsRechteverwaltung(bid, ridliste, dtBenutzerRechte)
                Else
                    Return New clsRechteverwaltung(bid, rid, dtBenutzerRechte)
                End If
            Finally
                da.Dispose()
            End Try
        End Function
        Public Overloads Overrides Function saveRechtverwaltung(ByVal rv As clsRechteverwaltung) As Boolean
            Dim i As Integer

            Try
                Me.startTransaction()
                ' For the multi-object case each entry of the semicolon-separated list is saved in
                ' turn, all in the same transaction; for example a ridListe of "12;15" saves RID
                ' 12 and then RID 15, and each piece must convert to an Integer.
                If rv.rid = -1 Then

                    Dim r() As String = rv.ridListe.Split(";"c)

                    For i = 0 To r.GetUpperBound(0)
                        saveRechtverwaltungRID_T(CType(r(i), Integer), rv)
                    Next i
                Else
                    saveRechtverwaltungRID_T(rv.rid, rv)
                End If
                ' The commit comes only after every RID and all its dependent objects are saved,
                ' so one failure rolls back the whole set.
                Me.Trans.Commit()
                Return True
            Catch ex As Exception
                saveRechtverwaltung = False
                ' On any error the transaction is rolled back and the error is rethrown as
                ' clsMeltenorException carrying the original message.
                Me.Trans.Rollback()
                ' Only the message is kept in the clsMeltenorException.
                Throw (New clsMeltenorException(ex.Message))
            Finally
                Me.dispose()
            End Try
        End Function

        Private Sub saveRechtverwaltungRID_T(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)

            ' The current user must hold owner rights on the object, as judged by
            ' clsBaseDbObject.isBesitzer; otherwise nothing is written and the save fails with
            ' "FMRechteverletzung".
            If Not (clsBaseDbObject.isBesitzer(Me.getRecht_T(rid, Benutzer.BID))) Then
                Throw New clsMeltenorException("FMRechteverletzung")
            End If

            ' One procedure command is prepared once with placeholder values of -1 and then
            ' reused, with only pBID and pRecht changed for each row.
            Dim cmd As New OracleCommand("PKG_Rechteverwaltung.PROC_save_Recht", Conn, Trans)

            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New OracleParameter("pRID", OracleType.Number)).Value = rid
            cmd.Parameters.Add(New OracleParameter("pBID", OracleType.Number)).Value = -1
            cmd.Parameters.Add(New OracleParameter("pRecht", OracleType.Number)).Value = -1
            cmd.Prepare()

            Dim dr As DataRow
            Dim drA() As DataRow

            ' Rows for all other users are written first, and the current user's own row is
            ' written last in the second loop.
            drA = rv.RechteTable.Select("BID<>" & Benutzer.BID.ToString)
            For Each dr In drA
                ' A Recht of -1 or below is skipped, so that user's stored right stays unchanged;
                ' 0 is written and so removes the right, the same as deleteRecht_T.
                If CType(dr.Item("Recht"), Integer) > -1 Then
                    cmd.Parameters("pBID").Value = CType(dr.Item("bid"), Integer)
                    cmd.Parameters("pRecht").Value = CType(dr.Item("Recht"), Integer)
                    cmd.ExecuteNonQuery()
                End If
            Next dr

            drA = rv.RechteTable.Select("BID=" & Benutzer.BID.ToString)
            For Each dr In drA
                If CType(dr.Item("Recht"), Integer) > -1 Then
                    cmd.Parameters("pBID").Value = CType(dr.Item("bid"), Integer)
                    cmd.Parameters("pRecht").Value = CType(dr.Item("Recht"), Integer)
                    cmd.ExecuteNonQuery()
                End If
            Next dr

            ' After the object's own rights are saved, they are carried over to its dependent
            ' objects.
            Me.setzteAbhaengigkeiten_T(rid, rv)

        End Sub

        Private Sub setzteAbhaengigkeiten_T(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)

            Dim id() As Integer
            Dim ot As meltenorObjektTyp

            ' Companies and clients have no dependents handled here, so the cascade stops for
            ' them.
            ot = Me.getTypFromRID_T(rid)
            If ot = meltenorObjektTyp.meltenorOTFirma Or ot = meltenorObjektTyp.meltenorOTKlient Then
                Exit Sub
            End If
            ' The array has indexes 0 to 4; only 1 to 4 are used, one per dependent ID that
            ' get_Abhaengige_IDs returns.
            ReDim id(4)
            Me.getAbhaengigeIDs_T(id, rid, ot)
            For i As Integer = 1 To 4
                If id(i) <> -1 Then
                    ' A dependent object is changed only when the current user owns it; others are
                    ' skipped silently instead of raising the error that saveRechtverwaltungRID_T
                    ' would throw.
                    If clsBaseDbObject.isBesitzer(Me.getRecht_T(id(i), Benutzer.BID)) Then
                        Dim rva As clsRechteverwaltung
                        rva = Me.getRechtverwaltung_T(Benutzer.BID, id(i), "")
                        ' The dependent object's rights are widened from the base object's, then
                        ' saved through saveRechtverwaltungRID_T, which runs this cascade again
                        ' for that object's own dependents.
                        setzeRechteInAbhaengigkeit_T(rv, rva)
                        Me.saveRechtverwaltungRID_T(id(i), rva)
                    End If
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Arrays are reference types, so the values written into id here are seen by the caller
        ''' even though the parameter is ByVal.
        ''' </summary>
        Private Sub getAbhaengigeIDs_T(ByVal id() As Integer, ByVal rid As Integer, ByVal ot As meltenorObjektTyp)
            ' Every slot starts at -1, which callers read as "no dependent object".
            For i As Integer = 1 To 4
                id(i) = -1
            Next i

            Dim cmd As New OracleCommand("meltenor.get_Abhaengige_IDs", Me.Conn, Me.Trans)
            With cmd
                .CommandType = CommandType.StoredProcedure
                With .Parameters
                    .Add(Me.createPar("pRID", OracleType.Number, False, DirIN)).Value = rid
                    .Add(Me.createPar("pOT", OracleType.Number, False, DirIN)).Value = CInt(ot)
                    ' The four output parameters deliver up to four dependent IDs; each is preset
                    ' to -1 before the call.
                    .Add(Me.createPar("pID1", OracleType.Number, True, DirOUT)).Value = -1
                    .Add(Me.createPar("pID2", OracleType.Number, True, DirOUT)).Value = -1
                    .Add(Me.createPar("pID3", OracleType.Number, True, DirOUT)).Value = -1
                    .Add(Me.createPar("pID4", OracleType.Number, True, DirOUT)).Value = -1
                    cmd.ExecuteNonQuery()
                    ' Each output value is converted to Integer directly, so the procedure must
                    ' return a number in every output parameter.
                    id(1) = CType(.Item("pID1").Value, Integer)
                    id(2) = CType(.Item("pID2").Value, Integer)
                    id(3) = CType(.Item("pID3").Value, Integer)
                    id(4) = CType(.Item("pID4").Value, Integer)
                End With
            End With
        End Sub

        Private Sub setzeRechteInAbhaengigkeit_T(ByVal rvBasis As clsRechteverwaltung, ByVal rvAbhaengig As clsRechteverwaltung)
            Dim bid As Integer

            ' Every user with any right above 0 on the base object gets at least orLESEN on the
            ' dependent object; existing rights there are never lowered or replaced.
            For Each dr As DataRow In rvBasis.RechteTable.Rows
                If CType(dr("Recht"), Integer) > 0 Then
                    bid = CType(dr("BID"), Integer)
                    ' For example, a user with right 2 on the base object and orKEIN on the
                    ' dependent object gets orLESEN, while a user who already has any right on the
                    ' dependent object keeps it.
                    If rvAbhaengig.getRecht(bid) = ObjektRecht.orKEIN Then
                        rvAbhaengig.setRecht(bid, ObjektRecht.orLESEN)
                    End If
                End If
            Next dr
        End Sub


#End Region

#Region "Ordner"
        Public Overrides Function getOrdner() As clsTreeNode
            Try
                ' The cleanup procedure runs before reading, so the tree is built from the tidied
                ' structure; neither step uses a transaction.
                Dim cmd As New OracleClient.OracleCommand("PKG_Ordnerverwaltung.PROC_Ordner_Bereinigen", Me.Conn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.ExecuteNonQuery()

                Dim dataAd As New OracleClient.OracleDataAdapter("SELECT * FROM OrdnerstrukturVSel", Me.Conn)
                Dim dt As New DataTable()
                Dim r() As DataRow
                Dim r0 As DataRow
                Dim tn As clsTreeNode
                dataAd.Fill(dt)
                ' The root is the single row whose VaterOSID is 0; if there is none, or more than
                ' one, a placeholder root with OSID -1 and no children is returned.
                r = dt.Select("VaterOSID=0")
                If r.Length = 1 Then
                    r0 = r(0)
                    tn = New clsTreeNode(CType(r0("osid"), Integer), True)
                    tn.VaterOSID = 0
                    tn.Bezeichnung = clsConverter.dataToString(r0("Bezeichnung"))
                    tn.Typ = "O"
                    tn.ObjektID = 0
                    Me.getChildren(tn, dt)
                    ' The change flags are reset after building, so loading the tree does not
                    ' count as a user change.
                    tn.resetChangedStatus()
                Else
                    'Root fehlt
                    tn = New clsTreeNode(-1, True)
                    tn.VaterOSID = 0
                    tn.Bezeichnung = "Root"
                    tn.Typ = "O"
                    tn.ObjektID = 0
                End If
                ' Runs for both kinds of root; with the placeholder root the rows with status 1
                ' are still passed to OpenTree.
                Me.openFolder(tn, dt)
                Return tn
            Finally
                Me.dispose()
            End Try
        End Function

        Private Sub openFolder(ByVal r As clsTreeNode, ByRef dt As DataTable)
            Dim dr As DataRow
            Dim dra As DataRow()

            ' Every row with status 1 is opened on the root node, whatever its depth in the tree.
            dra = dt.Select("status=1")
            For Each dr In dra
                r.OpenTree(CType(dr.Item("OSID"), Integer))
            Next dr
        End Sub

        Public Overrides Sub getChildren(ByRef node As clsTreeNode, ByRef dt As DataTable)
            Dim item As clsTreeItem
            Dim itemNode As clsTreeNode
            Dim firma As Profile.clsFirma
            Dim anforderung As Profile.clsAnforderung
            Dim klient As Profile.clsKlient
            Dim faehigkeit As Profile.clsFaehigkeit
            Dim vergleich As Profile.clsVergleich
            Dim istObjekt As Boolean
            Dim drArray() As DataRow
            Dim dr As DataRow

            ' Children are the rows whose VaterOSID equals this node's OSID; folders recurse depth
            ' first and other rows become leaf items.
            drArray = dt.Select("VaterOSID=" & node.OSID.ToString)
            If drArray.Length > 0 Then
                For Each dr In drArray
                    Dim typ As String = Trim(CStr(dr.Item("Typ")))
                    Select Case typ
                        Case "O"
                            itemNode = New clsTreeNode(CType(dr.Item("OSID"), Integer))
                            itemNode.VaterOSID = node.OSID
                            itemNode.Bezeichnung = clsConverter.dataToString(dr.Item("Bezeichnung"))
                            itemNode.Typ = "O"
                            itemNode.ObjektID = 0
                            ' The open or closed state is recorded on the parent node, using the
                            ' child folder's OSID.
                            If CType(dr.Item("Status"), Integer) = 1 Then
                                node.OpenTree(CType(dr.Item("OSID"), Integer))
                            Else
                                node.CloseTree(CType(dr.Item("OSID"), Integer))
                            End If
                            ' The subfolder is filled before it is attached, so each node is added
                            ' to its parent with all of its children.
                            Me.getChildren(itemNode, dt)
                            node.AddNode(itemNode)
                        Case Else
                            item = New clsTreeItem(CType(dr.Item("OSID"), Integer))
                            item.VaterOSID = node.OSID
                            item.Bezeichnung = clsConverter.dataToString(dr.Item("Bezeichnung"))
                            item.Typ = clsConverter.dataToString(dr.Item("Typ"))
                            ' ObjektID links the item to the profile object it shows, which is
                            ' loaded below with read rights.
                            item.ObjektID = CType(dr.Item("ObjektID"), Integer)
                            istObjekt = False
                            ' The stored label is replaced by the object's Anzeige; an item is
                            ' added only when its type code is Fi, A, K, F or V and the matching
                            ' get method returns an object, so other codes and unloaded objects
                            ' stay out of the tree.
                            Select Case Trim(item.Typ)
                                Case "Fi"
                                    firma = Me.getFirma(ObjektRecht.orLESEN, item.ObjektID)
                                    If Not IsNothing(firma) Then
                                        item.Bezeichnung = firma.Anzeige
                                        istObjekt = True
                                    End If
                                Case "A"
                                    anforderung = Me.getAnforderung(ObjektRecht.orLESEN, item.ObjektID)
                                    If Not IsNothing(anforderung) Then
                                        item.Bezeichnung = anforderung.Anzeige
                                        istObjekt = True
                                    End If
                                Case "K"
                                    klient = Me.getKlient(ObjektRecht.orLESEN, item.ObjektID)
                                    If Not IsNothing(klient) Then
                                        item.Bezeichnung = klient.Anzeige
                                        istObjekt = True
                                    End If
                                Case "F"
                                    faehigkeit = Me.getFaehigkeit(ObjektRecht.orLESEN, item.ObjektID)
                                    If Not IsNothing(faehigkeit) Then
                                        item.Bezeichnung = faehigkeit.Anzeige
                                        istObjekt = True
                                    End If
                                Case "V"
                                    vergleich = Me.getVergleich(ObjektRecht.orLESEN, item.ObjektID)
                                    If Not IsNothing(vergleich) Then
                                        item.Bezeichnung = vergleich.Anzeige
                                        istObjekt = True
                                    End If
                            End Select
                            If istObjekt Then
                                node.AddNode(item)
                            End If

                    End Select
                Next dr
            End If

        End Sub

        Public Overrides Sub saveOrdner(ByVal dt As DataTable)
            ' Every row is stamped with the current user's BID in a new column before being
            ' written.
            dt.Columns.Add("BID", System.Type.GetType("System.Int64"))
            Dim i As Integer
            Dim r As DataRow
            Dim ra() As DataRow
            For Each r In dt.Rows
                i = CType(r.Item("OSID"), Integer)
                r("BID") = Me.Benutzer.BID
                ' An OSID of 0 or less marks a folder not yet stored: it gets a number from the
                ' OSID sequence, and every row that pointed to the old OSID as VaterOSID is
                ' redirected to the new one; for example a new folder -3 that receives 500 moves
                ' its children from VaterOSID -3 to 500.
                If i <= 0 Then
                    ' getID closes the connection in its Finally, which is why these IDs are
                    ' fetched before the transaction below begins.
                    r("OSID") = getID("OSID")
                    ra = dt.Select("VaterOSID = " & i.ToString)
                    For Each rn As DataRow In ra
                        rn("VaterOSID") = r("OSID")
                    Next
                End If
            Next r
            Try
                'Mehrere OracleCommands werden verwend
                'wenn die erste fehlschlaegt, funktionieren die anderen nicht
                'dh: der erste oraclecommand erzeugt sein eigenes Connection-Pool
                Me.startTransaction()
                Dim da As New OracleClient.OracleDataAdapter()
                Dim cmd As New OracleClient.OracleCommand("PKG_Ordnerverwaltung.PROC_Ordner_loeschen", Conn, Trans)
                Dim dtempty As DataTable
                Dim cb As OracleClient.OracleCommandBuilder
                cmd.CommandType = CommandType.StoredProcedure
                ' PROC_Ordner_loeschen runs first, and the rows of dt are then written as inserts
                ' through the same transaction.
                cmd.ExecuteNonQuery()

                dtempty = New DataTable()
                da.SelectCommand = New OracleClient.OracleCommand("SELECT * FROM meltenor.OrdnerstrukturVUpd", Conn, Trans)
                ' The table is filled only so the adapter has run its select on
                ' OrdnerstrukturVUpd; the command builder derives the insert command from that
                ' select.
                da.Fill(dtempty)
                cb = New OracleClient.OracleCommandBuilder(da)
                da.InsertCommand = cb.GetInsertCommand()
                ' The generated insert is bound explicitly to the shared transaction, so deleting,
                ' inserting and cleaning up commit or roll back together.
                da.InsertCommand.Transaction = Trans
                da.Update(dt)
                ' The command is reused to run the cleanup procedure after the inserts and before
                ' the commit.
                cmd.CommandText = "PKG_Ordnerverwaltung.PROC_Ordner_Bereinigen"
                cmd.ExecuteNonQuery()
                Me.Trans.Commit()
            Catch ex As Exception
                ' On any error the whole save is rolled back and the exception is rethrown;
                ' dispose then closes the connection.
                Me.Trans.Rollback()
                Throw ex
            Finally
                dispose()
            End Try
        End Sub
#End Region

    End Class
End Namespace
