Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

Namespace Datenbank
    Partial Public Class clsDBAdapterOracle8
        Inherits clsDbAdapter



        '***************************************************
        'importTabelleXMWerte
        '***************************************************
        Protected Overrides Sub importTabelleXMWerte(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)
            Dim WerteTable As DataTable

            ' The table name depends on typ, so the same routine imports the value rows of three
            ' object kinds; getXMWerteTabelleFromTyp decides which DataSet table is read.
            Dim TabellenName As String = Me.getXMWerteTabelleFromTyp(typ)

            ' die Tabelle nur verarbeiten, wenn sie auch im Dataset vorhanden ist.

            If Not Me.GibtEsTabelle(ds, TabellenName) Then
                ' Leaving here happens before the Try block, so no transaction is started and the
                ' Finally branch with Me.dispose() is not reached for a DataSet without this
                ' table.
                Exit Sub
            End If

            ' Only this one table is written; the rows reach the database through the parameter
            ' bindings set up below, not through an explicit loop.
            WerteTable = ds.Tables(TabellenName)

            Try
                ' The transaction is opened first so that every row inserted by Da.Update below is
                ' committed together in one step or rolled back together.
                startTransaction()

                Dim cmd As OracleCommand
                Dim Da As New OracleDataAdapter

                cmd = Me.getProcedure()

                ' The command must be enlisted in the open transaction, because ADO.NET does not
                ' let a command run on a connection that has a pending local transaction unless
                ' the command's Transaction is set to it.
                cmd.Transaction = Trans

                ' Each case selects a different stored procedure of PKG_save_Object and then binds
                ' the same column set through bind_ROW_XMWerte_to_Proc, which adds three extra
                ' parameters only for the comparison type.
                Select Case typ
                    Case meltenorObjektTyp.meltenorOTAnforderung
                        cmd.CommandText = "PKG_save_Object.PROC_save_AMWerte"
                        Me.bind_ROW_XMWerte_to_Proc(cmd.Parameters, typ)
                    Case meltenorObjektTyp.meltenorOTFaehigkeit
                        cmd.CommandText = "PKG_save_Object.PROC_save_FMWerte"
                        Me.bind_ROW_XMWerte_to_Proc(cmd.Parameters, typ)
                    Case meltenorObjektTyp.meltenorOTVergleich
                        cmd.CommandText = "PKG_save_Object.PROC_save_VMWerte"
                        Me.bind_ROW_XMWerte_to_Proc(cmd.Parameters, typ)
                End Select

                ' Only the InsertCommand is assigned, so Da.Update sends rows through this
                ' procedure according to their row state; every parameter takes its value from the
                ' row column named in its SourceColumn.
                Da.InsertCommand = cmd
                ' Preparing once lets the same command be executed repeatedly, once for each row
                ' that Update sends to the procedure.
                Da.InsertCommand.Prepare()

                ' Update walks WerteTable row by row and calls the prepared procedure for each row
                ' it has to insert, filling pMID, pWERT and the other parameters from that row.
                Da.Update(WerteTable)
                ' The commit is reached only when every row has been written; a failure in any row
                ' jumps to the Catch branch instead.
                Trans.Commit()

            Catch exp As Exception
                ' Rolling back discards the rows already inserted in this call, so a partly failed
                ' import leaves none of its rows in the database before the exception is passed on
                ' to the caller.
                Trans.Rollback()
                Throw exp
            Finally
                ' Runs after both commit and rollback, so the cleanup in Me.dispose() happens
                ' whether the import succeeded or failed.
                Me.dispose()
            End Try

        End Sub


        '***************************************************
        'bind_ROW_XMWerte_to_Proc
        '***************************************************
        Public Sub bind_ROW_XMWerte_to_Proc(ByVal pc As OracleParameterCollection, ByVal typ As meltenorObjektTyp)
            ' The name of the owning object's key column comes from getIDFormTyp and is used twice
            ' below, as the parameter name with a leading p and as the source column.
            Dim sIDFeld As String = getIDFormTyp(typ)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' Each Add returns the parameter just added, so SourceColumn can be set in the
                ' same statement; this mapping is what lets DataAdapter.Update copy a row's column
                ' value into the parameter.
                .Add(createPar("pMID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "MID"
                .Add(createPar("pBMODUS", OracleType.VarChar, 3, True, ParameterDirection.Input)).SourceColumn = "BModus"
                .Add(createPar("pWERT", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Wert"
                .Add(createPar("pTEXTWERT", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "textwert"
                .Add(createPar("pBEMERKUNG", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
                ' Example: if getIDFormTyp returned "AID", this adds a parameter named pAID that
                ' takes its value from the row's AID column.
                .Add(createPar("p" & sIDFeld, OracleType.Number, False, ParameterDirection.Input)).SourceColumn = sIDFeld

                ' Only comparison values carry left and right values and a separate remark, so
                ' these three parameters exist only when the PROC_save_VMWerte procedure is used.
                If typ = meltenorObjektTyp.meltenorOTVergleich Then
                    .Add(createPar("pLWert", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LWert"
                    .Add(createPar("pRWert", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "RWert"
                    .Add(createPar("pBEMERKUNGPV", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungPV"
                End If

            End With
        End Sub


        '***************************************************
        'bind_ROW_Base_to_Proc
        '***************************************************
        Private Sub bind_ROW_Base_to_Proc(ByVal pc As OracleParameterCollection)
            ' Appended last by every bind_ROW_*_to_Proc method for objects, so the creation and
            ' change fields are bound the same way for companies, clients, requirements, abilities
            ' and comparisons.
            With pc
                ' InputOutput direction means the procedure receives the current value and can
                ' return a new one, which DataAdapter.Update can write back into the erstelltvon
                ' column of the row.
                .Add(createPar("pERSTELLTVON", OracleType.VarChar, 125, False, ParameterDirection.InputOutput)).SourceColumn = "erstelltvon"
                ' This createPar overload takes no OracleType or size; it is used here, as for
                ' Stand, Geburtsdatum and the L/R GeaendertAm fields, for the timestamp-like
                ' columns.
                .Add(createPar("pERSTELLTAM", False, ParameterDirection.InputOutput)).SourceColumn = "erstelltam"
                ' Unlike the creation fields, the change fields are passed True for the Boolean
                ' flag of createPar, the same flag the other methods pass for optional text and
                ' number columns.
                .Add(createPar("pGEAENDERTVON", OracleType.VarChar, 125, True, ParameterDirection.InputOutput)).SourceColumn = "geaendertvon"
                .Add(createPar("pGEAENDERTAM", True, ParameterDirection.InputOutput)).SourceColumn = "geaendertam"
            End With

        End Sub
        '***************************************************
        'bind_ROW_Profilbesitzer_to_Proc
        '***************************************************
        Private Sub bind_ROW_Profilbesitzer_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' Address and contact fields shared by the two profile owner kinds, companies and
                ' clients; both bind_ROW_Firma_to_Proc and bind_ROW_Klient_to_Proc append this set
                ' after their own parameters.
                .Add(createPar("pSTRASSE", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Strasse"
                .Add(createPar("pNPLZ", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NPlz"
                .Add(createPar("pPLZ", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "PLZ"
                .Add(createPar("pORT", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Ort"
                .Add(createPar("pTELEFON", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Telefon"
                ' The licence value is limited to 12 characters, the same size used for LLizenz
                ' and RLizenz in the comparison binding.
                .Add(createPar("pLizenzMELTENOR", OracleType.VarChar, 12, True, ParameterDirection.Input)).SourceColumn = "LizenzMELTENOR"
                .Add(createPar("pBemerkung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
                ' pSTAND, pLizenzMELTENOR and pBemerkung are also added by
                ' bind_ROW_Profil_to_Proc, so a command must receive only one of the two methods
                ' or these names would appear twice.
                .Add(createPar("pSTAND", False, ParameterDirection.Input)).SourceColumn = "Stand"
            End With
        End Sub


        '***************************************************
        'bind_ROW_Profil_to_Proc
        '***************************************************
        Private Sub bind_ROW_Profil_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' The smaller counterpart of bind_ROW_Profilbesitzer_to_Proc for requirement,
                ' ability and comparison profiles: it binds only licence, remark and Stand,
                ' without address or phone fields.
                .Add(createPar("pLizenzMELTENOR", OracleType.VarChar, 12, True, ParameterDirection.Input)).SourceColumn = "LizenzMELTENOR"
                .Add(createPar("pBemerkung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Bemerkung"
                .Add(createPar("pSTAND", False, ParameterDirection.Input)).SourceColumn = "Stand"
            End With
        End Sub

        '***************************************************
        'bind_ROW_Firma_to_Proc
        '***************************************************
        Private Sub bind_ROW_Firma_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.

            pc.Add(createPar("pFirmaAbteilung", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "FirmaAbteilung"
            ' The company fields are added directly to pc rather than inside a With block; the
            ' result is the same parameter collection that the two calls at the end extend.
            pc.Add(createPar("pBRANCHE", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Branche"
            pc.Add(createPar("pBRANCHEDETAIL", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "BrancheDetail"
            pc.Add(createPar("pBETRIEBSGROESSE", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Betriebsgroesse"
            ' pRID is the company's key and is InputOutput, so the procedure gets the FIID of the
            ' row and can return a key that Update writes back into the FIID column.
            pc.Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).SourceColumn = "FIID"
            ' Order of binding for a company: own fields with pRID, then address fields, then
            ' creation and change fields.
            Me.bind_ROW_Profilbesitzer_to_Proc(pc)
            Me.bind_ROW_Base_to_Proc(pc)

        End Sub

        '***************************************************
        'bind_ROW_Klient_to_Proc
        '***************************************************
        Private Sub bind_ROW_Klient_to_Proc(ByVal pc As OracleParameterCollection)
            With pc
                ' The salutation is limited to 10 characters, while most other text fields of the
                ' client are bound with size 250 or 4000.
                .Add(createPar("pANREDE", OracleType.VarChar, 10, False, ParameterDirection.Input)).SourceColumn = "Anrede"
                .Add(createPar("pTITEL", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Titel"
                .Add(createPar("pZUNAME", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Zuname"
                .Add(createPar("pVORNAME", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Vorname"
                .Add(createPar("pGEBURTSDATUM", False, ParameterDirection.Input)).SourceColumn = "Geburtsdatum"
                ' Disability degree, the severely disabled flag, number of children, status and
                ' incapacity are bound as numbers and passed True for the Boolean flag of
                ' createPar.
                .Add(createPar("pGDB_BEHINDERUNG", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "GDB_Behinderung"
                .Add(createPar("pSCHWERBEHINDERT", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Schwerbehindert"
                .Add(createPar("pFAMILIENSTAND", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Familienstand"
                .Add(createPar("pANZAHLKINDER", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "AnzahlKinder"
                .Add(createPar("pTAETIGKEIT", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Taetigkeit"
                .Add(createPar("pSTATUS", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Status"
                .Add(createPar("pARBEITSUNFAEHIG", OracleType.Number, True, ParameterDirection.Input)).SourceColumn = "Arbeitsunfaehig"
                .Add(createPar("pARZT", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arzt"
                .Add(createPar("pICD_DIAGNOSE", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "ICD_Diagnose"
                .Add(createPar("pHAUPTDIAGNOSE", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Hauptdiagnose"
                .Add(createPar("pDIAGNOSE", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Diagnose"
                .Add(createPar("pREHAMASSNAHMEN", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "RehaMassnahmen"
                .Add(createPar("pBERUFSANAMNESE", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Berufsanamnese"
                ' For clients the shared return parameter pRID is mapped to the KID column, the
                ' same pattern as FIID for companies.
                .Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).SourceColumn = "KID"
            End With

            ' Clients reuse the address binding of companies, so both procedures receive pSTRASSE,
            ' pPLZ, pORT and the other owner fields under identical names.
            Me.bind_ROW_Profilbesitzer_to_Proc(pc)
            Me.bind_ROW_Base_to_Proc(pc)

        End Sub

        '***************************************************
        'bind_ROW_Anforderung_to_Proc
        '***************************************************
        Private Sub bind_ROW_Anforderung_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' pFIID links the requirement to a company and is input only, unlike pRID below,
                ' which carries the requirement's own key AID.
                .Add(createPar("pFIID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "FIID"
                .Add(createPar("pFirmaAbteilung", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "FirmaAbteilung"
                .Add(createPar("pBranche", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Branche"
                .Add(createPar("pBrancheDetail", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "BrancheDetail"
                .Add(createPar("pBetriebsgroesse", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Betriebsgroesse"
                .Add(createPar("pAnsprechpartner", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Ansprechpartner"
                ' The requirement binds its own pTelefon; because it then appends
                ' bind_ROW_Profil_to_Proc and not the owner binding, this name is added only once.
                .Add(createPar("pTelefon", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Telefon"
                .Add(createPar("pTaetigkeit", OracleType.VarChar, 250, False, ParameterDirection.Input)).SourceColumn = "Taetigkeit"
                .Add(createPar("pBeruf", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Beruf"
                .Add(createPar("pFachrichtung", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Fachrichtung"
                .Add(createPar("pArbeitsaufgabe", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsaufgabe"
                .Add(createPar("pArbeitsorte", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsorte"
                .Add(createPar("pArbeitsmarkt", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Arbeitsmarkt"
                .Add(createPar("pEinzelneAufgaben", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "EinzelneAufgaben"
                .Add(createPar("pNotwendigeQualifikationen", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NotwendigeQualifikationen"
                .Add(createPar("pNotQualDetail", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "NotQualDetail"
                .Add(createPar("pFormaleQualifikationen", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "FormaleQualifikationen"
                .Add(createPar("pLohnGehalt", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "LohnGehalt"
                .Add(createPar("pArbeitsmittel", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Arbeitsmittel"
                .Add(createPar("pBemerkungDatenerhebung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungDatenerhebung"
                ' pRID is mapped to AID here; across the binding methods the same parameter name
                ' pRID always carries the key of the object being saved.
                .Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).SourceColumn = "AID"
            End With
            ' Requirements, abilities and comparisons all finish with the profile binding and then
            ' the base binding, in that order.
            Me.bind_ROW_Profil_to_Proc(pc)
            Me.bind_ROW_Base_to_Proc(pc)

        End Sub
        '***************************************************
        'bind_ROW_Faehigkeit_to_Proc
        '***************************************************
        Private Sub bind_ROW_Faehigkeit_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' pKID links the ability profile to a client, in the same way as pFIID links a
                ' requirement to a company.
                .Add(createPar("pKID", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "KID"
                .Add(createPar("pAuftraggeber", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Auftraggeber"
                .Add(createPar("pKostentraeger", OracleType.VarChar, 250, True, ParameterDirection.Input)).SourceColumn = "Kostentraeger"
                ' For abilities ICD_Diagnose is bound with size 4000, whereas the client binding
                ' uses 250 for the column of the same name.
                .Add(createPar("pICD_Diagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "ICD_Diagnose"
                .Add(createPar("pHauptdiagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Hauptdiagnose"
                .Add(createPar("pDiagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Diagnose"
                .Add(createPar("pUntersuchungsgrund", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "Untersuchungsgrund"
                .Add(createPar("pBemerkungDatenerhebung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).SourceColumn = "BemerkungDatenerhebung"
                ' The ability's own key is taken from and returned into the FID column.
                .Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).SourceColumn = "FID"
            End With
            Me.bind_ROW_Profil_to_Proc(pc)
            Me.bind_ROW_Base_to_Proc(pc)

        End Sub

        '***************************************************
        'bind_ROW_Vergleich_to_Proc
        '***************************************************
        Private Sub bind_ROW_Vergleich_to_Proc(ByVal pc As OracleParameterCollection)
            ' Bindung der Parameter zu Feldern im dataset aufbauen.
            With pc
                ' A comparison refers to two profiles, left and right, so most of the following
                ' fields come in L/R pairs describing each side.
                .Add(createPar("pLProfil", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "LProfil"
                .Add(createPar("pRProfil", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "RProfil"
                .Add(createPar("pProfilvergleichTyp", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "profilVergleichTyp"
                .Add(createPar("pLAnzeige", OracleType.VarChar, 4000, False, ParameterDirection.Input)).SourceColumn = "LAnzeige"
                .Add(createPar("pRAnzeige", OracleType.VarChar, 4000, False, ParameterDirection.Input)).SourceColumn = "RAnzeige"
                ' The six anz counters are number inputs, one total with over and under counts for
                ' the HM group and the DM group of characteristics.
                .Add(createPar("panzHM", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzHM"
                .Add(createPar("panzHMUeber", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzHMUeber"
                .Add(createPar("panzHMUnter", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzHMUnter"
                .Add(createPar("panzDM", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzDM"
                .Add(createPar("panzDMUeber", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzDMUeber"
                .Add(createPar("panzDMUnter", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "anzDMUnter"
                .Add(createPar("pLLizenz", OracleType.VarChar, 12, False, ParameterDirection.Input)).SourceColumn = "LLizenz"
                .Add(createPar("pRLizenz", OracleType.VarChar, 12, False, ParameterDirection.Input)).SourceColumn = "RLizenz"
                ' The Stand values of both compared profiles are bound with the overload without
                ' an OracleType, like the other timestamp-like columns.
                .Add(createPar("pLStand", False, ParameterDirection.Input)).SourceColumn = "LStand"
                .Add(createPar("pRStand", False, ParameterDirection.Input)).SourceColumn = "RStand"
                .Add(createPar("pLProfilTyp", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "LProfilTyp"
                .Add(createPar("pRProfilTyp", OracleType.Number, False, ParameterDirection.Input)).SourceColumn = "RProfilTyp"
                .Add(createPar("pLBearbeiter", OracleType.VarChar, 125, False, ParameterDirection.Input)).SourceColumn = "LBearbeiter"
                .Add(createPar("pRBearbeiter", OracleType.VarChar, 125, False, ParameterDirection.Input)).SourceColumn = "RBearbeiter"
                ' The change dates of both sides are passed True for the Boolean flag of
                ' createPar, while LStand and RStand are passed False.
                .Add(createPar("pLGeaendertAm", True, ParameterDirection.Input)).SourceColumn = "LGeaendertAm"
                .Add(createPar("pRGeaendertAm", True, ParameterDirection.Input)).SourceColumn = "RGeaendertAm"
                ' The comparison key VID is the InputOutput return column for this procedure.
                .Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).SourceColumn = "VID"
            End With
            ' The comparison's own licence, remark and Stand come from the profile binding,
            ' separate from LLizenz, RLizenz, LStand and RStand above.
            Me.bind_ROW_Profil_to_Proc(pc)
            Me.bind_ROW_Base_to_Proc(pc)

        End Sub

        ''' <summary>
        ''' Builds a SELECT over one of two company views, restricted to the current user's BID and
        ''' optionally to given FIIDs and an extra condition; each returned row becomes a clsFirma
        ''' with its requirement count, collected in a clsLFirmen keyed by FIID.
        ''' </summary>
        Public Overrides Function getLFirmen(ByVal Recht As ObjektRecht, ByVal FIIDs As System.Array, ByVal WhereClause As String) As clsLFirmen
            Dim Da As OracleDataAdapter
            Dim DT As New DataTable
            Dim SQLString As String
            Dim FIIDstring As String
            Dim cmdZaehleAnforderungen As OracleCommand
            Dim Firma As clsFirma
            Dim R As DataRow
            Dim parFIID, parRetCount As OracleParameter
            Dim strFIIDString() As String
            ' Collects the bind parameters created for the FIID filter so they can be attached to
            ' the select command once it exists.
            Dim FIIDParameter As New ArrayList
            Dim parFIIDWert As OracleParameter
            Dim i As Integer

            Try
                ' The right level decides the view: orBESITZER reads FirmenVOwner, every other
                ' value reads FirmenVSel, both filtered by the user's BID.
                If Recht = ObjektRecht.orBESITZER Then
                    SQLString = "SELECT * FROM meltenor.FirmenVOwner Fi WHERE BID=" & Benutzer.BID
                Else
                    SQLString = "SELECT * FROM meltenor.FirmenVSel Fi WHERE BID=" & Benutzer.BID
                End If

                'Where-Clausel zusammenfassen
                If Not IsNothing(FIIDs) Then
                    ' GetUpperBound(0) is the last index, so 0 means exactly one id and 1 or more
                    ' means several; an empty array has upper bound -1 and matches neither case.
                    Select Case FIIDs.GetUpperBound(0)
                        Case 0
                            parFIIDWert = New OracleParameter("pFIIDW0", OracleType.Number)
                            parFIIDWert.Value = CDec(FIIDs.GetValue(0))
                            FIIDParameter.Add(parFIIDWert)
                            ' A single id is compared with = instead of an IN list, using the bind
                            ' variable pFIIDW0 created just above.
                            FIIDstring = " AND fi.FIID=:pFIIDW0"
                        Case Is > 0
                            ' The array of placeholder names has one slot per id, indices 0 to the
                            ' upper bound.
                            ReDim strFIIDString(FIIDs.GetUpperBound(0))
                            For i = 0 To FIIDs.GetUpperBound(0)
                                parFIIDWert = New OracleParameter("pFIIDW" & i.ToString(), OracleType.Number)
                                parFIIDWert.Value = CDec(FIIDs.GetValue(i))
                                FIIDParameter.Add(parFIIDWert)
                                ' Each id gets its own named bind variable, so the values are
                                ' never written into the SQL text.
                                strFIIDString(i) = ":pFIIDW" & i.ToString()
                            Next
                            ' Example: three ids give upper bound 2 and the clause " AND fi.FIID
                            ' in(:pFIIDW0,:pFIIDW1,:pFIIDW2)", matched by three parameters in
                            ' FIIDParameter.
                            FIIDstring = " AND fi.FIID in(" & Join(strFIIDString, ",") & ")"
                    End Select
                Else
                    ' Without any id list the filter is FIID > 0, so every company with a positive
                    ' key is a candidate.
                    FIIDstring = " AND fi.FIID > 0 "
                End If

                'SQL-String um die Where-Clausel erweitern
                If FIIDstring <> "" Then
                    SQLString = SQLString & FIIDstring
                End If

                If WhereClause <> "" Then
                    ' The caller's condition is appended after AND as it is given; an empty string
                    ' adds nothing.
                    SQLString = String.Concat(SQLString, " AND ", WhereClause)
                End If

                Dim LFirmen As New clsLFirmen

                Da = New OracleDataAdapter
                Da.SelectCommand = New OracleCommand(SQLString, Me.Conn)
                ' The parameters are added in the order they were created, matching the pFIIDW0,
                ' pFIIDW1 sequence in the SQL text.
                For Each parFIIDWert In FIIDParameter
                    Da.SelectCommand.Parameters.Add(parFIIDWert)
                Next
                Da.Fill(DT)

                ' The size limit applies only to an unfiltered call: FIIDs is Nothing and no
                ' WhereClause; an empty array or any extra condition skips this check.
                If IsNothing(FIIDs) And WhereClause = "" Then
                    ' Example: if LieferungGrenze were 500 and 501 rows came back, the method
                    ' returns an empty list with Ueberfuellt set and builds no clsFirma objects.
                    If DT.Rows.Count > Me.LieferungGrenze Then
                        LFirmen.Ueberfuellt = True
                        Return LFirmen
                    End If
                End If

                ' A stored function counts the requirements of one company; the command is built
                ' once and executed again for every row below.
                cmdZaehleAnforderungen = New OracleCommand("PKG_Listen.AnzahlAnforderungen", Me.Conn)

                cmdZaehleAnforderungen.CommandType = CommandType.StoredProcedure
                parFIID = New OracleParameter("pFIID", OracleType.Number)
                parRetCount = New OracleParameter("Ret", OracleType.Number)
                ' The function's result arrives through a ReturnValue parameter, read back after
                ' each execution by the name Ret.
                parRetCount.Direction = ParameterDirection.ReturnValue

                parFIID.Direction = ParameterDirection.Input
                cmdZaehleAnforderungen.Parameters.Add(parFIID)
                cmdZaehleAnforderungen.Parameters.Add(parRetCount)

                ' Prepared once before the loop because only the value of pFIID changes between
                ' executions.
                cmdZaehleAnforderungen.Prepare()

                ' Each row costs one extra database call for the requirement count, so the number
                ' of calls grows with the number of companies returned.
                For Each R In DT.Rows
                    Firma = New clsFirma(Me.Benutzer)
                    ' The object stays in state osLoad while its properties are filled and is
                    ' switched to osNotModified only after the last assignment.
                    Firma.State = clsBaseDbObject.ObjectState.osLoad
                    With R
                        ' FIID is read without a fallback, so the view must always deliver a value
                        ' here; text columns go through clsConverter.nz with "" as the second
                        ' argument.
                        Firma.FIID = CInt(.Item("FIID"))
                        Firma.FirmaAbteilung = CStr(clsConverter.nz(.Item("FirmaAbteilung"), ""))
                        Firma.Strasse = CStr(clsConverter.nz(.Item("Strasse"), ""))
                        Firma.NPlz = CStr(clsConverter.nz(.Item("NPlz"), ""))
                        Firma.PLZ = CStr(clsConverter.nz(.Item("Plz"), ""))
                        Firma.Ort = CStr(clsConverter.nz(.Item("Ort"), ""))
                        Firma.Telefon = CStr(clsConverter.nz(.Item("Telefon"), ""))
                        Firma.Branche = CStr(clsConverter.nz(.Item("Branche"), ""))
                        Firma.BrancheDetail = CStr(clsConverter.nz(.Item("BrancheDetail"), ""))
                        Firma.Betriebsgroesse = CStr(clsConverter.nz(.Item("Betriebsgroesse"), ""))
                        Firma.Bemerkung = CStr(clsConverter.nz(.Item("Bemerkung"), ""))
                        Firma.ErstelltVon = CStr(clsConverter.nz(.Item("ErstelltVon"), ""))
                        ' The date columns are passed to clsConverter.nz without a fallback
                        ' argument and then converted with CDate.
                        Firma.ErstelltAm = CDate(clsConverter.nz(.Item("ErstelltAm")))
                        Firma.Stand = CDate(clsConverter.nz(.Item("Stand")))
                        ' The rights value is read as an integer from the Recht column and cast to
                        ' the ObjektRecht enumeration.
                        Firma.Rechte = CType(CInt(.Item("Recht")), ObjektRecht)

                        ' The company's key is set into the prepared counting command just before
                        ' it runs, so each execution counts for the current row.
                        cmdZaehleAnforderungen.Parameters("pFIID").Value = Firma.FIID
                        cmdZaehleAnforderungen.ExecuteNonQuery()
                        ' The returned count is converted with CInt and stored on the company
                        ' object.
                        Firma.AnzAnforderungen = CInt(cmdZaehleAnforderungen.Parameters("Ret").Value)

                        Firma.LizenzMELTENOR = CStr(clsConverter.nz(.Item("LizenzMELTENOR"), ""))
                        Firma.GeaendertVon = CStr(clsConverter.nz(.Item("GeaendertVon"), ""))
                        Firma.GeaendertAm = CDate(clsConverter.nz(.Item("GeaendertAm")))
                        Firma.State = clsBaseDbObject.ObjectState.osNotModified
                    End With

                    ' The company is stored under its FIID, the same key used in the filter above.
                    LFirmen.add(Firma.FIID, Firma)
                Next

                Return LFirmen

            Finally
                ' Me.dispose() runs on every exit from the Try block, including the early return
                ' of an overfilled list and any exception from Fill or the counting calls, which
                ' is passed on unchanged since there is no Catch.
                Me.dispose()
            End Try

        End Function

    End Class
End Namespace
