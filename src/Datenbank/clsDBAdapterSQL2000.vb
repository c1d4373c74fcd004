' Wraps SQL Server access for objects, per-user object rights, rights propagation and the folder
' tree, on top of the base adapter's shared connection. Every command goes through Conn, which
' reopens the connection on demand. Commands marked _T are also enlisted in the pending
' transaction from Trans. Public entry points usually finish by calling dispose, which commits any
' still-active transaction and closes the connection, so each public call is a self-contained unit
' of work. Rights saving runs inside one transaction and recurses into dependent objects, so one
' failure rolls back the whole cascade.
Option Strict Off
Option Explicit On 

Imports nornetia.Hilfsklassen
Imports nornetia.Profile

Namespace Datenbank

    Partial Public Class clsDBAdapterSQL2000
        Inherits clsDbAdapter

        Private Const VARCHAR As SqlDbType = SqlDbType.VarChar
        ''' <summary>
        ''' Parameter type used for IDs, rights and object types in the stored procedure calls
        ''' below.
        ''' </summary>
        Private Const NUMBER As SqlDbType = SqlDbType.Int
        Private Const DATETIME As SqlDbType = SqlDbType.SmallDateTime

        Private Const DirIN As ParameterDirection = ParameterDirection.Input
        Private Const DirOUT As ParameterDirection = ParameterDirection.Output
        Private Const DirINOUT As ParameterDirection = ParameterDirection.InputOutput

        Private Const maxIN As Integer = 50

        ''' <summary>
        ''' Holds the pending local transaction, or Nothing. Trans creates it lazily,
        ''' startTransaction replaces it, and close clears it.
        ''' </summary>
        Protected _Transaction As SqlClient.SqlTransaction

        Private _instance As String
        Private _userid As String
        Private _pwd As String

