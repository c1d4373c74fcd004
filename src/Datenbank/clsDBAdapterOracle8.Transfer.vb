' Fills Oracle command parameters from profile owners and profiles, runs the matching stored
' procedure, and copies the returned base fields back onto the object. The save routines pick a
' procedure name by the object's Typ and stamp licence and editor fields. They then call
' transferProfilBesitzerToRow or transferProfilToRow, which add the shared base parameters through
' transferBaseDBObjectToRow and then dispatch on Typ to a subtype writer. After ExecuteNonQuery,
' transferRowToBaseDBObject reads the InputOutput base parameters back and marks the object
' unmodified. Profiles are saved inside a transaction that also covers save_XMWerte, while owners
' are saved without one.
Imports System.Data.OracleClient
Imports nornetia.Profile
Imports nornetia.Datenbank
Imports nornetia.Merkmale

Namespace Datenbank

    Partial Public Class clsDBAdapterOracle8
        Inherits Datenbank.clsDbAdapter

#Region "Transfer to/from rows"

        ''' <summary>
        ''' Adds the five shared audit parameters as InputOutput, unlike every other parameter in
        ''' this file. After the procedure runs, transferRowToBaseDBObject can then read back the
        ''' values the database left in them. Both transferProfilBesitzerToRow and
        ''' transferProfilToRow call this first, so these five lead the collection for every saved
        ''' object.
        ''' </summary>
        Protected Sub transferBaseDBObjectToRow(ByVal pc As OracleParameterCollection, ByVal o As clsBaseDbObject)
            ' The ID is passed without a getDB conversion. The object's ID is later replaced by
            ' whatever the procedure leaves in pRID.
            pc.Add(createPar("pRID", OracleType.Number, False, ParameterDirection.InputOutput)).Value = o.ID
            pc.Add(createPar("pERSTELLTVON", OracleType.VarChar, 125, False, ParameterDirection.InputOutput)).Value = getDBstring(o.ErstelltVon)
            pc.Add(createPar("pERSTELLTAM", OracleType.DateTime, False, ParameterDirection.InputOutput)).Value = getDBDate(o.ErstelltAm)
            pc.Add(createPar("pGEAENDERTVON", OracleType.VarChar, 125, True, ParameterDirection.InputOutput)).Value = getDBstring(o.GeaendertVon)
            pc.Add(createPar("pGEAENDERTAM", OracleType.DateTime, True, ParameterDirection.InputOutput)).Value = getDBDate(o.GeaendertAm)
        End Sub

        'Namensbesitzer
        Protected Sub transferProfilBesitzerToRow(ByVal pc As OracleParameterCollection, ByVal ProfilBesitzer As clsProfilBesitzer)

            ' Base parameters come first, then the owner fields shared by both owner types, then
            ' the subtype fields added by the Select below.
            transferBaseDBObjectToRow(pc, ProfilBesitzer)
            With pc
                .Add(createPar("pSTRASSE", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Strasse)
                .Add(createPar("pNPLZ", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.NPlz)
                .Add(createPar("pPLZ", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.PLZ)
                .Add(createPar("pORT", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Ort)
                .Add(createPar("pTELEFON", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Telefon)
                .Add(createPar("pLizenzMELTENOR", OracleType.VarChar, 12, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.LizenzMELTENOR)
                .Add(createPar("pBemerkung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(ProfilBesitzer.Bemerkung)
                .Add(createPar("pSTAND", OracleType.DateTime, False, ParameterDirection.Input)).Value = getDBDate(ProfilBesitzer.Stand)
            End With

            ' Dispatch is on Typ, not on the runtime class. CType throws InvalidCastException if
            ' Typ says Firma or Klient but the object is of another class. A Typ matching neither
            ' case adds no subtype parameters.
            Select Case ProfilBesitzer.Typ
                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                    transferFirmaToRow(pc, CType(ProfilBesitzer, clsFirma))

                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                    transferKlientToRow(pc, CType(ProfilBesitzer, clsKlient))

            End Select

        End Sub

        'Namensprofil
        Protected Sub transferProfilToRow(ByVal pc As OracleParameterCollection, ByVal Profil As clsProfil)
            ' This mirrors transferProfilBesitzerToRow, with base fields first and then licence,
            ' remark and date. It fills a separate command, so pLizenzMELTENOR and the other repeated
            ' names never collide with the owner parameters.
            transferBaseDBObjectToRow(pc, Profil)
            With pc
                .Add(createPar("pLizenzMELTENOR", OracleType.VarChar, 12, True, ParameterDirection.Input)).Value = getDBstring(Profil.LizenzMELTENOR)
                .Add(createPar("pBemerkung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(Profil.Bemerkung)
                .Add(createPar("pSTAND", OracleType.DateTime, False, ParameterDirection.Input)).Value = getDBDate(Profil.Stand)
            End With

            ' Same dispatch as for owners: Typ selects the subtype writer, and the object's class
            ' must agree with the cast. Vergleich profiles receive comparison data instead of
            ' owner-related fields.
            Select Case Profil.Typ
                Case clsProfil.ProfilTyp.ptAnforderung
                    transferAnforderungToRow(pc, CType(Profil, Profile.clsAnforderung))
                Case clsProfil.ProfilTyp.ptFaehigkeit
                    transferFaehigkeitToRow(pc, CType(Profil, Profile.clsFaehigkeit))
                Case clsProfil.ProfilTyp.ptVergleich
                    transferVergleichToRow(pc, CType(Profil, Profile.clsVergleich))
            End Select
        End Sub

        'Namensbesitzer
        Protected Sub transferFirmaToRow(ByVal pc As OracleParameterCollection, _
            ByVal firma As clsFirma)
            With pc
                ' Called only from transferProfilBesitzerToRow after the shared owner fields, so
                ' these four company parameters end a Firma command's collection.
                .Add(createPar("pFirmaAbteilung", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.FirmaAbteilung)
                .Add(createPar("pBRANCHE", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.Branche)
                .Add(createPar("pBRANCHEDETAIL", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(firma.BrancheDetail)
                .Add(createPar("pBETRIEBSGROESSE", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(firma.Betriebsgroesse)
            End With
        End Sub

        'Namensbesitzer
        Protected Sub transferKlientToRow(ByVal pc As OracleParameterCollection, ByVal klient As clsKlient)
            With pc
                ' Called only for Klient owners. Each value is converted to match its declared
                ' OracleType: Number parameters go through getDBNumber, DateTime through getDBDate
                ' and VarChar through getDBstring.
                .Add(createPar("pANREDE", OracleType.VarChar, 10, False, ParameterDirection.Input)).Value = getDBstring(klient.Anrede)
                .Add(createPar("pTITEL", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Titel)
                .Add(createPar("pZUNAME", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(klient.Zuname)
                .Add(createPar("pVORNAME", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(klient.Vorname)
                .Add(createPar("pGEBURTSDATUM", OracleType.DateTime, False, ParameterDirection.Input)).Value = getDBDate(klient.Geburtsdatum)
                ' pGDB_BEHINDERUNG, pSCHWERBEHINDERT, pANZAHLKINDER, pSTATUS and pARBEITSUNFAEHIG
                ' are the only numeric Klient fields.
                .Add(createPar("pGDB_BEHINDERUNG", OracleType.Number, True, ParameterDirection.Input)).Value = getDBNumber(klient.GDB_Behinderung)
                .Add(createPar("pSCHWERBEHINDERT", OracleType.Number, True, ParameterDirection.Input)).Value = getDBNumber(klient.Schwerbehindert)
                .Add(createPar("pFAMILIENSTAND", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Familienstand)
                .Add(createPar("pANZAHLKINDER", OracleType.Number, True, ParameterDirection.Input)).Value = getDBNumber(klient.AnzahlKinder)
                .Add(createPar("pTAETIGKEIT", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Taetigkeit)
                .Add(createPar("pSTATUS", OracleType.Number, True, ParameterDirection.Input)).Value = getDBNumber(klient.Status)
                .Add(createPar("pARBEITSUNFAEHIG", OracleType.Number, True, ParameterDirection.Input)).Value = getDBNumber(klient.Arbeitsunfaehig)
                .Add(createPar("pARZT", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Arzt)
                .Add(createPar("pICD_DIAGNOSE", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.ICD_Diagnose)
                ' The three long texts here are sized 4000, the largest VarChar size in this file.
                ' Most other Klient texts are capped at 250, and pANREDE at 10.
                .Add(createPar("pHAUPTDIAGNOSE", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.Hauptdiagnose)
                .Add(createPar("pDIAGNOSE", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.Diagnose)
                .Add(createPar("pREHAMASSNAHMEN", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(klient.RehaMassnahmen)
                .Add(createPar("pBERUFSANAMNESE", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(klient.Berufsanamnese)
            End With
        End Sub

        'Namensprofil
        Protected Sub transferAnforderungToRow(ByVal pc As OracleParameterCollection, _
            ByVal anforderung As clsAnforderung)
            With pc
                ' pFIID links the requirement profile to its owner through BesitzerId.
                ' transferFaehigkeitToRow sends the same property as pKID, so the owner key's
                ' parameter name depends on the profile type.
                .Add(createPar("pFIID", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(anforderung.BesitzerId)
                .Add(createPar("pFirmaAbteilung", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.FirmaAbteilung)
                .Add(createPar("pBranche", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Branche)
                .Add(createPar("pBrancheDetail", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.BrancheDetail)
                .Add(createPar("pBetriebsgroesse", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Betriebsgroesse)
                .Add(createPar("pAnsprechpartner", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.Ansprechpartner)
                .Add(createPar("pTelefon", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Telefon)
                .Add(createPar("pTaetigkeit", OracleType.VarChar, 250, False, ParameterDirection.Input)).Value = getDBstring(anforderung.Taetigkeit)
                .Add(createPar("pBeruf", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Beruf)
                .Add(createPar("pFachrichtung", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Fachrichtung)
                .Add(createPar("pArbeitsaufgabe", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsaufgabe)
                .Add(createPar("pArbeitsorte", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsorte)
                .Add(createPar("pArbeitsmarkt", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsmarkt)
                .Add(createPar("pEinzelneAufgaben", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.EinzelneAufgaben)
                .Add(createPar("pNotwendigeQualifikationen", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.NotwendigeQualifikationen)
                .Add(createPar("pNotQualDetail", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.NotQualDetail)
                .Add(createPar("pFormaleQualifikationen", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.FormaleQualifikationen)
                .Add(createPar("pLohnGehalt", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(anforderung.LohnGehalt)
                .Add(createPar("pArbeitsmittel", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.Arbeitsmittel)
                .Add(createPar("pBemerkungDatenerhebung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(anforderung.BemerkungDatenerhebung)
            End With
        End Sub

        'Namensprofil
        Protected Sub transferFaehigkeitToRow(ByVal pc As OracleParameterCollection, _
            ByVal faehigkeit As clsFaehigkeit)
            With pc
                ' Owner link for ability profiles, the counterpart of pFIID in
                ' transferAnforderungToRow.
                .Add(createPar("pKID", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(faehigkeit.BesitzerId)
                .Add(createPar("pAuftraggeber", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Auftraggeber)
                .Add(createPar("pKostentraeger", OracleType.VarChar, 250, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Kostentraeger)
                ' Unlike the Klient writer, which caps its ICD diagnosis at 250, this profile
                ' allows 4000 characters for it.
                .Add(createPar("pICD_Diagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.ICD_Diagnose)
                .Add(createPar("pHauptdiagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Hauptdiagnose)
                .Add(createPar("pDiagnose", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Diagnose)
                .Add(createPar("pUntersuchungsgrund", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.Untersuchungsgrund)
                .Add(createPar("pBemerkungDatenerhebung", OracleType.VarChar, 4000, True, ParameterDirection.Input)).Value = getDBstring(faehigkeit.BemerkungDatenerhebung)
            End With
        End Sub


        ''' <summary>
        ''' Writes a comparison between two profiles. Each L/R pair carries the same kind of value
        ''' for the left and the right side: profile ID, display text, licence, Stand, profile type,
        ''' editor and change date. Six counters sit between the display texts and the licences.
        ''' </summary>
        Protected Sub transferVergleichToRow(ByVal pc As OracleParameterCollection, ByVal Vergleich As clsVergleich)
            With pc
                .Add(createPar("pLProfil", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.LProfil)
                .Add(createPar("pRProfil", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.RProfil)
                .Add(createPar("pProfilvergleichTyp", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.profilVergleichTyp)
                .Add(createPar("pLAnzeige", OracleType.VarChar, 4000, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LAnzeigeW)
                .Add(createPar("pRAnzeige", OracleType.VarChar, 4000, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RAnzeigeW)
                ' The counters come as a total plus Ueber and Unter variants, first for HM and
                ' then for DM, each sent through getDBNumber.
                .Add(createPar("panzHM", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHM)
                .Add(createPar("panzHMUeber", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHMUeber)
                .Add(createPar("panzHMUnter", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzHMUnter)
                .Add(createPar("panzDM", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDM)
                .Add(createPar("panzDMUeber", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDMUeber)
                .Add(createPar("panzDMUnter", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.anzDMUnter)
                .Add(createPar("pLLizenz", OracleType.VarChar, 12, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LLizenz)
                .Add(createPar("pRLizenz", OracleType.VarChar, 12, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RLizenz)
                .Add(createPar("pLStand", OracleType.DateTime, False, ParameterDirection.Input)).Value = getDBDate(Vergleich.LStand)
                .Add(createPar("pRStand", OracleType.DateTime, False, ParameterDirection.Input)).Value = getDBDate(Vergleich.RStand)
                .Add(createPar("pLProfilTyp", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.LProfilTyp)
                .Add(createPar("pRProfilTyp", OracleType.Number, False, ParameterDirection.Input)).Value = getDBNumber(Vergleich.RProfilTyp)
                .Add(createPar("pLBearbeiter", OracleType.VarChar, 125, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.LBearbeiter)
                .Add(createPar("pRBearbeiter", OracleType.VarChar, 125, False, ParameterDirection.Input)).Value = getDBstring(Vergleich.RBearbeiter)
                ' Only the two change dates pass True as the fourth createPar argument; every
                ' other comparison parameter passes False.
                .Add(createPar("pLGeaendertAm", OracleType.DateTime, True, ParameterDirection.Input)).Value = getDBDate(Vergleich.LGeaendertAm)
                .Add(createPar("pRGeaendertAm", OracleType.DateTime, True, ParameterDirection.Input)).Value = getDBDate(Vergleich.RGeaendertAm)
            End With
        End Sub

#End Region

#Region " Copy db results to objects "

        ''' <summary>
        ''' Reads back the five InputOutput parameters added by transferBaseDBObjectToRow. It must
        ''' therefore run on the same collection, after ExecuteNonQuery, and it trusts that those
        ''' names are present.
        ''' </summary>
        Private Sub transferRowToBaseDBObject(ByVal pc As OracleParameterCollection, ByVal o As clsBaseDbObject)
            With o
                ' CInt needs pRID to come back non-null. A DBNull here throws, and the caller's
                ' Catch turns that into clsMeltenorException.
                .ID = CInt(pc("pRID").Value)
                ' The dates and user names pass through nz, with Nothing or an empty string as the
                ' fallback, before conversion.
                .ErstelltAm = Hilfsklassen.clsConverter.objektToDate(Hilfsklassen.clsConverter.nz(pc("pERSTELLTAM").Value, Nothing))
                .ErstelltVon = CStr(Hilfsklassen.clsConverter.nz(pc("pERSTELLTVON").Value, ""))
                .GeaendertAm = Hilfsklassen.clsConverter.objektToDate(Hilfsklassen.clsConverter.nz(pc("pGEAENDERTAM").Value, Nothing))
                .GeaendertVon = CStr(Hilfsklassen.clsConverter.nz(pc("pGEAENDERTVON").Value, ""))
                ' Both save routines call this only after ExecuteNonQuery returns, so a failed
                ' call never marks the object unmodified.
                .State = clsBaseDbObject.ObjectState.osNotModified
            End With
        End Sub

#End Region

#Region " save object functions "

        ''' <summary>
        ''' Saves a Firma or Klient owner with a single procedure call and no transaction, so
        ''' nothing needs to be rolled back on failure.
        ''' </summary>
        Private Sub save_Profilbesitzer(ByVal profilBesitzer As Profile.clsProfilBesitzer)
            Dim c As OracleCommand

            Try
                c = getProcedure()      ' alle db object save funktionen haben dieselben Parameter
                ' The procedure name follows Typ. If Typ matches neither case, CommandText is not
                ' set here and stays as getProcedure returned it.
                Select Case profilBesitzer.Typ
                    Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                        c.CommandText = "PKG_save_Object.PROC_save_Firma"
                    Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                        c.CommandText = "PKG_save_Object.PROC_save_Klient"
                End Select

                ' Or does not short-circuit, so both sides are evaluated. Stamping is skipped only
                ' for an admin whose object has an ID of -1 or lower. Example: an admin with ID -1
                ' gives False Or False, so the object's own licence and editor values are sent. An
                ' admin with ID 7, or any non-admin, sends the current user's licence and name and
                ' Now instead.
                If Benutzer.Admin = False Or profilBesitzer.ID > -1 Then
                    ' Wenn nicht vom admin angelegt, dann muss zumindest der Eigentümer stimmen
                    profilBesitzer.LizenzMELTENOR = Benutzer.LizenzMELTENOR
                    profilBesitzer.GeaendertVon = Benutzer.MELTENORBenutzername
                    profilBesitzer.GeaendertAm = Now
                End If

                ' Parameters are filled only after stamping, so the procedure receives the stamped
                ' licence, editor and time.
                transferProfilBesitzerToRow(c.Parameters, profilBesitzer)
                c.ExecuteNonQuery()
                ' Reached only when ExecuteNonQuery succeeded. It puts the returned ID and audit
                ' fields on the object that the caller still holds.
                transferRowToBaseDBObject(c.Parameters, profilBesitzer)

            Catch ex As Exception
                ' Only the message is carried into clsMeltenorException. The original exception type
                ' and stack trace do not pass to the caller.
                Throw New Hilfsklassen.clsMeltenorException(ex.Message)
            Finally
                ' dispose runs on both the success and the failure path, after any exception has
                ' already been wrapped.
                dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Saves a profile row and then its values from LM through save_XMWerte, as one unit of
        ''' work.
        ''' </summary>
        Private Sub save_Profil(ByVal Profil As Profile.clsProfil, ByVal LM As Merkmale.clsLMerkmale)
            Dim c As OracleCommand

            Try
                ' The transaction opens before the command is created. The command is then bound
                ' to Trans, so the procedure call and save_XMWerte commit or roll back together.
                startTransaction()
                c = getProcedure()      ' alle db object save funktionen haben dieselben Parameter
                c.Transaction = Trans
                Select Case Profil.Typ
                    Case clsProfil.ProfilTyp.ptAnforderung
                        c.CommandText = "PKG_save_Object.PROC_save_Anforderung"
                    Case clsProfil.ProfilTyp.ptFaehigkeit
                        c.CommandText = "PKG_save_Object.PROC_save_Faehigkeit"
                    Case clsProfil.ProfilTyp.ptVergleich
                        c.CommandText = "PKG_save_Object.PROC_save_Vergleich"
                End Select

                ' Same stamping rule as in save_Profilbesitzer: only an admin saving an object
                ' with ID -1 or lower keeps the object's own licence and editor.
                If Benutzer.Admin = False Or Profil.ID > -1 Then
                    ' Wenn nicht vom admin angelegt, dann muss zumindest der Eigentümer stimmen
                    Profil.LizenzMELTENOR = Benutzer.LizenzMELTENOR
                    Profil.GeaendertVon = Benutzer.MELTENORBenutzername
                    Profil.GeaendertAm = Now
                End If

                transferProfilToRow(c.Parameters, Profil)
                c.ExecuteNonQuery()

                ' The base fields, pRID included, are copied back before save_XMWerte. The Profil
                ' passed there therefore already carries the ID the procedure returned.
                transferRowToBaseDBObject(c.Parameters, Profil)
                save_XMWerte(Profil, LM)

                ' Commit comes last. If save_XMWerte or the read-back throws, the Catch also rolls
                ' back the row the procedure wrote.
                Trans.Commit()

            Catch ex As Exception
                ' Any failure after startTransaction, including one inside the transfer methods,
                ' reverts the whole save before the message is wrapped.
                Trans.Rollback()
                Throw New Hilfsklassen.clsMeltenorException(ex.Message)
            Finally
                ' dispose runs only after Commit or Rollback has ended the transaction.
                dispose()
            End Try
        End Sub

#End Region

    End Class
End Namespace
