' Writes and deletes profiles, profile feature values, saved search criteria and named parameters
' in an Oracle database through the OracleClient provider. Feature values are saved by loading the
' stored rows into a DataTable, merging the caller's list into it by key, and letting a data
' adapter send the new and changed rows to a stored procedure. Most writes and deletes run inside
' the adapter's transaction: startTransaction, then work on Me.Conn and Me.Trans, then Commit or
' Rollback. On both paths, dispose is called in a Finally block. The connection string is built
' once, in the constructor, from the instance, user and password.
Imports System.Data.OracleClient
Namespace Datenbank
Partial Public Class clsDBAdapterOracle8
    Inherits clsDbAdapter

    'Datenbankverbindung
    Protected _Connection As New OracleConnection

#Region " ******** Member Methoden ******** "

    ''' <summary>
    ''' Must run while a transaction is open, because every command is bound to Me.Conn and
    ''' Me.Trans. Writes all entries of LM into the value table chosen by the profile's owner and
    ''' type. Existing rows are updated and missing rows are inserted. Stored rows that are absent
    ''' from LM are left untouched, since no row is ever deleted here.
    ''' </summary>
    Private Sub save_XMWerte(ByVal p As Profile.clsProfil, ByVal LM As Merkmale.clsLMerkmale)

        Dim DA As New OracleDataAdapter
        Dim DAD As New DataSet
        Dim Dr As DataRow
        Dim profilID As Integer = p.ID
        Dim key As String
        Dim lproc As String
        Dim ldest As String
        Dim var As Object()
        Dim tablename As String
        Dim lselect As String
        ' A profile without an owner is treated as pbtUnknown, so it follows the Case Else path
        ' and its table is chosen by profile type alone.
        Dim besitzerTyp As Profile.clsProfilBesitzer.ProfilBesitzerTyp = If(IsNothing(p.Besitzer), Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown, p.Besitzer.Typ)
        Select Case besitzerTyp
            'suchprofile
            Case Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche
                lproc = "pkg_save_object.proc_save_smwerte"
                lselect = "SELECT * FROM MELTENOR.SMWerteVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & CInt(p.Typ)
                tablename = "SMWerteVSel"
            Case Else
                Select Case p.Typ
                    Case Profile.clsProfil.ProfilTyp.ptAnforderung
                        tablename = "MerkmaleAnfVSel"
                        key = "AID"
                        lproc = "pkg_save_object.proc_save_amwerte"
                        lselect = "SELECT AID,MID,BModus,Wert,TextWert,Bemerkung"
                        lselect &= " FROM MerkmaleAnfVSel WHERE AID=" & profilID.ToString
                    Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                        tablename = "MerkmaleFaeVSel"
                        key = "FID"
                        lproc = "pkg_save_object.proc_save_fmwerte"
                        lselect = "SELECT FID,MID,BModus,Wert,TextWert,Bemerkung"
                        lselect &= "  FROM MerkmaleFaeVSel WHERE FID=" & profilID.ToString
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        tablename = "MerkmaleVerVSel"
                        key = "VID"
                        lproc = "pkg_save_object.proc_save_vmwerte"
                        lselect = "SELECT VID,MID,BModus,Wert,TextWert,Bemerkung,LWert,RWert,BemerkungPV"
                        lselect &= "  FROM MerkmaleVerVSel WHERE VID=" & profilID.ToString
                End Select
        End Select
        ' The same select defines the DataTable schema, so the column names used below (MID,
        ' BModus, Wert and so on) must exist in the selected view.
        DA.SelectCommand = New OracleCommand(lselect, Me.Conn, Me.Trans)
        DA.UpdateCommand = createINSERT_UPDATE(lproc, key, besitzerTyp, p)
        DA.UpdateCommand.Prepare()
        ' One stored procedure serves both row states: rows added below go through InsertCommand
        ' and found rows that were modified go through UpdateCommand, and both reach the same
        ' command.
        DA.InsertCommand = DA.UpdateCommand
        DA.InsertCommand.Prepare()

        'alle Daten aus der DB laden
        DA.Fill(DAD, tablename)

        'alle Datazeilen aus der Liste holen
        Dim DT As DataTable = LM.getDT
        ' Rows.Find needs a key array in the same order as PrimaryKey. For a search owner the
        ' order is {Benutzer.ID, CInt(p.Typ), MID}; otherwise it is {profile ID, MID}. Positions 0
        ' and 1 are filled once here, and only the MID slot changes per row.
        If besitzerTyp = Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
            ReDim var(2)
            var.SetValue(Benutzer.ID, 0)
            var.SetValue(CInt(p.Typ), 1)

            'neuer Primary Key aus Datenfeldern erzeugen
            Dim nkey(2) As DataColumn
            nkey(0) = DAD.Tables.Item(tablename).Columns.Item("BID")
            nkey(1) = DAD.Tables.Item(tablename).Columns.Item("Bereich")
            nkey(2) = DAD.Tables.Item(tablename).Columns.Item("MID")
            DAD.Tables.Item(tablename).PrimaryKey = nkey
        Else
            ReDim var(1)
            var.SetValue(profilID, 0)
            DAD.Tables.Item(tablename).PrimaryKey = New DataColumn() {DAD.Tables.Item(tablename).Columns.Item(key), DAD.Tables.Item(tablename).Columns.Item("MID")}
        End If

        Dim r As DataRow
        'Datensätze updaten
        For Each r In DT.Rows
            'Datenzeile in der DB suchen
            If besitzerTyp = Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
                var.SetValue(r("Mid"), 2)
            Else
                var.SetValue(r("Mid"), 1)
            End If
            ' Find returns Nothing when no stored row has this key, which sends the entry down the
            ' insert branch.
            Dr = DAD.Tables.Item(tablename).Rows.Find(var)
            If IsNothing(Dr) Then
                Dr = DAD.Tables.Item(tablename).NewRow
                If besitzerTyp = Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
                    Dr("Bid") = (var(0))
                    Dr("Bereich") = (var(1))
                    Dr("MID") = (var(2))
                Else
                    Dr(key) = (var(0))
                    Dr("MID") = (var(1))
                End If
                ' A row added here has RowState Added, so DA.Update passes it to InsertCommand.
                ' Found rows become Modified when their values are assigned below.
                DAD.Tables.Item(tablename).Rows.Add(Dr)
            End If
            Dr("BModus") = r("BModus")
            Dr("Wert") = r("Wert")
            Dr("Textwert") = r("TextWert")
            Dr("Bemerkung") = r("Bemerkung")
            ' Only comparison profiles carry left and right values and a second remark, and only
            ' their select fetches those columns.
            If p.Typ = Profile.clsProfil.ProfilTyp.ptVergleich Then
                Dr("LWert") = r("LWert")
                Dr("RWert") = r("RWert")
                Dr("BemerkungPV") = r("BemerkungPV")
            End If
        Next
        'alle Datensaetze in DB haengen
        DA.Update(DAD, tablename)
    End Sub

    ''' <summary>
    ''' Builds a stored-procedure command whose parameters are bound to DataTable columns through
    ''' SourceColumn, so the adapter fills each parameter from the current row. The parameter names
    ''' must match the procedure's own parameter names. Search owners get BID, Bereich and
    ''' BemerkungPV. Other owners get the key column, plus LWert, RWert and BemerkungPV for
    ''' comparison profiles.
    ''' </summary>
    Public Function createINSERT_UPDATE(ByVal lproc As String, _
                                          ByVal lkey As String, _
                                          ByVal ProfilBesitzerTyp As nornetia.Profile.clsProfilBesitzer.ProfilBesitzerTyp, _
                                          ByVal p As Profile.clsProfil) As OracleCommand
        Dim lcmd As New OracleCommand(lproc, Me.Conn, Me.Trans)
        lcmd.CommandType = CommandType.StoredProcedure
        With lcmd.Parameters
            .Add(createPar("pMID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "MID"
            .Add(createPar("pBMODUS", OracleType.VarChar, 3, True, ParameterDirection.Input)).SourceColumn = "BModus"
            .Add(createPar("pWERT", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Wert"
            .Add(createPar("pTEXTWERT", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "textwert"
            .Add(createPar("pBEMERKUNG", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
            Select Case ProfilBesitzerTyp
                Case Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche
                    .Add(createPar("pBID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "BID"
                    .Add(createPar("pBEREICH", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Bereich"
                    .Add(createPar("pBEMERKUNGPV", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
                Case Else
                    ' The key name is prefixed to form the parameter name, for example key "AID"
                    ' gives parameter "pAID", which is bound to column AID.
                    .Add(createPar("p" & lkey, OracleType.Number, False, ParameterDirection.Input)).SourceColumn = lkey
                    If p.Typ = Profile.clsProfil.ProfilTyp.ptVergleich Then
                        .Add(createPar("pLWert", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LWert"
                        .Add(createPar("pRWert", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "RWert"
                        .Add(createPar("pBEMERKUNGPV", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
                    End If
            End Select
        End With
        createINSERT_UPDATE = lcmd
    End Function

#End Region

#Region " ***** Hilfsmethoden *****"

    Private Function createPar(ByVal name As String, _
                              ByVal type As OracleType, _
                              ByVal isnullable As Boolean, _
                              ByVal direction As ParameterDirection) As OracleParameter
        ' Sets the name, Oracle type, nullability and direction, without a size.
        Dim lparam As New OracleParameter(name, type)
        lparam.IsNullable = isnullable
        lparam.Direction = direction
        Return lparam
    End Function

    Private Function createPar(ByVal name As String, _
                          ByVal type As OracleType, _
                          ByVal size As Integer, _
                          ByVal isnullable As Boolean, _
                          ByVal direction As ParameterDirection) As OracleParameter
        ' Same as the version above, but also fixes the size, for example 250 characters for text
        ' values.
        Dim lparam As New OracleParameter(name, type, size)
        lparam.IsNullable = isnullable
        lparam.Direction = direction
        Return lparam
    End Function

    Private Function createPar(ByVal name As String, _
                          ByVal isnullable As Boolean, _
                          ByVal direction As ParameterDirection) As OracleParameter
        ' Leaves the Oracle type unset and fixes Size at 20.
        Dim lparam As New OracleParameter
        lparam.Size = 20
        lparam.ParameterName = name
        lparam.IsNullable = isnullable
        lparam.Direction = direction
        Return lparam
    End Function

#End Region

#Region " ***** Member Datenbank befehle "

    Public Overrides Function save(ByVal ProfilBesitzer As Profile.clsProfilBesitzer) As Boolean
        save_Profilbesitzer(ProfilBesitzer)
    End Function

    Public Overrides Function save(ByVal profil As Profile.clsProfil, ByVal LMerkmale As Merkmale.clsLMerkmale) As Boolean
        save_Profil(profil, LMerkmale)
    End Function

    Protected Function save_T(ByVal Profil As Profile.clsProfil, ByVal LMerkmale As Merkmale.clsLMerkmale) As Boolean
        save_XMWerte(Profil, LMerkmale)
    End Function

    ''' <summary>
    ''' Deletes a profile owner through a stored procedure inside its own transaction. Any exception
    ''' rolls back and is rethrown as clsMeltenorException carrying only the message. Returns True
    ''' after a successful commit.
    ''' </summary>
    Public Overrides Function delete(ByVal Profilbesitzer As nornetia.Profile.clsProfilBesitzer) As Boolean
        Try
            Me.startTransaction()
            Dim lcmd As New OracleCommand
            lcmd.CommandType = CommandType.StoredProcedure
            lcmd.Connection = Me.Conn
            lcmd.Transaction = Me.Trans
            'testen um welches Objekt es sich handelt
            Select Case Profilbesitzer.Typ
                ' Only pbtFirma and pbtKlient choose a procedure here.
                Case nornetia.Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                    lcmd.CommandText = "PKG_delete_Object.PROC_delete_Firma"
                Case nornetia.Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                    lcmd.CommandText = "PKG_delete_Object.PROC_delete_Klient"
            End Select

            'ParameterCollection erzeugen
            With lcmd.Parameters
                'ID ( Primary Key ) übergeben
                .Add(Me.createPar("pRID", OracleType.Number, False, ParameterDirection.Input)).Value = Profilbesitzer.ID
            End With
            'Löschbefehl ausführen-> Prozedur
            lcmd.ExecuteNonQuery()

            'löschen
            Trans.Commit()
            Return True
        Catch ex As System.Exception
            'Bei Fehler Rollback
            Trans.Rollback()
            ' Only the message is carried into clsMeltenorException.
            Throw New nornetia.Hilfsklassen.clsMeltenorException(ex.Message)
        Finally
            ' Runs after both the commit and the rollback path.
            Me.dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes a profile's feature values in one transaction through deleteProfilXMWerte. Failures
    ''' roll back and are rethrown as clsMeltenorException.
    ''' </summary>
    Public Overrides Function delete(ByVal Profil As nornetia.Profile.clsProfil) As Boolean
        Try
            startTransaction()
            deleteProfilXMWerte(Profil.ID, Profil.Typ)
            Me.Trans.Commit()
            ' Profil is passed ByVal, so this clears only the local reference; the caller's
            ' variable is unchanged.
            Profil = Nothing
            Return True
        Catch ex As System.Exception
            Trans.Rollback()
            Throw New nornetia.Hilfsklassen.clsMeltenorException(ex.Message)
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' Expects an open transaction, because the command is bound to Me.Trans; the caller commits or
    ''' rolls back. The procedure is chosen by profile type, and the row ID is passed as pRID.
    ''' </summary>
    Protected Function deleteProfilXMWerte(ByVal id As Integer, ByVal profiltyp As nornetia.Profile.clsProfil.ProfilTyp) As Boolean
        Dim lcmd As New OracleCommand
        lcmd.CommandType = CommandType.StoredProcedure
        lcmd.Connection = Me.Conn
        lcmd.Transaction = Me.Trans
        'je nach Profiltyp die entsprechende
        'Prozedur aufrufen
        Select Case profiltyp
            Case nornetia.Profile.clsProfil.ProfilTyp.ptAnforderung
                lcmd.CommandText = "PKG_delete_Object.PROC_delete_Anforderung"
            Case nornetia.Profile.clsProfil.ProfilTyp.ptFaehigkeit
                lcmd.CommandText = "PKG_delete_Object.PROC_delete_Faehigkeit"
            Case nornetia.Profile.clsProfil.ProfilTyp.ptVergleich
                lcmd.CommandText = "PKG_delete_Object.PROC_delete_Vergleich"
        End Select

        'ParameterCollection erzeugen
        With lcmd.Parameters
            'ID ( Primary Key ) übergeben
            .Add(Me.createPar("pRID", OracleType.Number, False, ParameterDirection.Input)).Value = id
        End With
        'Löschbefehl ausführen-> Prozedur
        lcmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Loads the stored criteria string for the current user and search area into S through
    ''' S.fromString.
    ''' </summary>
    Public Overrides Sub getSuchKriterien(ByVal S As nornetia.ObjektSuche.clsSuche)
        Try
            Dim DR As DataRow
            Dim DT As DataTable = Me.getTable("SELECT Suchkriterien FROM meltenor.SucheVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & S.Typ)
            ' If there are zero rows or several rows, S is left as it was; the Finally block still
            ' runs dispose.
            If DT.Rows.Count <> 1 Then Exit Sub
            DR = DT.Rows.Item(0)
            S.fromString(DR.Item(0).ToString)
        Catch ex As System.Exception
            Throw New nornetia.Hilfsklassen.clsMeltenorException(ex.Message)
        Finally
            dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Upserts the criteria string for the user and search area. For requirement, capability and
    ''' comparison searches it also saves the search profile's feature values. Both steps share one
    ''' transaction, so either both are committed or both are rolled back.
    ''' </summary>
    Public Overrides Function save(ByVal S As nornetia.ObjektSuche.clsSuche) As Boolean
        Dim DA As New OracleDataAdapter
        Dim DAD As New DataTable
        Dim DR As DataRow
        Dim lselect As String
        Try
            startTransaction()
            lselect = "SELECT BID,Bereich, Suchkriterien FROM meltenor.SucheVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & S.Typ
            DA.SelectCommand = getCommandTrans(lselect)
            Dim lcmd As OracleCommand = getProcedureTrans("pkg_suche.proc_save_suche")
            With lcmd.Parameters
                .Add(createPar("pBID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "BID"
                .Add(createPar("pBEREICH", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Bereich"
                .Add(createPar("pSUCHkriterien", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Suchkriterien"
            End With

            DA.UpdateCommand = lcmd
            DA.InsertCommand = lcmd

            ' The primary key is set after Fill, so that the BID and Bereich columns exist in the
            ' table before they are referenced.
            DA.Fill(DAD)
            'primary key setzen
            Dim key(1) As DataColumn
            key(0) = DAD.Columns.Item("BID")
            key(1) = DAD.Columns.Item("Bereich")
            DAD.PrimaryKey = key

            ' If no stored row exists, a new one is added so that DA.Update inserts it. With
            ' exactly one row, that row is reused and updated.
            If DAD.Rows.Count <> 1 Then
                DR = DAD.NewRow
                DR.Item("BID") = Benutzer.BID
                DR.Item("Bereich") = S.Typ
                DAD.Rows.Add(DR)
            Else
                DR = DAD.Rows.Item(0)
            End If
            ' The text is passed through clsConverter.dataToDB before it is stored in the column
            ' bound to pSUCHkriterien.
            DR.Item("Suchkriterien") = Hilfsklassen.clsConverter.dataToDB(S.ToString)

            DA.Update(DAD)
            Select Case S.Typ
                Case nornetia.ObjektSuche.SuchTyp.stAnforderung, nornetia.ObjektSuche.SuchTyp.stFaehigkeit, nornetia.ObjektSuche.SuchTyp.stVergleich
                    ' save_XMWerte runs on the same connection and transaction, and takes the
                    ' pbtSuche path when the search profile's owner has that type.
                    Me.save_T(S.SuchProfil, S.SuchProfil.MerkmalListe)
            End Select

            Trans.Commit()
        Catch ex As System.Exception
            Trans.Rollback()
            Throw New nornetia.Hilfsklassen.clsMeltenorException(ex.Message)
        Finally
            dispose()
        End Try
    End Function

    ''' <summary>
    ''' The getter reads PWert for a parameter name and returns aDefault unless exactly one row
    ''' matches. The setter passes the name, the value and the default to a stored procedure.
    ''' </summary>
    Default Public Overrides Property Parameter(ByVal Name As String, ByVal aDefault As String) As String
        Get
            Dim lDT As New System.Data.DataTable

            Try
                ' Single quotes in Name are doubled so the name stays inside the SQL literal, for
                ' example a'b becomes 'a''b'.
                lDT = Me.getTable("SELECT PWert FROM ParamVSel WHERE PName='" & Replace(Name, "'", "''") & "'")
                If lDT.Rows.Count <> 1 Then
                    Return aDefault
                Else
                    Return lDT.Rows(0).Item(0).ToString
                End If

            Catch ex As System.Exception
                Throw New nornetia.Hilfsklassen.clsMeltenorException(ex.Message)
            Finally
                dispose()
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                ' This command is given a connection but no transaction.
                Dim lcmd As New OracleCommand("PKG_Parameter.PROC_save_Parameter", Me.Conn)
                lcmd.CommandType = CommandType.StoredProcedure
                'name
                lcmd.Parameters.Add(New OracleParameter("PinName", OracleType.VarChar, 20)).Value = Name
                'wert
                lcmd.Parameters.Add(New OracleParameter("PinWert", OracleType.VarChar, maxIN)).Value = Value
                'default
                lcmd.Parameters.Add(New OracleParameter("PinDefault", OracleType.VarChar, maxIN)).Value = aDefault

                'insert ausführen
                lcmd.ExecuteNonQuery()
            Catch ex As System.Exception
                ' Rethrows the exception unchanged, with no wrapping into clsMeltenorException.
                Throw ex
            Finally
                dispose()
            End Try
        End Set
    End Property
#End Region

#Region " Hilfsmethoden "

    Private Property instance() As String
        Get

            Return _instance
        End Get
        Set(ByVal Value As String)
            _instance = Value
        End Set
    End Property

    Private Property userid() As String
        Get

            Return _userid
        End Get
        Set(ByVal Value As String)
            _userid = Value
        End Set
    End Property


    Private Property pwd() As String
        Get
            Return _pwd
        End Get
        Set(ByVal Value As String)
            _pwd = Value
        End Set
    End Property

    ''' <summary>
    ''' Pooling=no makes every OracleConnection open its own physical session instead of reusing a
    ''' pooled one.
    ''' </summary>
    Private Function getconnString() As String
        Dim lstring As String
        lstring = "Data Source=" & _instance
        lstring &= ";User ID=" & _userid
        lstring &= ";password=" & _pwd
        lstring &= ";Pooling=no;"
        Return lstring
    End Function

    ''' <summary>
    ''' The connection string is fixed here; changing the instance, userid or pwd properties later
    ''' does not update _Connection.
    ''' </summary>
    Public Sub New(ByVal User As String, ByVal PWD As String, ByVal instance As String)
        MyBase.New()

        Me._instance = instance
        Me._userid = User
        Me._pwd = PWD
        Me._Connection.ConnectionString = getconnString()
    End Sub

    ''' <summary>
    ''' Creates an adapter with the same credentials, and therefore its own connection, and carries
    ''' over the current user.
    ''' </summary>
    Public Overrides Function clone() As clsDbAdapter
        Dim v As New clsDBAdapterOracle8(Me._userid, Me._pwd, Me._instance)
        v.Benutzer = Me.Benutzer
        Return v
    End Function

    ''' <summary>
    ''' Formats the date without zero padding, so day 5 of month 3 gives '5-3-' followed by the
    ''' four-digit year. This matches the 'DD-MM-RRRR' mask.
    ''' </summary>
    Public Overrides Function dateToWhereString(ByVal D As Date) As String
        Return "TO_DATE('" & D.Day & "-" & D.Month & "-" & D.Year & "', 'DD-MM-RRRR')"
    End Function

    'DBNull
    Private Function getDBDate(ByVal d As Date) As Object
        ' A default Date has no ticks, so ToOADate returns 0 and the date is stored as DBNull.
        If d.ToOADate = 0 Then
            Return System.DBNull.Value
        End If
        Dim v As OracleDateTime
        v = New OracleDateTime(d)
        ' Returns the text form of the OracleDateTime, not the struct itself.
        Return v.ToString
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull; any other string is returned as text through OracleString.
    ''' </summary>
    Private Function getDBstring(ByVal s As String) As Object
        If s Is Nothing Then
            Return System.DBNull.Value
        End If

        Dim v As OracleString
        v = New OracleString(s)
        Return v.ToString
    End Function

    ''' <summary>
    ''' Wraps the integer in an OracleNumber.
    ''' </summary>
    Private Function getDBNumber(ByVal n As Integer) As Object
        If IsNothing(n) Then
            Return System.DBNull.Value
        End If
        Dim v As OracleNumber

        v = New OracleNumber(n)
        Return v
    End Function

    ''' <summary>
    ''' Nothing and "" both become DBNull. Otherwise CInt converts the text, so "42" gives 42 and
    ''' "3.7" rounds to 4, while non-numeric text throws an InvalidCastException.
    ''' </summary>
    Private Function getDBNumber(ByVal n As String) As Object
        If IsNothing(n) Then
            Return System.DBNull.Value
        End If

        If n = "" Then
            Return System.DBNull.Value
        End If
        Dim v As OracleNumber

        v = New OracleNumber(CInt(n))
        Return v
    End Function

#End Region

End Class
End Namespace
