' Saves company and client profile owners and requirement, capability and comparison profiles
' through SQL Server stored procedures. Each transfer…ToRow method fills a SqlParameterCollection:
' first the shared base fields, then the fields common to owners or profiles, then the fields of
' the concrete kind chosen by Typ. The save methods pick the procedure by Typ and stamp licence,
' editor and time where the rule allows. They then fill the parameters, execute, and read the ID
' and audit fields back from the same parameters. save_Profil also writes the profile's values
' through save_XMWerte inside one transaction, committing only after both steps succeed.
Imports nornetia.Hilfsklassen.clsConverter
Imports System.Data.SqlClient
Imports nornetia.Profile
Imports nornetia.Profile.clsProfil
Imports nornetia.Hilfsklassen
Imports nornetia.Merkmale
Imports nornetia.Eigenschaften

Namespace Datenbank
Partial Public Class clsDBAdapterSQL2000
    Inherits clsDbAdapter

#Region "[Private] Save_Profil "
    ''' <summary>
    ''' Builds the parameters for PROC_save_Firma or PROC_save_Klient. The base fields come first,
    ''' then address, licence, remark and the Stand date, then the subtype block. A Typ other than
    ''' company or client adds no subtype parameters.
    ''' </summary>
    Protected Sub transferProfilBesitzerToRow(ByVal pc As SqlParameterCollection, ByVal ProfilBesitzer As clsProfilBesitzer)
        Me.transferBaseDBObjectToRow(pc, ProfilBesitzer)
        With pc
            .Add(createPar("@pSTRASSE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Strasse)
            .Add(createPar("@pNPLZ", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.NPlz)
            .Add(createPar("@pPLZ", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.PLZ)
            .Add(createPar("@pORT", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Ort)
            .Add(createPar("@pTELEFON", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Telefon)
            .Add(createPar("@pLizenzMELTENOR", SqlDbType.VarChar, 12, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.LizenzMELTENOR)
            .Add(createPar("@pBemerkung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Bemerkung)
            .Add(createPar("@pSTAND", SqlDbType.SmallDateTime, False, ParameterDirection.Input)).Value = getDBDate(ProfilBesitzer.Stand)
        End With
        ' The owner is handed to a method typed for clsFirma or clsKlient, which is a run-time
        ' cast, so an owner whose Typ says company must really be a clsFirma object, and likewise
        ' for clients.
        Select Case ProfilBesitzer.Typ
            Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                Me.transferFirmaToRow(pc, ProfilBesitzer)
            Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                Me.transferKlientToRow(pc, ProfilBesitzer)
        End Select
    End Sub
    ''' <summary>
    ''' Profiles share only licence, remark and Stand at this level; everything else comes from the
    ''' kind-specific method. A profile of any other Typ gets just these common parameters.
    ''' </summary>
    Protected Sub transferProfilToRow(ByVal pc As SqlParameterCollection, ByVal Profil As clsProfil)
        Me.transferBaseDBObjectToRow(pc, Profil)
        With pc
            .Add(createPar("@pLizenzMELTENOR", SqlDbType.VarChar, 12, True, ParameterDirection.Input)).Value = getDBstring(Profil.LizenzMELTENOR)
            .Add(createPar("@pBemerkung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(Profil.Bemerkung)
            .Add(createPar("@pSTAND", SqlDbType.SmallDateTime, False, ParameterDirection.Input)).Value = getDBDate(Profil.Stand)
        End With
        ' As with owners, Profil is cast at run time to clsAnforderung, clsFaehigkeit or
        ' clsVergleich, so Typ must match the object's actual class.
        Select Case Profil.Typ
            Case clsProfil.ProfilTyp.ptAnforderung
                Me.transferAnforderungToRow(pc, Profil)
            Case clsProfil.ProfilTyp.ptFaehigkeit
                Me.transferFaehigkeitToRow(pc, Profil)
            Case ProfilTyp.ptVergleich
                Me.transferVergleichToRow(pc, Profil)
        End Select
    End Sub
    ''' <summary>
    ''' Adds the four company columns. Here it is reached only through transferProfilBesitzerToRow,
    ''' after the owner-level parameters are already in the collection.
    ''' </summary>
    Protected Sub transferFirmaToRow(ByVal pc As SqlParameterCollection, ByVal firma As clsFirma)
        With pc
            .Add(createPar("@pFirmaAbteilung", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.FirmaAbteilung)
            .Add(createPar("@pBRANCHE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.Branche)
            .Add(createPar("@pBRANCHEDETAIL", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(firma.BrancheDetail)
            .Add(createPar("@pBETRIEBSGROESSE", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.Betriebsgroesse)
        End With
    End Sub
    ''' <summary>
    ''' Adds the client's personal, family, work and medical fields. Text goes through getDBstring,
    ''' integers through getDBNumber and the birth date through getDBDate, each with the declared
    ''' column size.
    ''' </summary>
    Protected Sub transferKlientToRow(ByVal pc As SqlParameterCollection, ByVal klient As clsKlient)
        With pc
            .Add(createPar("@pANREDE", SqlDbType.VarChar, 10, False, ParameterDirection.Input)).Value = getDBstring(klient.Anrede)
            .Add(createPar("@pTITEL", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Titel)
            .Add(createPar("@pZUNAME", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(klient.Zuname)
            .Add(createPar("@pVORNAME", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(klient.Vorname)
            .Add(createPar("@pGEBURTSDATUM", SqlDbType.SmallDateTime, False, ParameterDirection.Input)).Value = getDBDate(klient.Geburtsdatum)
            .Add(createPar("@pGDB_BEHINDERUNG", SqlDbType.Int, True, ParameterDirection.Input)).Value = getDBNumber(klient.GDB_Behinderung)
            .Add(createPar("@pSCHWERBEHINDERT", SqlDbType.Int, True, ParameterDirection.Input)).Value = getDBNumber(klient.Schwerbehindert)
            .Add(createPar("@pFAMILIENSTAND", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Familienstand)
            .Add(createPar("@pANZAHLKINDER", SqlDbType.Int, True, ParameterDirection.Input)).Value = getDBNumber(klient.AnzahlKinder)
            .Add(createPar("@pTAETIGKEIT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Taetigkeit)
            .Add(createPar("@pSTATUS", SqlDbType.Int, True, ParameterDirection.Input)).Value = getDBNumber(klient.Status)
            .Add(createPar("@pARBEITSUNFAEHIG", SqlDbType.Int, True, ParameterDirection.Input)).Value = getDBNumber(klient.Arbeitsunfaehig)
            .Add(createPar("@pARZT", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Arzt)
            .Add(createPar("@pICD_DIAGNOSE", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.ICD_Diagnose)
            .Add(createPar("@pHAUPTDIAGNOSE", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.Hauptdiagnose)
            .Add(createPar("@pDIAGNOSE", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.Diagnose)
            .Add(createPar("@pREHAMASSNAHMEN", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.RehaMassnahmen)
            .Add(createPar("@pBERUFSANAMNESE", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Berufsanamnese)
        End With
    End Sub
    Protected Sub transferAnforderungToRow(ByVal pc As SqlParameterCollection, ByVal anforderung As clsAnforderung)
        With pc
            .Add(createPar("@pFIID", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(anforderung.BesitzerId)
            .Add(createPar("@pFirmaAbteilung", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.FirmaAbteilung)
            .Add(createPar("@pBranche", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Branche)
            .Add(createPar("@pBrancheDetail", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.BrancheDetail)
            .Add(createPar("@pBetriebsgroesse", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Betriebsgroesse)
            .Add(createPar("@pAnsprechpartner", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.Ansprechpartner)
            .Add(createPar("@pTelefon", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Telefon)
            .Add(createPar("@pTaetigkeit", SqlDbType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.Taetigkeit)
            .Add(createPar("@pBeruf", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Beruf)
            .Add(createPar("@pFachrichtung", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Fachrichtung)
            .Add(createPar("@pArbeitsaufgabe", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsaufgabe)
            .Add(createPar("@pArbeitsorte", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsorte)
            .Add(createPar("@pArbeitsmarkt", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsmarkt)
            .Add(createPar("@pEinzelneAufgaben", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.EinzelneAufgaben)
            .Add(createPar("@pNotwendigeQualifikationen", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.NotwendigeQualifikationen)
            .Add(createPar("@pNotQualDetail", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.NotQualDetail)
            .Add(createPar("@pFormaleQualifikationen", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.FormaleQualifikationen)
            .Add(createPar("@pLohnGehalt", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.LohnGehalt)
            .Add(createPar("@pArbeitsmittel", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsmittel)
            .Add(createPar("@pBemerkungDatenerhebung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.BemerkungDatenerhebung)
        End With
    End Sub
    Protected Sub transferFaehigkeitToRow(ByVal pc As SqlParameterCollection, ByVal faehigkeit As clsFaehigkeit)
        With pc
            .Add(createPar("@pKID", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(faehigkeit.BesitzerId)
            .Add(createPar("@pAuftraggeber", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Auftraggeber)
            .Add(createPar("@pKostentraeger", SqlDbType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Kostentraeger)
            .Add(createPar("@pICD_Diagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.ICD_Diagnose)
            .Add(createPar("@pHauptdiagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Hauptdiagnose)
            .Add(createPar("@pDiagnose", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Diagnose)
            .Add(createPar("@pUntersuchungsgrund", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Untersuchungsgrund)
            .Add(createPar("@pBemerkungDatenerhebung", SqlDbType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.BemerkungDatenerhebung)
        End With
    End Sub
    ''' <summary>
    ''' A comparison stores references to two profiles, LProfil and RProfil, plus a left and right
    ''' copy of each side's licence, Stand, type, editor and change date. It also stores counts from
    ''' the comparison, so the row still describes both sides if those profiles change later.
    ''' </summary>
    Protected Sub transferVergleichToRow(ByVal pc As SqlParameterCollection, ByVal Vergleich As clsVergleich)
        With pc
            ' The L… and R… parameters must be filled symmetrically; swapping one pair would
            ' attach the left profile's data to the right side.
            .Add(createPar("@pLProfil", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.LProfil)
            .Add(createPar("@pRProfil", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.RProfil)
            .Add(createPar("@pProfilvergleichTyp", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.profilVergleichTyp)
            .Add(createPar("@pLAnzeige", SqlDbType.VarChar, 4000, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LAnzeigeW)
            .Add(createPar("@pRAnzeige", SqlDbType.VarChar, 4000, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RAnzeigeW)
            .Add(createPar("@panzHM", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHM)
            .Add(createPar("@panzHMUeber", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHMUeber)
            .Add(createPar("@panzHMUnter", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHMUnter)
            .Add(createPar("@panzDM", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDM)
            .Add(createPar("@panzDMUeber", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDMUeber)
            .Add(createPar("@panzDMUnter", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDMUnter)
            .Add(createPar("@pLLizenz", SqlDbType.VarChar, 12, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LLizenz)
            .Add(createPar("@pRLizenz", SqlDbType.VarChar, 12, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RLizenz)
            .Add(createPar("@pLStand", SqlDbType.SmallDateTime, False, ParameterDirection.Input)).Value = getDBDate(Vergleich.LStand)
            .Add(createPar("@pRStand", SqlDbType.SmallDateTime, False, ParameterDirection.Input)).Value = getDBDate(Vergleich.RStand)
            .Add(createPar("@pLProfilTyp", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.LProfilTyp)
            .Add(createPar("@pRProfilTyp", SqlDbType.Int, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.RProfilTyp)
            .Add(createPar("@pLBearbeiter", SqlDbType.VarChar, 125, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LBearbeiter)
            .Add(createPar("@pRBearbeiter", SqlDbType.VarChar, 125, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RBearbeiter)
            .Add(createPar("@pLGeaendertAm", SqlDbType.SmallDateTime, True, ParameterDirection.Input)).Value = getDBDate(Vergleich.LGeaendertAm)
            .Add(createPar("@pRGeaendertAm", SqlDbType.SmallDateTime, True, ParameterDirection.Input)).Value = getDBDate(Vergleich.RGeaendertAm)
        End With
    End Sub

    ''' <summary>
    ''' Copies the values the procedure left in the parameters back onto the object after execution.
    ''' Each name must exist in the collection, since the name indexer throws on an unknown name.
    ''' </summary>
    Private Sub transferRowToBaseDBObject(ByVal pc As SqlParameterCollection, ByVal o As clsBaseDbObject)
        With o
            ' CInt on DBNull throws, so the procedure must always return a value in @pRID; the
            ' other four fields pass through a fallback first.
            .ID = CInt(pc("@pRID").Value)
            .ErstelltAm = objektToDate(nz(pc("@pERSTELLTAM").Value, Nothing))
            .ErstelltVon = CStr(nz(pc("@pERSTELLTVON").Value, ""))
            .GeaendertAm = objektToDate(nz(pc("@pGEAENDERTAM").Value, Nothing))
            .GeaendertVon = CStr(nz(pc("@pGEAENDERTVON").Value, ""))
            ' Marking the object as not modified after a successful write is what separates saved
            ' objects from ones still pending.
            .State = clsBaseDbObject.ObjectState.osNotModified
        End With
    End Sub
    'bei Neuanlage eines Profilbesitzes wird das Lizenzkennzeichen automatisch vergeben
    Private Sub save_Profilbesitzer(ByVal profilBesitzer As clsProfilBesitzer)

        ' Any failure, from the procedure or from a cast, is rethrown as clsMeltenorException
        ' carrying only the message text.
        Try
            Dim oCmd As SqlCommand = Me.getProcedure
            ' Only the two owner kinds set a procedure name; any other Typ leaves CommandText as
            ' getProcedure returned it.
            Select Case profilBesitzer.Typ
                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                    oCmd.CommandText = "PROC_save_Firma"
                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                    oCmd.CommandText = "PROC_save_Klient"
            End Select
            'Nur im Falle als Hinzufügen, wird die ID in der Datenbank gesetzt und im Anschluss transferiert
            'im Falle einer Aktualisierung sollte die ID dem User bekannt sein
            If Not Benutzer.Admin Or profilBesitzer.ID > -1 Then
                ' Or evaluates both sides, and stamping is skipped only when an admin creates a
                ' record: Admin True and ID -1 gives False Or False. A non-admin with ID -1, or
                ' anyone with ID 5, gets the current user's licence, name and time.
                profilBesitzer.LizenzMELTENOR = Benutzer.LizenzMELTENOR
                profilBesitzer.GeaendertVon = Benutzer.MELTENORBenutzername
                ' This local time is provisional: after execution, GeaendertAm is replaced by the
                ' value the procedure returns in @pGEAENDERTAM.
                profilBesitzer.GeaendertAm = Now()
            End If
            ' The stamping above must come first, because this transfer reads LizenzMELTENOR into
            ' @pLizenzMELTENOR.
            Me.transferProfilBesitzerToRow(oCmd.Parameters, profilBesitzer)
            ' The procedure both writes the row and fills the output values that the next call
            ' reads, so the read-back must stay after this call.
            oCmd.ExecuteNonQuery()
            ' For a new owner this is where the database-assigned ID reaches the object, so
            ' callers must not rely on ID before the save returns.
            Me.transferRowToBaseDBObject(oCmd.Parameters, profilBesitzer)
        Catch ex As Exception
            ' Wrapping drops the original exception type and stack trace, so callers can only
            ' catch clsMeltenorException here.
            Throw New clsMeltenorException(ex.Message)
        Finally
            ' Me.dispose runs on success and on failure alike. Unlike save_Profil, this method
            ' opens no transaction, so a partly failed procedure is not rolled back here.
            Me.dispose()
        End Try
    End Sub
    ''' <summary>
    ''' LM supplies the values passed on to save_XMWerte once the profile row is written. Both
    ''' writes belong to one transaction.
    ''' </summary>
    Private Sub save_Profil(ByVal Profil As clsProfil, ByVal LM As clsLMerkmale)
        Try
            ' The transaction must exist before the command is prepared, because the next lines
            ' attach Trans to it.
            Me.startTransaction()
            Dim oCmd As SqlCommand = Me.getProcedure
            ' ADO.NET refuses to execute a command on a connection with a pending transaction
            ' unless the command's Transaction property is set to that transaction.
            oCmd.Transaction = Trans
            Select Case Profil.Typ
                Case clsProfil.ProfilTyp.ptAnforderung
                    oCmd.CommandText = "PROC_save_Anforderung"
                Case clsProfil.ProfilTyp.ptFaehigkeit
                    oCmd.CommandText = "PROC_save_Faehigkeit"
                Case clsProfil.ProfilTyp.ptVergleich
                    oCmd.CommandText = "PROC_save_Vergleich"
            End Select
            'Nur im Falle als Hinzufügen, wird die ID in der Datenbank gesetzt und im Anschluss transferiert
            'im Falle einer Aktualisierung sollte die ID dem User bekannt sein
            If Not Benutzer.Admin Or Profil.ID > -1 Then
                ' Same rule as for owners: only an admin saving a new profile, with an ID of -1 or
                ' less, keeps the licence and editor already on the object.
                Profil.LizenzMELTENOR = Benutzer.LizenzMELTENOR
                Profil.GeaendertVon = Benutzer.MELTENORBenutzername
                Profil.GeaendertAm = Now()
            End If
            ' The stamps must be set before this line, because @pLizenzMELTENOR is read from the
            ' profile here.
            Me.transferProfilToRow(oCmd.Parameters, Profil)
            ' The profile row is written first, so the ID and audit fields are known before the
            ' dependent values are saved.
            oCmd.ExecuteNonQuery()
            ' Reading back before save_XMWerte means Profil.ID already holds the database ID when
            ' that method runs.
            Me.transferRowToBaseDBObject(oCmd.Parameters, Profil)
            ' If saving the values throws, control jumps to the Catch block and the profile row
            ' written above is rolled back with everything else.
            Me.save_XMWerte(Profil, LM)
            ' Commit happens only after both the profile row and its values are written, so
            ' readers never see a profile without its values.
            Trans.Commit()
        Catch ex As Exception
            ' Rollback precedes the rethrow so the connection is not left inside an open
            ' transaction when the exception reaches the caller.
            Trans.Rollback()
            Throw New clsMeltenorException(ex.Message)
        Finally
            ' Me.dispose runs after Commit or Rollback in every path.
            Me.dispose()
        End Try
    End Sub
#End Region
End Class
End Namespace
