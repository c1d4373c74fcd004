' Imports DataSet tables into SQL Server through stored procedures and reads object rows back into
' a DataSet in batches. getTableFromListe collects the IDs of selected objects from a list and
' fills one named DataSet table with repeated queries of at most maxIN IDs each. importTabelle and
' importTabelleXMWerte look up the table for an object type, open a transaction, build one insert
' command on a stored procedure and let a SqlDataAdapter send the table's rows through it, then
' commit or roll back as a unit. The bind_ROW helpers define that command's parameters and the
' DataTable columns they read; the type binders add their own fields, then a shared profile set,
' then the audit set. All three entry points share Conn, Trans and the dispose call in their
' Finally blocks.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient

Namespace Datenbank
Partial Public Class clsDBAdapterSQL2000
    Inherits clsDbAdapter

#Region "Partial Function stellen"

    ''' <summary>
    ''' Maps the three types that carry characteristic values to their export source names; for any
    ''' other type the return value is never assigned, so the caller receives Nothing.
    ''' </summary>
    Protected Overrides Function getXMWerteTabelleFromTypForExport(ByVal typ As meltenorObjektTyp) As String
        Select Case typ
            Case meltenorObjektTyp.meltenorOTAnforderung
                getXMWerteTabelleFromTypForExport = "MERKMALEANFVSEL"
            Case meltenorObjektTyp.meltenorOTFaehigkeit
                getXMWerteTabelleFromTypForExport = "MERKMALEFAEVSEL"
            Case meltenorObjektTyp.meltenorOTVergleich
                getXMWerteTabelleFromTypForExport = "MERKMALEVERVSEL"
        End Select

    End Function

#End Region

