' Writes profile characteristic values, search criteria and named parameters to SQL Server, and
' deletes owners and profiles through stored procedures. save_XMWerte picks a view and a save
' procedure from the owner type and the profile type, then loads the stored rows. It matches each
' incoming row on its owner key plus MID and adds the rows it does not find. One SqlDataAdapter
' then sends added and changed rows through a single procedure command built by
' createINSERT_UPDATE. The public delete and save methods open a transaction with
' startTransaction, commit on success, roll back and rethrow as clsMeltenorException on error, and
' call dispose in Finally; saving a search also stores its search profile's values in that same
' transaction.
Imports System.Data.SqlClient
Imports nornetia.Hilfsklassen
Imports nornetia.Hilfsklassen.clsConverter

Imports nornetia.Profile
Imports nornetia.Merkmale
Imports nornetia.ObjektSuche

Namespace Datenbank

    Partial Public Class clsDBAdapterSQL2000
        Inherits clsDbAdapter

        ''' <summary>
        ''' Connection object whose ConnectionString the constructor sets; the data methods below
        ''' work through Conn and Trans.
        ''' </summary>
        Protected _Connection As New SqlClient.SqlConnection


#Region " ******************************* XMWerte **********************************"

        ' ändert den Datensatz: Als Merkmal MID wird der Satz Profil.ID, MID gesucht oder die Nummer inserted

        ' informell: wird durchlaufen; wenn ein Merkmal noch nicht existiert wird es angelegt, wenn es existiert wird es aktualisiert'
        Private Sub save_XMWerte(ByVal p As clsProfil, ByVal LM As clsLMerkmale)
            ' Adapter anlegen, besorgen des nötigen DS aus Tabelle und in ein DataTable geben '
            Dim da As New SqlClient.SqlDataAdapter
            ' Upserts the characteristic rows of one profile: a search owner's rows are keyed by
            ' BID, Bereich and MID, every other owner's rows by the profile key column and MID.
            Dim ds As New DataSet()
            Dim dr As DataRow
            Dim ID As Integer
            ID = p.ID
            Dim proc As String
            Dim key As String
            Dim tabelle As String
            Dim select_cmd As String
            Dim dt As DataTable
            Dim Zeile As DataRow
            Dim cols() As DataColumn
            Dim params() As Object
            Dim ProfilBesitzerTyp As clsProfilBesitzer.ProfilBesitzerTyp

            ' A profile without an owner is treated as pbtUnknown, which, like every non-search
            ' owner, goes on to the selection by profile type.
            If IsNothing(p.Besitzer) Then
                ProfilBesitzerTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown
            Else
                ProfilBesitzerTyp = p.Besitzer.Typ
            End If

            With ProfilBesitzerTyp
                ' Initialsierung '
                ' unterschiedlich bei Suche oder Profil '
                ' Bei Suche: Obejct-key-Id wäre 0 ——> key mit "" '
                If .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche) Then
                    proc = "proc_save_smwerte"
                    ' Search values are not tied to a profile ID; they are found by the current
                    ' user's BID and by Bereich, which holds the profile type as a number.
                    select_cmd = "SELECT * FROM SMWerteVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & p.Typ
                    tabelle = "SMWerteVSel"
                Else
                    ' Each profile type selects its own view, key column and save procedure; e.g.
                    ' ptFaehigkeit reads MerkmaleFaeVSel filtered by FID = p.ID and saves through
                    ' proc_save_fmwerte.
                    Select Case p.Typ
                        Case clsProfil.ProfilTyp.ptAnforderung
                            tabelle = "MerkmaleAnfVSel"
                            key = "AID"
                            proc = "proc_save_amwerte"
                            select_cmd = "SELECT AID,MID,BModus,Wert,TextWert,Bemerkung"
                            select_cmd &= " FROM MerkmaleAnfVSel WHERE AID=" & ID.ToString
                        Case clsProfil.ProfilTyp.ptFaehigkeit
                            tabelle = "MerkmaleFaeVSel"
                            key = "FID"
                            proc = "proc_save_fmwerte"
                            select_cmd = "SELECT FID,MID,BModus,Wert,TextWert,Bemerkung"
                            select_cmd &= "  FROM MerkmaleFaeVSel WHERE FID=" & ID.ToString
                        Case clsProfil.ProfilTyp.ptVergleich
                            tabelle = "MerkmaleVerVSel"
                            key = "VID"
                            proc = "proc_save_vmwerte"
                            ' Only comparison profiles carry LWert, RWert and BemerkungPV,
                            ' matching the extra parameters createINSERT_UPDATE adds for
                            ' ptVergleich.
                            select_cmd = "SELECT VID,MID,BModus,Wert,TextWert,Bemerkung,LWert,RWert,BemerkungPV"
                            select_cmd &= "  FROM MerkmaleVerVSel WHERE VID=" & ID.ToString
                        Case Else
                            ' Profil kann auch eine Suche sein '
                    End Select
                End If

                ' Commands festlegen '
                da.SelectCommand = New SqlCommand(select_cmd, Conn, Trans)
                ' Insert and update share one stored-procedure command, so the adapter sends both
                ' new and changed rows to the same procedure, filling its parameters per row from
                ' the bound source columns.
                da.UpdateCommand = Me.createINSERT_UPDATE(proc, key, ProfilBesitzerTyp, p)
                ' Alle Felder im ins und upd cmd sind übergabeparams '
                da.UpdateCommand.Prepare()
                da.InsertCommand = da.UpdateCommand
                ' jeweiliger Befehl wird aus der Datensituation gewählt '
                da.InsertCommand.Prepare()

                ' daten holen '
                da.Fill(ds, tabelle)

                ' Tabelle mit allen zu sendenden Merkmalen '
                dt = LM.getDT

                ' Vorgabe für das Tabellen-Schlüsselfeld( pk-Id oder Bid und Bereich bei Suche)'
                ' Wird später mit den Werten aus dr jeweils aktualisiert '
                If .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche) Then
                    ' Search lookup key in the same order as cols: user, Bereich, then MID in slot
                    ' 2, which is filled per incoming row.
                    ReDim params(2)
                    params(0) = Benutzer.ID
                    params(1) = CInt(p.Typ)
                    ReDim cols(2)
                    cols(0) = ds.Tables(tabelle).Columns("BID")
                    cols(1) = ds.Tables(tabelle).Columns("Bereich")
                    cols(2) = ds.Tables(tabelle).Columns("MID")
                Else
                    ' Profile lookup key in the same order as cols: profile ID in slot 0 and MID
                    ' in slot 1, e.g. {42, 17} for profile 42 and MID 17.
                    ReDim params(1)
                    params(0) = ID
                    ReDim cols(1)
                    cols(0) = ds.Tables(tabelle).Columns(key)
                    cols(1) = ds.Tables(tabelle).Columns("MID")
                End If
                ' Rows.Find needs this primary key; the assignment throws if the loaded rows
                ' already hold a duplicate key combination.
                ds.Tables(tabelle).PrimaryKey = cols

                ' Daten in Datenset speichern, damit in die Tabellen geschrieben werden kann '
                ' Übernehmen aus LM '
                For Each Zeile In dt.Rows
                    If .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche) Then
                        ' Only the MID slot changes per incoming row; the owner slots stay fixed
                        ' for the whole loop.
                        params(2) = Zeile("Mid")
                    Else
                        params(1) = Zeile("Mid")
                    End If
                    ' Find returns Nothing when no stored row has this key, which is the signal to
                    ' create one.
                    dr = ds.Tables(tabelle).Rows.Find(params)
                    ' Wenn es der DS noch nicht gibt, muss ein neuer angelegt werden'
                    If IsNothing(dr) Then
                        ' A new row is in Added state and goes through InsertCommand; a found row
                        ' becomes Modified once values are assigned and goes through
                        ' UpdateCommand.
                        dr = ds.Tables(tabelle).NewRow()
                        If .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche) Then
                            dr("Bid") = params(0)
                            dr("Bereich") = params(1)
                            dr("MID") = params(2)
                        Else
                            dr(key) = params(0)
                            dr("MID") = params(1)
                        End If
                        ds.Tables(tabelle).Rows.Add(dr)
                    End If
                    ' Übernahme der Eingabe-Werte '
                    dr("BModus") = Zeile("BModus")
                    ' Stored rows whose MID does not appear in LM stay Unchanged, so Update
                    ' neither rewrites nor deletes them.
                    dr("Wert") = Zeile("Wert")
                    dr("Textwert") = Zeile("TextWert")
                    dr("Bemerkung") = Zeile("Bemerkung")
                    ' Und jetzt kommt der Variablenteil für die Vergleichsprofile '
                    If p.Typ = clsProfil.ProfilTyp.ptVergleich Then
                        ' These three columns exist only in the comparison select, so they are set
                        ' only for ptVergleich.
                        dr("LWert") = Zeile("LWert")
                        dr("RWert") = Zeile("RWert")
                        dr("BemerkungPV") = Zeile("BemerkungPV")
                    End If
                Next
            End With

            ' Daten werden der Tabelle zugeführt '
            da.Update(ds, tabelle)
        End Sub


        ''' <summary>
        ''' Builds a stored-procedure command on Conn and Trans whose parameters are all bound by
        ''' SourceColumn, so SqlDataAdapter.Update fills them from the current row.
        ''' </summary>
        Public Function createINSERT_UPDATE(ByVal lproc As String, ByVal lkey As String, ByVal ProfilBesitzerTyp As clsProfilBesitzer.ProfilBesitzerTyp, ByVal p As clsprofil) As SqlCommand
            Dim conINSERT As New SqlClient.SqlCommand(lproc, Conn, Trans)
            conINSERT.CommandType = CommandType.StoredProcedure

            ' Parameter werden angelegt'
            With conINSERT.Parameters
                .Add(createPar("@pMID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "MID"
                ' Declared sizes: 3 characters for BModus, 250 for TextWert and 4000 for
                ' Bemerkung.
                .Add(createPar("@pBMODUS", SqlDbType.VarChar, 3, True, ParameterDirection.Input)).SourceColumn = "BModus"
                .Add(createPar("@pWERT", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Wert"
                .Add(createPar("@pTEXTWERT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "textwert"
                .Add(createPar("@pBEMERKUNG", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"

                ' A search owner adds BID, Bereich and BemerkungPV instead of a profile key
                ' column.
                If ProfilBesitzerTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
                    .Add(createPar("@pBID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "BID"
                    .Add(createPar("@pBEREICH", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Bereich"
                    .Add(createPar("@pBEMERKUNGPV", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
                Else
                    ' The key parameter name is built from lkey, e.g. lkey "FID" gives "@pFID"
                    ' bound to column FID.
                    .Add(createPar("@p" & lkey, SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = lkey
                    If p.Typ = clsProfil.ProfilTyp.ptVergleich Then
                        .Add(createPar("@pLWert", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LWert"
                        .Add(createPar("@pRWert", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "RWert"
                        .Add(createPar("@pBEMERKUNGPV", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
                    End If
                End If
            End With
            Return conINSERT
        End Function


        ''' <summary>
        ''' Typed parameter without an explicit size.
        ''' </summary>
        Private Function createPar(ByVal name As String, ByVal type As SqlDbType, ByVal isnullable As Boolean, ByVal direction As ParameterDirection) As SqlParameter
            Dim p As New SqlParameter(name, type)
            p.IsNullable = isnullable
            p.Direction = direction
            Return p
        End Function

        ''' <summary>
        ''' Typed parameter with an explicit size, used for the VarChar columns.
        ''' </summary>
        Private Function createPar(ByVal name As String, ByVal type As SqlDbType, ByVal size As Integer, ByVal isnullable As Boolean, ByVal direction As ParameterDirection) As SqlParameter
            Dim p As New SqlParameter(name, type, size)
            p.IsNullable = isnullable
            p.Direction = direction
            Return p
        End Function

        ''' <summary>
        ''' Parameter with Size 20 and no type set, so its type is inferred from the value assigned
        ''' later.
        ''' </summary>
        Private Function createPar(ByVal name As String, ByVal isnullable As Boolean, ByVal direction As ParameterDirection) As SqlParameter
            Dim p As New SqlParameter
            p.Size = 20
            p.ParameterName = name
            p.IsNullable = isnullable
            p.Direction = direction
            Return p
        End Function


        ' überladen'
        Public Overrides Function save(ByVal ProfilBesitzer As clsProfilBesitzer) As Boolean
            save_Profilbesitzer(ProfilBesitzer)
        End Function

        Public Overrides Function save(ByVal profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
            save_Profil(profil, LMerkmale)
        End Function

        Protected Function save_T(ByVal Profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
            ' Runs save_XMWerte on the current Conn and Trans and opens no transaction itself;
            ' save for a search calls it after startTransaction, so the values commit or roll back
            ' together with the criteria.
            save_XMWerte(Profil, LMerkmale)
        End Function

#End Region
#Region " ***************** L O E S C H E N ****************"

        ' siehe einzelne delete-cmds '
        Public Overrides Function delete(ByVal Profilbesitzer As clsProfilBesitzer) As Boolean
            Try
                ' All statements run in one transaction. Any exception rolls it back and is
                ' rethrown as clsMeltenorException carrying only the message.
                startTransaction()
                ' NON-QUERY-CMDs gibt die Anzahl der betroffenen Zeilen zurück '
                Dim cmd As New SqlCommand
                ' Eigenschaften werden festgelegt '
                cmd.CommandType = CommandType.StoredProcedure
                ' Binding the command to Trans keeps the delete inside the transaction opened
                ' above, so Rollback undoes it.
                cmd.Connection = Conn
                cmd.Transaction = Trans
                ' Only Firma and Klient owners map to a procedure; any other owner type leaves
                ' CommandText empty, ExecuteNonQuery then throws, and the Catch rolls back.
                With Profilbesitzer.Typ
                    If .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma) Then
                        cmd.CommandText = "PROC_delete_Firma"
                    ElseIf .Equals(clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient) Then
                        cmd.CommandText = "PROC_delete_Klient"
                    End If
                End With
                With cmd.Parameters
                    .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.Input)).Value = Profilbesitzer.ID
                End With
                ' The affected-row count is discarded, so deleting an ID that does not exist still
                ' commits and returns True.
                cmd.ExecuteNonQuery()

                Trans.Commit()
                Return True

            Catch ex As Exception
                Trans.Rollback()
                Throw (New clsMeltenorException(ex.Message))
            Finally
                dispose()
            End Try
        End Function


        Public Overrides Function delete(ByVal Profil As clsProfil) As Boolean
            Try
                ' löscht den entsprechend des Typs bestimmten Reccord aus der entsprechenden Tabelle '
                startTransaction()
                ' Runs the type-specific delete procedure inside the transaction just opened.
                deleteProfilXMWerte(Profil.ID, Profil.Typ)
                Trans.Commit()
                ' Profil is passed ByVal, so this clears only the local reference and leaves the
                ' caller's object untouched.
                Profil = Nothing
                Return True

            Catch ex As Exception
                Trans.Rollback()
                Throw (New clsMeltenorException(ex.Message))
            Finally
                dispose()
            End Try
        End Function

        ' löscht Datensätze in XMWerte-Tabellen '
        Protected Function deleteProfilXMWerte(ByVal id As Integer, ByVal profiltyp As clsProfil.ProfilTyp) As Boolean
            ' Relies on the caller having opened Conn and Trans; delete(Profil) does this before
            ' calling.
            Dim cmd As New SqlCommand
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = Conn
            cmd.Transaction = Trans
            With profiltyp
                ' Profile types other than these three leave CommandText empty, so ExecuteNonQuery
                ' throws and the caller rolls back.
                If .Equals(clsProfil.ProfilTyp.ptAnforderung) Then
                    cmd.CommandText = "PROC_delete_Anforderung"
                ElseIf .Equals(clsProfil.ProfilTyp.ptFaehigkeit) Then
                    cmd.CommandText = "PROC_delete_Faehigkeit"
                ElseIf .Equals(clsProfil.ProfilTyp.ptVergleich) Then
                    cmd.CommandText = "PROC_delete_Vergleich"
                End If
            End With
            With cmd.Parameters
                .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.Input)).Value = id
            End With
            cmd.ExecuteNonQuery()
        End Function


        Public Overrides Sub getSuchKriterien(ByVal S As ObjektSuche.clsSuche)
            Try

                Dim dt As DataTable
                ' Stored criteria are keyed by the current user's BID and by the search type in
                ' Bereich.
                dt = getTable("SELECT Suchkriterien FROM SucheVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & S.Typ)

                ' No row or several rows leave S untouched, so S keeps its current criteria.
                If dt.Rows.Count <> 1 Then
                    Exit Sub
                End If

                Dim dr As DataRow = dt.Rows(0)
                ' S.fromString parses the stored string, and save writes it from S.ToString, so
                ' the two formats must stay in step.
                S.fromString(dr(0).ToString)

            Catch ex As Exception
                Throw (New clsMeltenorException(ex.Message))
            Finally
                dispose()
            End Try
        End Sub


        Public Overrides Function save(ByVal S As ObjektSuche.clsSuche) As Boolean ' Bereich int, Suchkriterien varchar'
            Dim da As New SqlClient.SqlDataAdapter
            Dim dt As New DataTable
            Dim dr As DataRow

            Try
                startTransaction()

                Dim sel_cmd As String

                ' Reads the single criteria row for this user and search type, if there is one.
                sel_cmd = "SELECT BID,Bereich, Suchkriterien FROM SucheVSel WHERE BID=" & Benutzer.BID & " AND Bereich=" & S.Typ

                da.SelectCommand = getCommandTrans(sel_cmd)
                Dim ups_cmd As SqlCommand
                ' One procedure serves as both the insert and the update command, bound by
                ' SourceColumn to the three selected columns.
                ups_cmd = getProcedureTrans("proc_save_suche")
                With ups_cmd.Parameters
                    .Add(createPar("@pBID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "BID"
                    .Add(createPar("@pBEREICH", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Bereich"
                    .Add(createPar("@pSUCHkriterien", SqlDbType.VarChar, True, ParameterDirection.Input)).SourceColumn = "Suchkriterien"
                End With
                da.UpdateCommand = ups_cmd
                da.InsertCommand = ups_cmd

                da.Fill(dt)

                ' Vorgabe für das Tabellen-Schlüsselfeld aus BID und Bereich'
                Dim tpk(1) As DataColumn
                tpk(0) = dt.Columns("BID")
                tpk(1) = dt.Columns("Bereich")
                ' With BID and Bereich as the key, two stored rows for the same pair make this
                ' assignment throw, so below the count is either 0 or 1.
                dt.PrimaryKey = tpk

                ' With no stored row, a new Added row is inserted; with one stored row, that row
                ' becomes Modified and is updated.
                If dt.Rows.Count <> 1 Then
                    dr = dt.NewRow
                    dr("BID") = Benutzer.BID
                    dr("Bereich") = S.Typ
                    dt.Rows.Add(dr)
                Else
                    dr = dt.Rows(0)
                End If

                ' The serialized criteria pass through dataToDB before storage.
                dr("Suchkriterien") = dataToDB(S.ToString)

                da.Update(dt)

                With S.Typ
                    ' Only anforderung, faehigkeit and vergleich searches also save their search
                    ' profile's values; other search types store only the criteria string.
                    If .Equals(SuchTyp.stAnforderung) Or .Equals(SuchTyp.stFaehigkeit) Or .Equals(SuchTyp.stVergleich) Then
                        save_T(S.SuchProfil, S.SuchProfil.MerkmalListe)
                    End If
                End With

                ' This commit covers both the criteria row and any values written by save_T.
                Trans.Commit()

            Catch ex As Exception
                Trans.Rollback()
                Throw (New clsMeltenorException(ex.Message))
            Finally
                dispose()
            End Try
        End Function
#End Region

#Region " ***************** P A R A M E T E R ***************** "

        Public Overrides Property Parameter(ByVal Name As String, ByVal aDefault As String) As String
            Get
                Dim dt As New DataTable()
                Try
                    ' Single quotes in Name are doubled so the literal stays closed, e.g. O'K
                    ' becomes 'O''K'.
                    dt = getTable("SELECT PWert FROM ParamVSel WHERE PName='" & Replace(Name, "'", "''") & "'")
                    ' A missing parameter name and an ambiguous one both yield aDefault.
                    If dt.Rows.Count <> 1 Then
                        Return aDefault
                    Else
                        Return dt.Rows(0).Item(0).ToString
                    End If

                Catch ex As Exception
                    Throw (New clsMeltenorException(ex.Message))
                Finally
                    dispose()
                End Try
            End Get

            Set(ByVal value As String)
                Try
                    ' Unlike the save methods, this command runs without a transaction; the name
                    ' is sent as VarChar 20, and the value and default with size maxIN.
                    Dim cmd As New SqlCommand("PROC_save_Parameter", Conn)
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.Parameters.Add(New SqlParameter("@PinName", SqlDbType.VarChar, 20)).Value = Name
                    cmd.Parameters.Add(New SqlParameter("@PinWert", SqlDbType.VarChar, maxIN)).Value = value
                    cmd.Parameters.Add(New SqlParameter("@PinDefault", SqlDbType.VarChar, maxIN)).Value = aDefault
                    cmd.ExecuteNonQuery()

                Catch ex As Exception
                    ' Rethrows the original exception instead of wrapping it in
                    ' clsMeltenorException as the other methods do.
                    Throw ex
                Finally
                    dispose()
                End Try
            End Set
        End Property


#End Region

#Region " **** Klasse ***"

        ''' <summary>
        ''' Plain wrappers over the stored connection parts; the constructor and clone use the
        ''' fields directly.
        ''' </summary>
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
        ''' The instance string forms the start of the connection string and the credentials are
        ''' appended, e.g. instance "Server=S;Database=D" and user "u" give
        ''' "Server=S;Database=D;User ID=u;password=" followed by the password.
        ''' </summary>
        Private Function getconnString() As String
            Dim s As String = _instance
            s &= ";User ID=" & _userid
            s &= ";password=" & _pwd
            Return s
        End Function

        Public Sub New(ByVal User As String, ByVal PWD As String, ByVal instance As String)
            _instance = instance
            _userid = User
            _pwd = PWD
            ' The connection string is fixed here; changing the fields later does not update it.
            _Connection.ConnectionString = getconnString()
        End Sub

        Public Overrides Function clone() As clsDbAdapter
            ' The copy gets its own connection built from the same credentials and is given the
            ' same Benutzer.
            Dim N As New clsDBAdapterSQL2000(_userid, _pwd, _instance)
            N.Benutzer = Me.Benutzer
            Return N
        End Function

        Public Overrides Function dateToWhereString(ByVal D As Date) As String
            ' Joins day, month and year with dots, without zero padding, and wraps the result in
            ' quotes, e.g. day 5 and month 3 give '5.3.' followed by the year.
            Dim s As String = Day(D) & "." & Month(D) & "." & Year(D)
            Return "'" & s.ToString & "'"
        End Function

        ' Umwandlung der Data Objekts in datenbanktaugliche Strings in Abhängigkeit des Datenbanktyps '
        Private Function getDBDate(ByVal d As Date) As Object
            ' A default Date has OLE Automation value 0 and is stored as DBNull; any other date is
            ' sent as SqlDateTime text, whose constructor throws for dates outside the SQL Server
            ' datetime range.
            If d.ToOADate = 0 Then
                Return System.DBNull.Value
            Else
                Dim dd As New System.Data.SqlTypes.SqlDateTime(d)
                Return dd.ToString
            End If
        End Function
        Private Function getDBstring(ByVal s As String) As Object
            ' Only Nothing becomes DBNull; an empty string is passed on as empty text.
            If s Is Nothing Then
                Return System.DBNull.Value
            Else
                Dim ss As New System.Data.SqlTypes.SqlString(s)
                Return ss.ToString
            End If
        End Function
        Private Function getDBNumber(ByVal n As Integer) As Object
            If IsNothing(n) Then
                Return System.DBNull.Value
            Else
                Dim nn As New System.Data.SqlTypes.SqlInt32(n)
                Return nn
            End If
        End Function
        Private Function getDBNumber(ByVal n As String) As Object
            If IsNothing(n) Then
                Return System.DBNull.Value
            Else
                ' Nothing and empty text both map to DBNull; other text goes through CInt, e.g.
                ' "42" becomes SqlInt32 42, and non-numeric text throws.
                If n = "" Then
                    Return System.DBNull.Value
                Else
                    Dim nn As New System.Data.SqlTypes.SqlInt32(CInt(n))
                    Return nn
                End If
            End If
        End Function

#End Region

    End Class

End Namespace