#Region " Verbindung zum Server / Transaktionssteuerung "

        ''' <summary>
        ''' Calls open on every access, so callers never need to open the connection themselves,
        ''' even after a previous public call closed it.
        ''' </summary>
        Protected Shadows ReadOnly Property Conn() As SqlClient.SqlConnection
            Get
                open()
                Return _Connection
            End Get
        End Property

        ''' <summary>
        ''' Begins a transaction on first use, so a _T method called without startTransaction still
        ''' runs transactionally until commit, rollback or close.
        ''' </summary>
        Public Shadows ReadOnly Property Trans() As SqlClient.SqlTransaction
            Get
                If _Transaction Is Nothing Then
                    _Transaction = Conn.BeginTransaction
                End If
                Return _Transaction
            End Get
        End Property

        ''' <summary>
        ''' Always begins a new transaction and overwrites the field without checking for one
        ''' already pending.
        ''' </summary>
        Overrides Sub startTransaction()
            _Transaction = Conn.BeginTransaction
        End Sub

        ''' <summary>
        ''' Leaves the field set. close later sees the committed transaction's Connection as Nothing
        ''' and so does not commit it a second time.
        ''' </summary>
        Public Overrides Sub commit()
            Trans.Commit()
        End Sub

        Public Overrides Sub rollback()
            Trans.Rollback()
        End Sub

        ''' <summary>
        ''' Opens only when the state is not Open. The result is True whenever Open does not throw.
        ''' </summary>
        Protected Overrides Function open() As Boolean
            Dim success As Boolean = False

            If Not _Connection.State = ConnectionState.Open Then
                _Connection.Open()
            End If

            success = True

            Return success
        End Function

        ''' <summary>
        ''' Commits a transaction that is still attached to its connection before closing. After
        ''' Commit or Rollback, ADO.NET reports Connection as Nothing, so finished transactions are
        ''' only dropped. The outer Finally closes the connection even if that commit throws.
        ''' </summary>
        Private Sub close()
            Try
                If Not _Transaction Is Nothing Then
                    Try
                        If Not _Transaction.Connection Is Nothing Then
                            _Transaction.Commit()
                        End If
                    Finally
                        _Transaction = Nothing
                    End Try
                End If

            Finally
                If Not _Connection.State = ConnectionState.Closed Then
                    _Connection.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when no connection object exists. Otherwise it ends the unit of work
        ''' through close.
        ''' </summary>
        Public Overridable Shadows Sub dispose()
            If Not IsNothing(_Connection) Then
                close()
            End If
        End Sub

        ''' <summary>
        ''' Runs without the transaction. SqlClient rejects such a command while a local transaction
        ''' is pending, so use doSql_T inside a transaction.
        ''' </summary>
        Protected Overrides Function doSql(ByVal sql As String) As Integer

            Dim cmdChangeRecord As New SqlClient.SqlCommand(sql, Conn)
            Try
                Return cmdChangeRecord.ExecuteNonQuery
            Finally
                CType(cmdChangeRecord, System.ComponentModel.Component).Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same as doSql but enlisted in Trans, so the change is committed or rolled back with the
        ''' rest of the transaction.
        ''' </summary>
        Protected Overrides Function doSql_T(ByVal sql As String) As Integer

            Dim cmdChangeRecord As New SqlClient.SqlCommand(sql, Conn, Trans)
            Try
                Return cmdChangeRecord.ExecuteNonQuery()
            Finally
                CType(cmdChangeRecord, System.ComponentModel.Component).Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the first column of the first row, converted to a string by clsConverter.
        ''' </summary>
        Protected Overrides Function doSqlScalar_T(ByVal sql As String) As String
            Dim cmdChangeRecord As New SqlClient.SqlCommand(sql, Conn, Trans)
            Try
                Return clsConverter.dataToString(cmdChangeRecord.ExecuteScalar())
            Finally
                CType(cmdChangeRecord, System.ComponentModel.Component).Dispose()
            End Try
        End Function

        Protected Function doSqlScalar(ByVal sql As String) As String
            Dim cmdChangeRecord As New SqlClient.SqlCommand(sql, Conn)
            Try
                Return clsConverter.dataToString(cmdChangeRecord.ExecuteScalar())
            Finally
                CType(cmdChangeRecord, System.ComponentModel.Component).Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the sorted industry list and closes the connection in Finally, so it ends any
        ''' pending transaction as close does.
        ''' </summary>
        Public Overrides Function getDTBranchen() As DataTable
            Try
                Dim Sql As String = "SELECT Branche FROM BranchenVSel ORDER BY Branche"
                Dim cmd As New SqlClient.SqlCommand(Sql, Conn)
                Dim da As New SqlClient.SqlDataAdapter(cmd)
                Dim dt As New DataTable()

                da.Fill(dt)

                Return dt

            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' Builds the procedure name by prefixing "create", for example id "Firma" calls procedure
        ''' createFirma. The new ID is read from the procedure's return value.
        ''' </summary>
        Protected Overloads Overrides Function getID(ByVal id As String) As Integer
            Dim cmdID As New SqlClient.SqlCommand("create" & id, Conn)
            cmdID.CommandType = CommandType.StoredProcedure
            cmdID.Parameters.Add(New SqlClient.SqlParameter("@RETURN_VALUE", NUMBER))
            cmdID.Parameters("@RETURN_VALUE").Direction = ParameterDirection.ReturnValue
            cmdID.ExecuteNonQuery()
            Return CType(cmdID.Parameters("@RETURN_VALUE").Value, Integer)
        End Function

        ''' <summary>
        ''' Asks the database function for the object type of a resource ID and casts the integer
        ''' result to meltenorObjektTyp.
        ''' </summary>
        Protected Overloads Overrides Function getTypFromRID_T(ByVal rid As Integer) As meltenorObjektTyp
            Dim cmd As New SqlClient.SqlCommand("", Conn, Trans)

            With cmd
                .CommandText = "select dbo.GET_TYP_FROM_RID(" & CStr(rid) & ")"
                .CommandType = CommandType.Text
            End With

            Return CType(cmd.ExecuteScalar, meltenorObjektTyp)
        End Function

        ''' <summary>
        ''' Factory helpers that return commands bound to Conn. The Trans variants also enlist the
        ''' command in the pending transaction, and the caller adds parameters and executes.
        ''' </summary>
        Private Function getProcedure() As SqlClient.SqlCommand
            getProcedure = New SqlClient.SqlCommand
            getProcedure.CommandType = CommandType.StoredProcedure
            getProcedure.Connection = Conn
        End Function

        Private Function getProcedure(ByVal text As String) As SqlClient.SqlCommand
            getProcedure = New SqlClient.SqlCommand
            getProcedure.CommandType = CommandType.StoredProcedure
            getProcedure.Connection = Conn
            getProcedure.CommandText = text
        End Function

        Private Function getProcedureTrans(ByVal text As String) As SqlClient.SqlCommand
            getProcedureTrans = New SqlClient.SqlCommand
            getProcedureTrans.CommandType = CommandType.StoredProcedure
            getProcedureTrans.Connection = Conn
            getProcedureTrans.Transaction = Trans
            getProcedureTrans.CommandText = text
        End Function

        Private Function getCommandTrans(ByVal text As String) As SqlClient.SqlCommand
            getCommandTrans = New SqlClient.SqlCommand
            getCommandTrans.CommandType = CommandType.Text
            getCommandTrans.Connection = Conn
            getCommandTrans.Transaction = Trans
            getCommandTrans.CommandText = text
        End Function

        Private Function getCommand(ByVal text As String) As SqlClient.SqlCommand
            getCommand = New SqlClient.SqlCommand
            getCommand.CommandType = CommandType.Text
            getCommand.Connection = Conn
            getCommand.CommandText = text
        End Function

        ''' <summary>
        ''' Fills a table without a transaction, so it must not be used while one is pending.
        ''' </summary>
        Private Function getTable(ByVal sqlText As String) As DataTable
            Dim cmd As New SqlClient.SqlCommand(sqlText, Conn)
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable()

            da.Fill(dt)

            Return dt
        End Function