#Region "Datenbank Tabelle holen"

    ''' <summary>
    ''' Fills DS.Tables(TabellenName) from sql, a format string whose {0} receives Benutzer.BID and
    ''' whose {1} receives a comma-separated list of object IDs. Only objects whose flSelect flag is
    ''' set contribute IDs. With maxIN = 3 and selected IDs 5, 8, 9 and 12, the loop queries with
    ''' "5,8,9", and the call after the loop queries with "12". Both Fill calls write into the same
    ''' table.
    ''' </summary>
    Public Overrides Sub getTableFromListe(ByVal liste As clsLBaseDBObject, ByVal sql As String, ByVal TabellenName As String, ByVal DS As DataSet)

        Dim DA As New SqlDataAdapter
        Dim BO As clsBaseDbObject
        Dim anzahl As Integer
        Dim ObjektIDs As String

        anzahl = 0
        ObjektIDs = ""

        Try

            For Each BO In liste.Values

                If BO(DbObjectFlags.flSelect) Then
                    anzahl += 1
                    ' The separator is added only before the second and later IDs, so the list
                    ' never starts or ends with a comma.
                    If ObjektIDs <> "" Then ObjektIDs = ObjektIDs & ","
                    ObjektIDs = ObjektIDs & (BO.ID).ToString
                End If

                ' Checked after every object, selected or not. anzahl is reset right after the query,
                ' so a batch never grows beyond maxIN.
                If anzahl = maxIN Then

                    ' The statement text comes from String.Format, so the layout of sql decides
                    ' where BID and the ID list land. Each batch gets a new command on Conn, which
                    ' is attached to the adapter before Fill.
                    DA.SelectCommand = New SqlCommand((String.Format(sql, Benutzer.BID, ObjektIDs)), Conn)
                    ' Fill creates the table on first use and appends to it afterwards, so the
                    ' batches accumulate rather than replace each other.
                    DA.Fill(DS, TabellenName)
                    anzahl = 0
                    ObjektIDs = ""

                End If

            Next BO

            ' Sends the remainder that did not reach a full batch. When no object is selected,
            ' anzahl stays 0, nothing is queried and DS is left unchanged.
            If anzahl > 0 Then

                DA.SelectCommand = New SqlCommand((String.Format(sql, Benutzer.BID, ObjektIDs)), Conn)
                DA.Fill(DS, TabellenName)

            End If

        Finally
            ' Runs once per call, after all batches, whether the queries succeed or throw.
            dispose()
        End Try

    End Sub

#End Region

#Region "Datenbank Tabelle importieren"

    ''' <summary>
    ''' Writes the rows of the type's DataTable to the database through the matching PROC_save_
    ''' stored procedure. The whole write is one transaction, so a failing row leaves none of the
    ''' rows saved.
    ''' </summary>
    Protected Overrides Sub importTabelle(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)

        Dim tabName As String = getTabelleFromTyp(typ)
        Dim pkName As String = getIDFormTyp(typ)

        ' A DataSet without this type's table is not an error: the method returns before any
        ' transaction is opened.
        If Not GibtEsTabelle(ds, tabName) Then
            Exit Sub
        End If

        Dim table As DataTable = ds.Tables(tabName)

        Try

            ' The transaction must exist before the command is built, because the command is tied
            ' to Trans below. ADO.NET refuses to run a command on a connection with a pending
            ' transaction unless that command's Transaction is set.
            startTransaction()
            ' adapter verwenden sehr viele fehler möglich, bind_ROW muss exakt passen !
            Dim da As New SqlDataAdapter
            Dim insCom As SqlCommand 'Insert Command
            insCom = getProcedure()
            'SELECT und INSERT von Commands setzen
            insCom.Transaction = Trans

            ' Each type needs its own procedure name and parameter set. The bound parameters must
            ' agree both with the procedure's signature and with the column names of table.
            Select Case typ

                Case meltenorObjektTyp.meltenorOTFirma
                    insCom.CommandText = "PROC_save_Firma"
                    bind_ROW_Firma_to_Proc(insCom.Parameters)
                Case meltenorObjektTyp.meltenorOTKlient
                    insCom.CommandText = "PROC_save_Klient"
                    bind_ROW_Klient_to_Proc(insCom.Parameters)
                Case meltenorObjektTyp.meltenorOTAnforderung
                    insCom.CommandText = "PROC_save_Anforderung"
                    bind_ROW_Anforderung_to_Proc(insCom.Parameters)
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    insCom.CommandText = "PROC_save_Faehigkeit"
                    bind_ROW_Faehigkeit_to_Proc(insCom.Parameters)
                Case meltenorObjektTyp.meltenorOTVergleich
                    insCom.CommandText = "PROC_save_Vergleich"
                    bind_ROW_Vergleich_to_Proc(insCom.Parameters)
            End Select

            ' Only InsertCommand is assigned, so the adapter can save only rows whose RowState is
            ' Added. It throws for modified or deleted rows, because it has no command for them.
            da.InsertCommand = insCom
            da.InsertCommand.Prepare()

            'objekt hinzufügen
            da.Update(table)

            ' Commit is reached only after Update has handled every row. By default Update stops
            ' at the first failing row and raises, which sends control to the Catch.
            Trans.Commit()

        Catch ex As Exception
            ' The Connection check skips Rollback when the transaction is already finished,
            ' because a committed or rolled-back SqlTransaction reports no connection. The
            ' exception is then raised again for the caller.
            If _Transaction IsNot Nothing AndAlso _Transaction.Connection IsNot Nothing Then _Transaction.Rollback()
            Throw ex
        Finally
            ' Runs after a commit and after a rollback, including when the exception is rethrown.
            dispose()
        End Try

    End Sub

#End Region