#End Region

#Region "Verwaltung der Objektrechte"

        ''' <summary>
        ''' Writes one user's right on one object through PROC_save_Recht inside the current
        ''' transaction.
        ''' </summary>
        Public Overloads Overrides Sub addRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)
            Dim cmd As New SqlClient.SqlCommand("PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRID", NUMBER)).Value = rid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pBID", NUMBER)).Value = bid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRecht", NUMBER)).Value = recht
            cmd.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Removal is expressed as writing right 0 through the same procedure.
        ''' </summary>
        Public Overrides Sub deleteRecht_T(ByVal rid As Integer, ByVal bid As Integer)
            Dim cmd As New SqlClient.SqlCommand("PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRID", NUMBER)).Value = rid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pBID", NUMBER)).Value = bid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRecht", NUMBER)).Value = 0
            cmd.ExecuteNonQuery()
        End Sub

        Public Overrides Sub saveRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)
            Dim cmd As New SqlClient.SqlCommand("PROC_save_Recht", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRID", NUMBER)).Value = rid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pBID", NUMBER)).Value = bid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRecht", NUMBER)).Value = recht
            cmd.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Counts how many rights rows for the object carry exactly the given right value.
        ''' </summary>
        Public Overrides Function anzahlRecht_T(ByVal rid As Integer, ByVal recht As ObjektRecht) As Integer
            Dim cmd As SqlClient.SqlCommand
            Try
                Dim sql As String = "SELECT count(Recht) as c FROM Rechte WHERE RID=" & rid.ToString & " AND Recht=" & CStr(recht)
                cmd = New SqlClient.SqlCommand(sql, Conn, Trans)
                Return CType(cmd.ExecuteScalar, Integer)
            Finally
                CType(cmd, System.ComponentModel.Component).Dispose()
            End Try
        End Function


        ''' <summary>
        ''' A missing row makes ExecuteScalar return Nothing, which converts to 0. That case, like a
        ''' stored 0, yields orKEIN.
        ''' </summary>
        Public Overrides Function getRecht_T(ByVal rid As Integer, ByVal bid As Integer) As ObjektRecht
            Dim cmd As SqlClient.SqlCommand
            Try
                Dim sql As String = "SELECT Recht FROM Rechte WHERE RID=" & rid.ToString & " AND BID=" & bid.ToString
                cmd = New SqlClient.SqlCommand(sql, Conn, Trans)
                If CType(cmd.ExecuteScalar, Integer) > 0 Then
                    Return CType(cmd.ExecuteScalar, ObjektRecht)
                Else
                    Return ObjektRecht.orKEIN
                End If
            Finally
                CType(cmd, System.ComponentModel.Component).Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Runs the sample-profile rights procedure outside any transaction and then closes the
        ''' connection.
        ''' </summary>
        Public Overrides Sub setRechteBeispielprofile()
            Try
                Dim cmd As SqlClient.SqlCommand = getProcedure("PROC_setRechteBeispielprofile")
                cmd.ExecuteNonQuery()
            Finally
                dispose()
            End Try
        End Sub

#End Region

#Region " Verwaltung der Rechteverwaltung "

        ''' <summary>
        ''' Wraps the _T variant in its own transaction. Any error rolls back and is rethrown
        ''' unchanged, and the connection is closed in both cases.
        ''' </summary>
        Public Overrides Function getRechtverwaltung(ByVal bid As Integer, ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
            Dim rv As clsRechteverwaltung

            Try
                startTransaction()
                rv = getRechtverwaltung_T(bid, rid, ridliste)
                Trans.Commit()

                Return rv

            Catch ex As Exception
                Trans.Rollback()
                Throw
            Finally
                dispose()
            End Try

        End Function

        ''' <summary>
        ''' With rid -1 the rights are edited for several objects at once (ridliste), so a template
        ''' view is loaded instead of the rights of one object.
        ''' </summary>
        Protected Overloads Overrides Function getRechtverwaltung_T(ByVal bid As Integer, ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
            Dim ads As New SqlClient.SqlDataAdapter

            Try
                Dim Sql As String
                If rid = -1 Then
                    Sql = "SELECT * FROM RechteverwaltungVLeer"
                Else
                    ' Produces one row per user. The correlated subquery returns NULL for users
                    ' without a rights row on this object.
                    Sql = "SELECT B.BID AS BID, (b.Zuname + ', ' + b.Vorname + ', ' +  ISNULL(B.Institution, '')) AS Benutzer, " & _
                        " (SELECT Recht FROM Rechte R WHERE R.BID=B.BID AND RID=" & rid.ToString & ") AS Recht " & _
                        " FROM BenutzerVSel B "
                End If
                ads.SelectCommand = New SqlClient.SqlCommand(Sql, Conn, Trans)

                Dim ds As New DataSet
                ads.Fill(ds, "BenutzerRechte")

                Dim dt As New DataTable()
                dt = ds.Tables("BenutzerRechte")

                Dim pk(1) As DataColumn
                pk(0) = dt.Columns("BID")
                ' Keys the table by BID so rows can be looked up per user.
                dt.PrimaryKey = pk

                ' Turns NULL into 0, so a user with no row for object 17 appears with Recht 0
                ' rather than DBNull. Later integer casts depend on this.
                For Each dr As DataRow In dt.Rows
                    If IsDBNull(dr("Recht")) Then
                        dr("Recht") = 0
                    End If
                Next

                ' The constructor overload records either the object list or the single object
                ' being edited.
                If rid = -1 Then
                    getRechtverwaltung_T = New clsRechteverwaltung(bid, ridliste, dt)
                Else
                    getRechtverwaltung_T = New clsRechteverwaltung(bid, rid, dt)
                End If

            Finally
                CType(ads, System.ComponentModel.Component).Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Saves all objects in one transaction. With rid -1 the semicolon list is split, so
        ''' "12;15" saves 12 and then 15. An entry that does not convert to Integer, such as an
        ''' empty one, fails and rolls everything back.
        ''' </summary>
        Public Overloads Overrides Function saveRechtverwaltung(ByVal rv As clsRechteverwaltung) As Boolean
            Dim rids() As String
            Try
                Try
                    startTransaction()

                    If rv.rid = -1 Then
                        rids = rv.ridListe.Split(";")
                        For i As Integer = 0 To rids.GetUpperBound(0)
                            saveRechtverwaltungRID_T(CType(rids(i), Integer), rv)
                        Next
                    Else
                        saveRechtverwaltungRID_T(rv.rid, rv)
                    End If

                    Trans.Commit()

                    Return True
                Catch ex As Exception
                    saveRechtverwaltung = False
                    Trans.Rollback()
                    Throw New clsMeltenorException(ex.Message)
                End Try
            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' The current user must be owner of the object, otherwise the whole save fails. The check
        ''' uses the rights stored before this save changes anything.
        ''' </summary>
        Private Sub saveRechtverwaltungRID_T(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)
            If Not clsBaseDbObject.isBesitzer(getRecht_T(rid, Benutzer.BID)) Then
                Throw New clsMeltenorException("FMRechteverletzung")
            End If

            ' Prepared once with placeholder values and reused per row by changing only @pBID and
            ' @pRecht.
            Dim cmd As New SqlClient.SqlCommand("PROC_save_Recht", Conn, Trans)

            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRID", NUMBER)).Value = rid
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pBID", NUMBER)).Value = -1
            cmd.Parameters.Add(New SqlClient.SqlParameter("@pRecht", NUMBER)).Value = -1
            cmd.Prepare()

            Dim dra() As DataRow
            ' Writes all other users first and the current user's own row last. Rows with Recht -1
            ' are skipped, while 0 is written and so removes the right.
            dra = rv.RechteTable.Select("BID<>" & Benutzer.BID.ToString)
            For Each dr As DataRow In dra
                If CType(dr("Recht"), Integer) > -1 Then
                    cmd.Parameters("@pBID").Value = CType(dr("bid"), Integer)
                    cmd.Parameters("@pRecht").Value = CType(dr("Recht"), Integer)
                    cmd.ExecuteNonQuery()
                End If
            Next

            dra = rv.RechteTable.Select("BID=" & Benutzer.BID.ToString)
            For Each dr As DataRow In dra
                If CType(dr("Recht"), Integer) > -1 Then
                    cmd.Parameters("@pBID").Value = CType(dr("bid"), Integer)
                    cmd.Parameters("@pRecht").Value = CType(dr("Recht"), Integer)
                    cmd.ExecuteNonQuery()
                End If
            Next

            ' After the object's own rights are stored, they are carried over to its dependent
            ' objects.
            Call setzteAbhaengigkeiten_T(rid, rv)
        End Sub

        ''' <summary>
        ''' Companies and clients do not propagate rights. For other types, each dependent ID the
        ''' user owns gets read access for every user with a right on the base object. That
        ''' dependent is then saved through saveRechtverwaltungRID_T, which propagates further in
        ''' turn.
        ''' </summary>
        Private Sub setzteAbhaengigkeiten_T(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)
            Dim i As Integer
            Dim rva As clsRechteverwaltung
            ' Indices 1 to 4 are used and index 0 stays unused. -1 marks "no dependent object".
            Dim abhID(4) As Integer
            Dim ot As meltenorObjektTyp

            ot = getTypFromRID_T(rid)

            If ot = meltenorObjektTyp.meltenorOTFirma Or ot = meltenorObjektTyp.meltenorOTKlient Then
                Exit Sub
            End If

            Call getAbhaengigeIDs_T(abhID, rid, ot)

            For i = 1 To 4
                If Not abhID(i) = -1 Then
                    ' Dependent objects the current user does not own are skipped silently rather
                    ' than failing the save.
                    If clsBaseDbObject.isBesitzer(getRecht_T(abhID(i), Benutzer.BID)) Then
                        rva = getRechtverwaltung_T(Benutzer.BID, abhID(i), "")
                        setzeRechteInAbhaengigkeit_T(rv, rva)
                        Call saveRechtverwaltungRID_T(abhID(i), rva)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The array is a reference type, so although it is passed ByVal, the caller's abhID is
        ''' filled in place.
        ''' </summary>
        Private Sub getAbhaengigeIDs_T(ByVal id() As Integer, ByVal rid As Integer, ByVal ot As meltenorObjektTyp)
            Dim cmd As SqlClient.SqlCommand
            Dim i As Integer

            ' Resets the slots first so stale IDs from an earlier call cannot survive.
            For i = 1 To 4 : id(i) = -1 : Next

            cmd = New SqlClient.SqlCommand("get_Abhaengige_IDs", Conn, Trans)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                .Add(createPar("@pRID", NUMBER, False, DirIN)).Value = rid
                .Add(createPar("@pOT", NUMBER, False, DirIN)).Value = CType(ot, Integer)
                ' Output parameters. The -1 values only initialise them, and the procedure's
                ' values are read back after execution.
                .Add(createPar("@pID1", NUMBER, True, DirOUT)).Value = -1
                .Add(createPar("@pID2", NUMBER, True, DirOUT)).Value = -1
                .Add(createPar("@pID3", NUMBER, True, DirOUT)).Value = -1
                .Add(createPar("@pID4", NUMBER, True, DirOUT)).Value = -1
                cmd.ExecuteNonQuery()

                id(1) = CType(.Item("@pID1").Value, Integer)
                id(2) = CType(.Item("@pID2").Value, Integer)
                id(3) = CType(.Item("@pID3").Value, Integer)
                id(4) = CType(.Item("@pID4").Value, Integer)
            End With
        End Sub

        ''' <summary>
        ''' Only ever raises a right from orKEIN to orLESEN. If user 5 has right 2 on the base
        ''' object and none on the dependent, user 5 gets orLESEN there. Existing rights on the
        ''' dependent are left unchanged.
        ''' </summary>
        Private Sub setzeRechteInAbhaengigkeit_T(ByVal rvBasis As clsRechteverwaltung, _
                    ByVal rvAbhaengig As clsRechteverwaltung)
            Dim bid As Integer


            For Each dr As DataRow In rvBasis.RechteTable.Rows
                ' Recht 0 and the -1 skip marker both fail this test, so only users who actually
                ' hold a right are propagated.
                If CType(dr("Recht"), Integer) > 0 Then
                    bid = CType(dr("BID"), Integer)
                    If rvAbhaengig.getRecht(bid) = ObjektRecht.orKEIN Then
                        rvAbhaengig.setRecht(bid, ObjektRecht.orLESEN)
                    End If
                End If
            Next

        End Sub

#End Region

#Region " Ordnerverarbeitung "

        ''' <summary>
        ''' Runs the folder cleanup procedure first, so the tree is built from the cleaned
        ''' structure. The connection is closed in Finally.
        ''' </summary>
        Public Overrides Function getOrdner() As clsTreeNode
            Dim r As clsTreeNode

            Try
                Dim cmd As New SqlClient.SqlCommand("PROC_Ordner_Bereinigen", Conn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.ExecuteNonQuery()

                Dim ad As New SqlClient.SqlDataAdapter("SELECT * FROM OrdnerstrukturVSel", Conn)
                Dim dt As New DataTable()
                Dim dra() As DataRow

                ad.Fill(dt)

                dra = dt.Select("VaterOSID=0")
                ' Exactly one row with parent 0 is treated as the root. With none or several, a
                ' childless placeholder root with OSID -1 is returned instead.
                If dra.Length = 1 Then
                    Dim dr As DataRow = dra(0)
                    r = New clsTreeNode(CType(dr("osid"), Integer), True)
                    r.VaterOSID = 0
                    r.Bezeichnung = clsConverter.dataToString(dr("Bezeichnung"))
                    r.Typ = "O"
                    r.ObjektID = 0

                    getChildren(r, dt)
                    ' Building the tree sets properties, so the changed flags are cleared to make
                    ' the loaded tree start unchanged.
                    r.resetChangedStatus()
                Else
                    r = New clsTreeNode(-1, True)
                    r.VaterOSID = 0
                    r.Bezeichnung = "Root"
                    r.Typ = "O"
                    r.ObjektID = 0
                End If
                ' Applied to both kinds of root. For the placeholder it has no children to act on.
                openFolder(r, dt)

                getOrdner = r
            Finally
                dispose()
            End Try

        End Function

        ''' <summary>
        ''' Marks every folder whose stored status is 1 as open, by OSID, through the root node.
        ''' </summary>
        Private Sub openFolder(ByVal r As clsTreeNode, ByRef dt As DataTable)
            Dim dra() As DataRow
            Dim dr As DataRow

            dra = dt.Select("status=1")
            For Each dr In dra
                r.OpenTree(CType(dr("OSID"), Integer))
            Next

        End Sub

        ''' <summary>
        ''' Recurses depth first over rows whose VaterOSID equals the node's OSID, attaching folders
        ''' and items to the node.
        ''' </summary>
        Public Overrides Sub getChildren(ByRef node As clsTreeNode, ByRef dt As System.Data.DataTable)
            Dim dra() As DataRow
            Dim dr As DataRow
            Dim t As clsTreeItem
            Dim c As clsTreeNode
            Dim ok As Boolean

            dra = dt.Select("VaterOSID=" & node.OSID.ToString)

            If dra.Length > 0 Then
                For Each dr In dra
                    ' Trim lets padded type codes such as "O " match the cases below.
                    Select Case Trim(CType(dr("Typ"), String))
                        Case "O"
                            c = New clsTreeNode(CType(dr("OSID"), Integer))
                            c.VaterOSID = node.OSID
                            c.Bezeichnung = clsConverter.dataToString(dr("Bezeichnung"))
                            c.Typ = "O"
                            c.ObjektID = 0
                            ' The open or closed state is recorded on the parent for the child's
                            ' OSID before the child's own subtree is built.
                            If CType(dr("Status"), Integer) = 1 Then
                                node.OpenTree(CType(dr("OSID"), Integer))
                            Else
                                node.CloseTree(CType(dr("OSID"), Integer))
                            End If
                            getChildren(c, dt)
                            node.AddNode(c)
                        ' Every non-folder row becomes a leaf whose label is replaced by the
                        ' referenced object's display text.
                        Case Else
                            t = New clsTreeItem(CType(dr("OSID"), Integer))
                            t.VaterOSID = node.OSID
                            t.Bezeichnung = clsConverter.dataToString(dr("Bezeichnung"))
                            t.Typ = clsConverter.dataToString(dr("Typ"))
                            t.ObjektID = CType(dr("ObjektID"), Integer)
                            ' An item is added only when its object can be loaded with read
                            ' access. Objects the user cannot read, and unknown type codes, are
                            ' left out of the tree.
                            ok = False
                            Select Case Trim(t.Typ)
                                Case "Fi"
                                    Dim fi As clsFirma = getFirma(ObjektRecht.orLESEN, t.ObjektID)
                                    If Not IsNothing(fi) Then
                                        t.Bezeichnung = fi.Anzeige
                                        ok = True
                                    End If
                                Case "A"
                                    Dim ae As clsAnforderung = getAnforderung(ObjektRecht.orLESEN, t.ObjektID)
                                    If Not IsNothing(ae) Then
                                        t.Bezeichnung = ae.Anzeige
                                        ok = True
                                    End If
                                Case "K"
                                    Dim k As clsKlient = getKlient(ObjektRecht.orLESEN, t.ObjektID)
                                    If Not IsNothing(k) Then
                                        t.Bezeichnung = k.Anzeige
                                        ok = True
                                    End If
                                Case "F"
                                    Dim f As clsFaehigkeit = getFaehigkeit(ObjektRecht.orLESEN, t.ObjektID)
                                    If Not IsNothing(f) Then
                                        t.Bezeichnung = f.Anzeige
                                        ok = True
                                    End If
                                Case "V"
                                    Dim v As clsVergleich = getVergleich(ObjektRecht.orLESEN, t.ObjektID)
                                    If Not IsNothing(v) Then
                                        t.Bezeichnung = v.Anzeige
                                        ok = True
                                    End If
                            End Select

                            If ok Then
                                node.AddNode(t)
                            End If
                    End Select
                Next
            End If

        End Sub

#End Region

    End Class

End Namespace