#Region "Datenbank MerkmaleWerte importieren"


    ''' <summary>
    ''' Follows the same transaction and adapter flow as importTabelle, but writes the
    ''' characteristic-value table of a type. The table name comes from getXMWerteTabelleFromTyp,
    ''' and all three types use one shared binder.
    ''' </summary>
    Protected Overrides Sub importTabelleXMWerte(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)


        Dim tabName As String = getXMWerteTabelleFromTyp(typ)

        ' A missing value table ends the call quietly, with no transaction started.
        If Not GibtEsTabelle(ds, tabName) Then
            Exit Sub
        End If

        Dim table As DataTable = ds.Tables(tabName)

        Try

            startTransaction()
            ' adapter verwenden sehr viele fehler möglich, bind_ROW muss exakt passen !
            Dim da As New SqlDataAdapter
            Dim insCom As SqlCommand 'Insert Command
            insCom = getProcedure()
            'SELECT und INSERT von Commands setzen
            insCom.Transaction = Trans

            ' The three cases differ only in procedure name; the binder itself adds the extra
            ' parameters that Vergleich needs.
            Select Case typ

                Case meltenorObjektTyp.meltenorOTAnforderung
                    insCom.CommandText = "PROC_save_AMWerte"
                    bind_ROW_XMWerte_to_Proc(insCom.Parameters, typ)
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    insCom.CommandText = "PROC_save_FMWerte"
                    bind_ROW_XMWerte_to_Proc(insCom.Parameters, typ)
                Case meltenorObjektTyp.meltenorOTVergleich
                    insCom.CommandText = "PROC_save_VMWerte"
                    bind_ROW_XMWerte_to_Proc(insCom.Parameters, typ)
            End Select


            ' As in importTabelle, only Added rows can be saved, because no update or delete
            ' command is set.
            da.InsertCommand = insCom
            da.InsertCommand.Prepare()

            'objekt hinzufügen
            da.Update(table)

            ' One commit covers every value row of the table.
            Trans.Commit()

        Catch ex As Exception
            If _Transaction IsNot Nothing AndAlso _Transaction.Connection IsNot Nothing Then _Transaction.Rollback()
            Throw ex
        Finally
            dispose()
        End Try


    End Sub
#End Region

#Region "Prozedur Parameter binden"

    Public Overloads Sub bind_ROW_XMWerte_to_Proc(ByVal pc As SqlParameterCollection, ByVal typ As meltenorObjektTyp)

        Dim idName As String = getIDFormTyp(typ)

        With pc
            .Add(createPar("@pMID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "MID"
            .Add(createPar("@pBMODUS", SqlDbType.VarChar, 3, True, ParameterDirection.Input)).SourceColumn = "BModus"
            .Add(createPar("@pWERT", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Wert"
            .Add(createPar("@pTEXTWERT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "textwert"
            .Add(createPar("@pBEMERKUNG", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
            .Add(createPar("@p" + idName, SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = idName
            ' Vergleich value rows also carry a left value, a right value and a second remark, so
            ' their procedure takes three more parameters.
            If typ = meltenorObjektTyp.meltenorOTVergleich Then
                .Add(createPar("@pLWert", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LWert"
                .Add(createPar("@pRWert", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "RWert"
                .Add(createPar("@pBEMERKUNGPV", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
            End If
        End With

    End Sub
    ''' <summary>
    ''' Audit fields, bound last by every object binder. They are InputOutput, and a command's
    ''' UpdatedRowSource defaults to Both. After each insert, the values the procedure returns are
    ''' therefore written back into these columns of the row.
    ''' </summary>
    Private Sub bind_ROW_Base_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pERSTELLTVON", SqlDbType.VarChar, 125, False, ParameterDirection.InputOutput)).SourceColumn = "erstelltvon"
            ' This overload takes no SqlDbType, unlike the VarChar and Int entries. The same form
            ' is used for the Stand, Geburtsdatum and GeaendertAm columns elsewhere in this file.
            .Add(createPar("@pERSTELLTAM", False, ParameterDirection.InputOutput)).SourceColumn = "erstelltam"
            .Add(createPar("@pGEAENDERTVON", SqlDbType.VarChar, 125, True, ParameterDirection.InputOutput)).SourceColumn = "geaendertvon"
            .Add(createPar("@pGEAENDERTAM", True, ParameterDirection.InputOutput)).SourceColumn = "geaendertam"
        End With

    End Sub
    ''' <summary>
    ''' Address and profile fields shared by Firma and Klient. Its last three entries are the same
    ''' as bind_ROW_Profil_to_Proc, the set used by Anforderung, Faehigkeit and Vergleich.
    ''' </summary>
    Private Sub bind_ROW_Profilbesitzer_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pSTRASSE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Strasse"
            .Add(createPar("@pNPLZ", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NPlz"
            .Add(createPar("@pPLZ", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "PLZ"
            .Add(createPar("@pORT", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Ort"
            .Add(createPar("@pTELEFON", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Telefon"
            .Add(createPar("@pLizenzMELTENOR", SqlDbType.VarChar, 12, True, ParameterDirection.Input)).SourceColumn = "LizenzMELTENOR"
            .Add(createPar("@pBemerkung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
            .Add(createPar("@pSTAND", False, ParameterDirection.Input)).SourceColumn = "Stand"
        End With

    End Sub

    ''' <summary>
    ''' Repeats the tail of bind_ROW_Profilbesitzer_to_Proc as a separate list, so changing one list
    ''' does not change the other.
    ''' </summary>
    Private Sub bind_ROW_Profil_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pLizenzMELTENOR", SqlDbType.VarChar, 12, True, ParameterDirection.Input)).SourceColumn = "LizenzMELTENOR"
            .Add(createPar("@pBemerkung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
            .Add(createPar("@pSTAND", False, ParameterDirection.Input)).SourceColumn = "Stand"
        End With

    End Sub
    ''' <summary>
    ''' Firma rows: the type's own fields first, then the address and profile fields, then the audit
    ''' fields. Because all of them share one collection, parameter names must stay unique across
    ''' the three binders.
    ''' </summary>
    Private Sub bind_ROW_Firma_to_Proc(ByVal pc As SqlParameterCollection)

        pc.Add(createPar("@pFirmaAbteilung", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "FirmaAbteilung"
        pc.Add(createPar("@pBRANCHE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Branche"
        pc.Add(createPar("@pBRANCHEDETAIL", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "BrancheDetail"
        pc.Add(createPar("@pBETRIEBSGROESSE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Betriebsgroesse"
        ' @pRID is InputOutput and mapped to FIID, so the key the procedure returns is written
        ' back into the row's FIID column after the insert.
        pc.Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).SourceColumn = "FIID"

        'Profilbesitzer
        bind_ROW_Profilbesitzer_to_Proc(pc)

        'Basisklasse
        bind_ROW_Base_to_Proc(pc)

    End Sub
    ''' <summary>
    ''' Klient rows use the same three-stage layout as Firma: person and medical fields, then the
    ''' address and profile set, then the audit set.
    ''' </summary>
    Private Sub bind_ROW_Klient_to_Proc(ByVal pc As SqlParameterCollection)
        With pc
            .Add(createPar("@pANREDE", SqlDbType.VarChar, 10, False, ParameterDirection.Input)).SourceColumn = "Anrede"
            .Add(createPar("@pTITEL", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Titel"
            .Add(createPar("@pZUNAME", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Zuname"
            .Add(createPar("@pVORNAME", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Vorname"
            .Add(createPar("@pGEBURTSDATUM", False, ParameterDirection.Input)).SourceColumn = "Geburtsdatum"
            .Add(createPar("@pGDB_BEHINDERUNG", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "GDB_Behinderung"
            .Add(createPar("@pSCHWERBEHINDERT", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Schwerbehindert"
            .Add(createPar("@pFAMILIENSTAND", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Familienstand"
            .Add(createPar("@pANZAHLKINDER", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "AnzahlKinder"
            .Add(createPar("@pTAETIGKEIT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Taetigkeit"
            .Add(createPar("@pSTATUS", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Status"
            .Add(createPar("@pARBEITSUNFAEHIG", SqlDbType.Int, True, ParameterDirection.Input)).SourceColumn = "Arbeitsunfaehig"
            .Add(createPar("@pARZT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arzt"
            .Add(createPar("@pICD_DIAGNOSE", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "ICD_Diagnose"
            .Add(createPar("@pHAUPTDIAGNOSE", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Hauptdiagnose"
            .Add(createPar("@pDIAGNOSE", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Diagnose"
            .Add(createPar("@pREHAMASSNAHMEN", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "RehaMassnahmen"
            .Add(createPar("@pBERUFSANAMNESE", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Berufsanamnese"
            ' The procedure's returned key flows back into the row's KID column through this
            ' InputOutput parameter.
            .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).SourceColumn = "KID"
        End With
        'Profilbesitzer
        bind_ROW_Profilbesitzer_to_Proc(pc)

        'Basisklasse
        bind_ROW_Base_to_Proc(pc)

    End Sub

    ''' <summary>
    ''' An Anforderung row refers to a Firma through FIID as a plain input. It uses the shorter
    ''' profile set instead of the address set.
    ''' </summary>
    Private Sub bind_ROW_Anforderung_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pFIID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "FIID"
            .Add(createPar("@pFirmaAbteilung", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "FirmaAbteilung"
            .Add(createPar("@pBranche", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Branche"
            .Add(createPar("@pBrancheDetail", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "BrancheDetail"
            .Add(createPar("@pBetriebsgroesse", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Betriebsgroesse"
            .Add(createPar("@pAnsprechpartner", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Ansprechpartner"
            .Add(createPar("@pTelefon", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Telefon"
            .Add(createPar("@pTaetigkeit", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Taetigkeit"
            .Add(createPar("@pBeruf", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Beruf"
            .Add(createPar("@pFachrichtung", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Fachrichtung"
            .Add(createPar("@pArbeitsaufgabe", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsaufgabe"
            .Add(createPar("@pArbeitsorte", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsorte"
            .Add(createPar("@pArbeitsmarkt", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsmarkt"
            .Add(createPar("@pEinzelneAufgaben", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "EinzelneAufgaben"
            .Add(createPar("@pNotwendigeQualifikationen", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NotwendigeQualifikationen"
            .Add(createPar("@pNotQualDetail", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NotQualDetail"
            .Add(createPar("@pFormaleQualifikationen", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "FormaleQualifikationen"
            .Add(createPar("@pLohnGehalt", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LohnGehalt"
            .Add(createPar("@pArbeitsmittel", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Arbeitsmittel"
            .Add(createPar("@pBemerkungDatenerhebung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungDatenerhebung"
            ' The key returned by the procedure is written into the AID column of the row.
            .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).SourceColumn = "AID"
        End With

        'Profil
        bind_ROW_Profil_to_Proc(pc)

        'Basisklasse
        bind_ROW_Base_to_Proc(pc)

    End Sub

    ''' <summary>
    ''' A Faehigkeit row refers to a Klient through KID as a plain input, followed by the shorter
    ''' profile set and the audit set.
    ''' </summary>
    Private Sub bind_ROW_Faehigkeit_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pKID", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "KID"
            .Add(createPar("@pAuftraggeber", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Auftraggeber"
            .Add(createPar("@pKostentraeger", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Kostentraeger"
            .Add(createPar("@pICD_Diagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "ICD_Diagnose"
            .Add(createPar("@pHauptdiagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Hauptdiagnose"
            .Add(createPar("@pDiagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Diagnose"
            .Add(createPar("@pUntersuchungsgrund", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Untersuchungsgrund"
            .Add(createPar("@pBemerkungDatenerhebung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungDatenerhebung"
            ' The key returned by the procedure is written into the FID column of the row.
            .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).SourceColumn = "FID"
        End With

        'Profil
        bind_ROW_Profil_to_Proc(pc)

        'Basisklasse
        bind_ROW_Base_to_Proc(pc)

    End Sub
    ''' <summary>
    ''' Vergleich rows store both compared profiles through paired L and R parameters: profile ID,
    ''' display text, licence, Stand, profile type, editor and change date. They also store the
    ''' anzHM and anzDM counts with their Ueber and Unter variants.
    ''' </summary>
    Private Sub bind_ROW_Vergleich_to_Proc(ByVal pc As SqlParameterCollection)

        With pc
            .Add(createPar("@pLProfil", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "LProfil"
            .Add(createPar("@pRProfil", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "RProfil"
            .Add(createPar("@pProfilvergleichTyp", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "profilVergleichTyp"
            .Add(createPar("@pLAnzeige", SqlDbType.VarChar, 4000, False, ParameterDirection.Input)).SourceColumn = "LAnzeige"
            .Add(createPar("@pRAnzeige", SqlDbType.VarChar, 4000, False, ParameterDirection.Input)).SourceColumn = "RAnzeige"
            .Add(createPar("@panzHM", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzHM"
            .Add(createPar("@panzHMUeber", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzHMUeber"
            .Add(createPar("@panzHMUnter", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzHMUnter"
            .Add(createPar("@panzDM", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzDM"
            .Add(createPar("@panzDMUeber", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzDMUeber"
            .Add(createPar("@panzDMUnter", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "anzDMUnter"
            .Add(createPar("@pLLizenz", SqlDbType.VarChar, 12, False, ParameterDirection.Input)).SourceColumn = "LLizenz"
            .Add(createPar("@pRLizenz", SqlDbType.VarChar, 12, False, ParameterDirection.Input)).SourceColumn = "RLizenz"
            .Add(createPar("@pLStand", False, ParameterDirection.Input)).SourceColumn = "LStand"
            .Add(createPar("@pRStand", False, ParameterDirection.Input)).SourceColumn = "RStand"
            .Add(createPar("@pLProfilTyp", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "LProfilTyp"
            .Add(createPar("@pRProfilTyp", SqlDbType.Int, False, ParameterDirection.Input)).SourceColumn = "RProfilTyp"
            .Add(createPar("@pLBearbeiter", SqlDbType.VarChar, 125, False, ParameterDirection.Input)).SourceColumn = "LBearbeiter"
            .Add(createPar("@pRBearbeiter", SqlDbType.VarChar, 125, False, ParameterDirection.Input)).SourceColumn = "RBearbeiter"
            .Add(createPar("@pLGeaendertAm", True, ParameterDirection.Input)).SourceColumn = "LGeaendertAm"
            .Add(createPar("@pRGeaendertAm", True, ParameterDirection.Input)).SourceColumn = "RGeaendertAm"
            ' The key returned by the procedure is written into the VID column. Every other
            ' Vergleich field is input only and is not refreshed after the insert.
            .Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).SourceColumn = "VID"
        End With

        'Profil
        bind_ROW_Profil_to_Proc(pc)

        'Basisklasse
        bind_ROW_Base_to_Proc(pc)

    End Sub
#End Region

End Class
End Namespace
