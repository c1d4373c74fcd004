' Base class for an OleDb data adapter. It keeps one connection and a transaction that starts on
' first use. It copies users, profile owners and profiles into DataRows, fills export DataSets
' from object lists, and imports such DataSets by giving rows new IDs and rewriting their
' cross-references before subclass routines write the tables. Derived classes supply open, SQL
' execution, ID generation and all list loading; the base builds lookups, search routing and the
' feature (Merkmal) trees on top of them. Conn opens on every access and Trans begins one
' transaction and reuses it. Dispose reaches close, which commits whatever is still pending and
' closes the connection.
Imports System.Data.OleDb
Imports nornetia.Merkmale
Imports nornetia.Merkmale.clsMerkmal.MerkmalTyp
Imports nornetia.Merkmale.clsMerkmalNr
Imports nornetia.Profile
Imports nornetia.ObjektSuche
Imports nornetia.Hilfsklassen

Namespace Datenbank

    ''' <summary>
    ''' Implements IDisposable so that Dispose commits a pending transaction and closes the
    ''' connection. An override of Dispose that does not call the base skips that, because close is
    ''' private and only Dispose calls it.
    ''' </summary>
    Public MustInherit Class clsDbAdapter
        Implements System.IDisposable

#Region "Constructors"

        ''' <summary>
        ''' Initialisiert den Datenbankadapter.
        ''' </summary>
        ''' <remarks>Die Verbindung wird nicht geöfnet. Zum Öffnen ist
        ''' die Funktion open aufzurufen.
        ''' </remarks>
        Public Sub New()
            ' zum initialisieren wird eine Verbindung benötigt
            ' erst mit open wird die Datenbankverbindung zugewiesen.
            _Verbindung = New OleDbConnection
        End Sub

#End Region

#Region "Member"
        ' verbindung zur Datenbank
        Protected _Verbindung As OleDbConnection

        ' Transaktion zur DB-Verbindung
        Protected _Transaktion As OleDbTransaction

        ''' <summary>
        ''' Backing field of the protected Benutzer property; code in this class reaches it only
        ''' through that property.
        ''' </summary>
        Private _Benutzer As clsBenutzer

        'Grenze für Lieferungen, solange müssen es sein,
        'damit mit Lieferungen gearbeitet wird
        Public LieferungGrenze As Long = 100


#End Region

#Region "datenbankverbindung / transaktionen"
        ''' <summary>
        ''' Öffnen der Datenbankverbindung.
        ''' </summary>
        ''' <remarks>Das Konzept der Datenbankabstraktion sieht immer den
        ''' aufruf von open am Beginn eines Vorganges auf den Datenbestand vor,
        ''' also auch am Beginn einer Transaktion, und den Abschluß als letzten
        ''' Aufruf in einer Funktion.
        ''' Als Beispiel wird säist folgender Aufruf sein:
        ''' 
        ''' Sub daten_ändern
        '''   If Not open then Exit Sub
        '''
        '''   ... einige Datenbankoperationen ...
        ''' 
        '''   close()
        '''
        ''' End Sub
        ''' 
        ''' Kann die Datenbankverbindung nicht hergestellt werden, kann
        ''' auch die Funktion nicht durcheführt werden.
        ''' 
        ''' </remarks>
        Protected MustOverride Function open() As Boolean

        ''' <summary>
        ''' Schließen der Datenbankverbindung
        ''' </summary>
        ''' <remarks>open und close sind die einzigen Funktionen die ausserhalb
        ''' einer Transaktion aufgerufen werden sollen. Die Transaktionsbehandlung
        ''' erfolgt unabhängig von open/close über startTransaction, commit und 
        ''' rollback.
        ''' </remarks>
        Private Sub close()
            ' Every exception in here is caught and dropped, so close never reports a failure to
            ' Dispose.
            Try
                ' The commit only runs while the transaction still reports a connection. Once the
                ' commit returns, _Transaktion is cleared, so the next Trans access begins a new
                ' transaction.
                If Not _Transaktion Is Nothing Then
                    ' After commit or rollback the OleDb transaction reports Connection = Nothing.
                    ' So a transaction already finished through commit() or rollback() is not
                    ' committed a second time here, and only a still-open one is committed.
                    If Not _Transaktion.Connection Is Nothing Then
                        _Transaktion.Commit()
                    End If
                    _Transaktion = Nothing
                End If

                ' An adapter whose connection was never opened, or is already closed, skips Close,
                ' so Dispose on it only clears the transaction field.
                If _Verbindung.State <> ConnectionState.Closed Then

                    _Verbindung.Close()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Conn runs open first. The new transaction replaces whatever _Transaktion held.
        ''' </summary>
        Public Overridable Sub startTransaction()
            ' Afterwards Trans returns this transaction, because _Transaktion is no longer
            ' Nothing. Callers that want a single unit of work start it once, before their first
            ' Trans access.
            _Transaktion = Conn.BeginTransaction

        End Sub
        Public Overridable Sub commit()
            ' Trans begins a transaction when none is pending, so commit without startTransaction
            ' opens the connection, begins a transaction and commits it at once. _Transaktion is
            ' not cleared here, so until close runs, Trans keeps returning this finished
            ' transaction instead of beginning a new one.
            Trans.Commit()

        End Sub
        Public Overridable Sub rollback()
            ' Like commit, this leaves _Transaktion set to the finished transaction. A later
            ' Dispose then sees Connection = Nothing on it and does not commit, so rolled-back
            ' work stays discarded.
            Trans.Rollback()

        End Sub

        ''' <summary>
        ''' Every access runs open before handing out _Verbindung. The Boolean result of open is not
        ''' passed on here.
        ''' </summary>
        Protected Overridable ReadOnly Property Conn() As OleDbConnection
            Get
                ' Because open runs on every access, including repeated accesses in one operation,
                ' open implementations have to cope with a connection that is already open.
                open()
                Return _Verbindung
            End Get
        End Property

        ''' <summary>
        ''' Begins a transaction on first access and hands out the same one until close clears
        ''' _Transaktion.
        ''' </summary>
        Public Overridable ReadOnly Property Trans() As OleDbTransaction
            Get
                If _Transaktion Is Nothing Then
                    ' Conn both opens the connection and supplies it, so the first Trans access
                    ' alone is enough to start working inside a transaction.
                    _Transaktion = Conn.BeginTransaction
                End If
                Return _Transaktion
            End Get

        End Property
#End Region

#Region "Sprache"
        ''' <summary>
        ''' Holds the current user for subclasses; this class itself only names it in the With block
        ''' of transferBenutzerToRow, where every value is still taken from the bb argument.
        ''' </summary>
        Protected Property Benutzer() As clsBenutzer
            Get
                Return _Benutzer
            End Get
            Set(ByVal Value As clsBenutzer)
                _Benutzer = Value
            End Set
        End Property

#End Region

#Region "Beispielprofile / Beispielfirma / Beispiel...."

        ''' <summary>
        ''' Creates the sample company only when getBeispielFirma finds nothing under FIID 0. A
        ''' second call after the first company can be read there therefore adds nothing.
        ''' </summary>
        Public Sub createBeispielfirma(ByVal bb As clsBenutzer)
            If Not IsNothing(getBeispielFirma) Then Exit Sub

            Dim Firma As New clsFirma(bb)
            ' FIID 0 is the key getBeispielFirma reads. ProfileIDsSetzen also leaves FIID 0
            ' unchanged on import, so requirements attached to the sample company stay attached to
            ' it.
            Firma.FIID = 0
            Firma.FirmaAbteilung = "Beispielfirma"
            Firma.PLZ = "00000"
            Firma.Ort = "Beispielfirmaort"
            Firma.Strasse = "Beispielfirmastrasse"
            Firma.ErstelltAm = Now
            ' The bb argument supplies both the constructor argument and the creator name; the
            ' Benutzer property is not consulted.
            Firma.ErstelltVon = bb.MELTENORBenutzername

            ' add is the subclass's owner insert; its Boolean result is not checked here.
            add(Firma)

        End Sub

#End Region

#Region "transferWrapper"
        ''' <summary>
        ''' Carries the login inputs to the subclass login method; the base class reads none of
        ''' these fields itself.
        ''' </summary>
        Public Structure strLoginInfo
            Dim BenutzerID As String
            Dim Kennwort As String
            Dim AdminID As String
            Dim Sprachen As String
            Dim DbAdapterTyp As String
            Dim LizenzSoftware As String
            Dim IDGueltigBis As Date
        End Structure

#End Region

#Region "Transfer"
        ''' <summary>
        ''' Copies one user row into an existing clsBenutzer. Nullable columns go through nz with a
        ''' fallback: text becomes "", numbers and flags become 0, dates pass Nothing to
        ''' objektToDate. BenutzerID and kennwort are converted with CStr without nz, so a DBNull in
        ''' either throws an InvalidCastException.
        ''' </summary>
        Sub transferRowToBenutzer(ByRef reihe As DataRow, ByRef benutzer As clsBenutzer)
            Dim r As DataRow
            r = reihe

            With benutzer
                'Identität
                .BID = r("BID")
                .BenutzerID = CStr(r("BenutzerID"))
                .AdminID = nz(r("AdminID"), "").ToString

                'Sicherheit
                .Kennwort.Hash = CStr(r("kennwort"))

                .SystemUserID = nz(r("SystemUserID"), "").ToString
                ' A row without a language reads as "de", so a user with a DBNull sprache column
                ' is treated as German-speaking.
                .Sprache = nz(r("sprache"), "de").ToString

                'übergreifendes
                .Zuname = nz(r("Zuname"), "").ToString
                .Vorname = nz(r("Vorname"), "").ToString
                .Institution = nz(r("Institution"), "").ToString
                .LizenzMELTENOR = nz(r("LizenzMELTENOR"), "").ToString
                .LizenzSoftware = nz(r("Lizenzsoftware"), "").ToString
                ' CBool(0) is False and any nonzero number is True, so a DBNull Admin column reads
                ' as not admin, and 1 or -1 both read as admin.
                .Admin = CBool(nz(r("Admin"), 0))
                .Status = CInt(nz(r("status"), 0))
                .AnzahlLoginFehl = CInt(nz(r("AnzahlLoginFehl"), 0))
                ' A DBNull date becomes nz(..., Nothing) and is handed as Nothing to objektToDate,
                ' whose conversion decides the resulting Date; the same holds for the other four
                ' dates below.
                .LetzterLoginVersuch = objektToDate(nz(r("LetzterLoginVersuch"), Nothing))
                .LetzterLogin = objektToDate(nz(r("LetzterLogin"), Nothing))
                .GueltigBis = objektToDate(nz(r("gueltigBis"), Nothing))
                .ErstelltAm = objektToDate(nz(r("angelegtam"), Nothing))
                .GeaendertAm = objektToDate(nz(r("geaendertam"), Nothing))

            End With

        End Sub

        ''' <summary>
        ''' Writes bb into an existing user row, the opposite direction of transferRowToBenutzer.
        ''' BID is not written, so the row keeps its key. Dates go through dateToDB, while text and
        ''' numeric fields are assigned without nz.
        ''' </summary>
        Sub transferBenutzerToRow(ByRef reihe As DataRow, ByRef bb As clsBenutzer)
            With Benutzer
                reihe("BenutzerID") = bb.BenutzerID
                reihe("AdminID") = bb.AdminID

                'Sicherheit
                reihe("Kennwort") = bb.Kennwort.Hash

                'SystemUserId wird nicht geschrieben
                '(geht nur beim Eintragen des Benutzers)
                reihe("Sprache") = bb.Sprache

                'übergreifendes
                reihe("zuname") = bb.Zuname
                reihe("vorname") = bb.Vorname
                reihe("institution") = bb.Institution
                reihe("LizenzMELTENOR") = bb.LizenzMELTENOR
                reihe("LizenzSoftware") = bb.LizenzSoftware
                reihe("admin") = bb.Admin
                reihe("status") = bb.Status
                reihe("anzahlLoginFehl") = bb.AnzahlLoginFehl
                reihe("letzterLoginVersuch") = dateToDB(bb.LetzterLoginVersuch)
                reihe("letzterLogin") = dateToDB(bb.LetzterLogin)
                reihe("gueltigbis") = dateToDB(bb.GueltigBis)
                reihe("angelegtAm") = dateToDB(bb.ErstelltAm)
                reihe("geaendertam") = dateToDB(bb.GeaendertAm)
            End With
        End Sub

        ''' <summary>
        ''' Shared first step of the owner and profile transfers. Creator and modifier names that
        ''' are Nothing are stored as "", and the two audit dates pass through dateToDB.
        ''' </summary>
        Protected Sub transferBaseDBObjectToRow(ByVal dr As DataRow, ByVal basedbobject As clsBaseDbObject)
            dr("erstelltvon") = nz(basedbobject.ErstelltVon, "")
            dr("erstelltam") = dateToDB(basedbobject.ErstelltAm)
            dr("geaendertvon") = nz(basedbobject.GeaendertVon, "")
            dr("geaendertam") = dateToDB(basedbobject.GeaendertAm)
        End Sub

        'ROW Transfers
        Protected Sub transferProfilBesitzerToRow(ByVal dr As DataRow, ByVal ProfilBesitzer As clsProfilBesitzer)
            ' The order is audit columns, then the columns both owner types share, then the
            ' type-specific columns chosen by Typ below.
            transferBaseDBObjectToRow(dr, ProfilBesitzer)
            dr("strasse") = nz(ProfilBesitzer.Strasse, "")
            dr("Nplz") = nz(ProfilBesitzer.NPlz, "")
            dr("plz") = nz(ProfilBesitzer.PLZ, "")
            dr("ort") = nz(ProfilBesitzer.Ort, "")
            dr("Telefon") = nz(ProfilBesitzer.Telefon, "")
            ' The license goes into a column named Lizenzimba, while the property is
            ' LizenzMELTENOR; transferProfilToRow writes the same column name for profiles.
            dr("Lizenzimba") = nz(ProfilBesitzer.LizenzMELTENOR, "")
            dr("Bemerkung") = dataToDB(ProfilBesitzer.Bemerkung)
            dr("stand") = dateToDB(ProfilBesitzer.Stand)

            ' A Typ that matches neither case, such as pbtSuche, writes only the shared columns. A
            ' Typ that disagrees with the runtime class makes CType throw an InvalidCastException.
            Select Case ProfilBesitzer.Typ
                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
                    transferFirmaToRow(dr, CType(ProfilBesitzer, clsFirma))

                Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
                    transferKlientToRow(dr, CType(ProfilBesitzer, clsKlient))

            End Select

        End Sub

        ''' <summary>
        ''' Same pattern as the owner transfer: audit columns, the columns every profile has, then
        ''' subtype columns chosen by Typ. A type outside the three cases gets only the common part.
        ''' </summary>
        Protected Sub transferProfilToRow(ByVal dr As DataRow, ByVal Profil As clsProfil)
            transferBaseDBObjectToRow(dr, Profil)

            dr("stand") = dateToDB(Profil.Stand)
            dr("Lizenzimba") = nz(Profil.LizenzMELTENOR, "")
            dr("Bemerkung") = dataToDB(Profil.Bemerkung)

            Select Case Profil.Typ
                Case clsProfil.ProfilTyp.ptAnforderung
                    transferAnforderungToRow(dr, CType(Profil, clsAnforderung))

                Case clsProfil.ProfilTyp.ptFaehigkeit
                    transferFaehigkeitToRow(dr, CType(Profil, clsFaehigkeit))

                Case clsProfil.ProfilTyp.ptVergleich
                    transferVergleichToRow(dr, CType(Profil, clsVergleich))
            End Select
        End Sub

        ''' <summary>
        ''' Only the company-specific columns. Address, license and audit columns come from
        ''' transferProfilBesitzerToRow, which is the method that calls this one.
        ''' </summary>
        Protected Sub transferFirmaToRow(ByVal dr As DataRow, ByVal firma As clsFirma)
            dr("FirmaAbteilung") = nz(firma.FirmaAbteilung, "")
            dr("Branche") = nz(firma.Branche, "")
            dr("BrancheDetail") = nz(firma.BrancheDetail, "")
            dr("Betriebsgroesse") = nz(firma.Betriebsgroesse, "")

        End Sub

        ''' <summary>
        ''' Plain text fields go through nz and become "" when Nothing. Numeric, flag and long-text
        ''' fields go through dataToDB, whose handling of empty values decides what lands in the
        ''' row.
        ''' </summary>
        Protected Sub transferKlientToRow(ByVal dr As DataRow, ByVal klient As clsKlient)
            dr("Anrede") = nz(klient.Anrede, "")
            dr("titel") = nz(klient.Titel, "")
            dr("Zuname") = nz(klient.Zuname, "")
            dr("Vorname") = nz(klient.Vorname, "")
            ' Geburtsdatum is treated like text with nz, not like the audit dates with dateToDB.
            dr("Geburtsdatum") = nz(klient.Geburtsdatum, "")

            dr("GDB_Behinderung") = dataToDB(klient.GDB_Behinderung)
            dr("Schwerbehindert") = dataToDB((klient.Schwerbehindert))

            ' These five columns were already written in transferProfilBesitzerToRow under names
            ' that differ only in case. DataRow lookup ignores case when the name is unique, so
            ' these later writes from the clsKlient instance are the values that remain.
            dr("Strasse") = nz(klient.Strasse, "")
            dr("NPlz") = nz(klient.NPlz, "")
            dr("PLZ") = nz(klient.PLZ, "")
            dr("Ort") = nz(klient.Ort, "")
            dr("Telefon") = nz(klient.Telefon, "")
            dr("Familienstand") = nz(klient.Familienstand, "")
            dr("AnzahlKinder") = dataToDB((klient.AnzahlKinder))
            dr("Taetigkeit") = nz(klient.Taetigkeit, "")
            dr("Status") = dataToDB((klient.Status))
            dr("Arbeitsunfaehig") = dataToDB((klient.Arbeitsunfaehig))
            dr("Arzt") = nz(klient.Arzt, "")
            dr("ICD_Diagnose") = dataToDB(klient.ICD_Diagnose)

            dr("Hauptdiagnose") = dataToDB(klient.Hauptdiagnose)
            dr("Diagnose") = dataToDB(klient.Diagnose)
            dr("RehaMassnahmen") = dataToDB(klient.RehaMassnahmen)
            dr("Berufsanamnese") = dataToDB(klient.Berufsanamnese)

        End Sub

        ''' <summary>
        ''' Requirement profiles keep their own copy of the company descriptors (FirmaAbteilung,
        ''' Branche, BrancheDetail, Betriebsgroesse), taken from the profile and written
        ''' independently of any company row.
        ''' </summary>
        Protected Sub transferAnforderungToRow(ByVal dr As DataRow, ByVal anforderung As clsAnforderung)
            dr("Telefon") = nz(anforderung.Telefon, "")
            dr("FirmaAbteilung") = nz(anforderung.FirmaAbteilung, "")

            dr("Branche") = nz(anforderung.Branche, "")
            dr("BrancheDetail") = nz(anforderung.BrancheDetail, "")
            dr("Betriebsgroesse") = nz(anforderung.Betriebsgroesse, "")

            dr("Ansprechpartner") = nz(anforderung.Ansprechpartner, "")
            dr("Taetigkeit") = nz(anforderung.Taetigkeit, "")
            dr("Beruf") = nz(anforderung.Beruf, "")
            dr("Fachrichtung") = nz(anforderung.Fachrichtung, "")
            dr("Arbeitsaufgabe") = nz(anforderung.Arbeitsaufgabe, "")
            dr("Arbeitsorte") = nz(anforderung.Arbeitsorte, "")
            dr("Arbeitsmarkt") = nz(anforderung.Arbeitsmarkt, "")
            dr("EinzelneAufgaben") = dataToDB(anforderung.EinzelneAufgaben)
            dr("NotwendigeQualifikationen") = nz(anforderung.NotwendigeQualifikationen, "")
            dr("NotQualDetail") = nz(anforderung.NotQualDetail, "")
            dr("FormaleQualifikationen") = nz(anforderung.FormaleQualifikationen, "")
            dr("LohnGehalt") = nz(anforderung.LohnGehalt, "")
            dr("Arbeitsmittel") = dataToDB(anforderung.Arbeitsmittel)
            dr("BemerkungDatenerhebung") = dataToDB(anforderung.BemerkungDatenerhebung)

        End Sub

        ''' <summary>
        ''' Only the capability-specific columns. The owner link KID is not written by any transfer
        ''' in this class; on import, ProfileIDsSetzen rewrites it.
        ''' </summary>
        Protected Sub transferFaehigkeitToRow(ByVal dr As DataRow, ByVal faehigkeit As clsFaehigkeit)
            dr("Auftraggeber") = nz(faehigkeit.Auftraggeber, "")

            dr("Kostentraeger") = nz(faehigkeit.Kostentraeger, "")

            dr("ICD_Diagnose") = dataToDB(faehigkeit.ICD_Diagnose)
            dr("Hauptdiagnose") = dataToDB(faehigkeit.Hauptdiagnose)

            dr("Diagnose") = dataToDB(faehigkeit.Diagnose)
            dr("Untersuchungsgrund") = dataToDB(faehigkeit.Untersuchungsgrund)

            dr("BemerkungDatenerhebung") = dataToDB(faehigkeit.BemerkungDatenerhebung)
        End Sub

        ''' <summary>
        ''' A comparison stores a left (L) and a right (R) side: the two profile IDs, their license,
        ''' Stand, profile type, editor and change date, plus the anz* counters. On import,
        ''' VergleicheProfileIDsSetzen remaps LProfil and RProfil according to LProfilTyp and
        ''' RProfilTyp, so each pair must stay consistent.
        ''' </summary>
        Protected Sub transferVergleichToRow(ByVal dr As DataRow, _
                ByVal Vergleich As clsVergleich)
            dr("LProfil") = dataToDB(Vergleich.LProfil)
            dr("RProfil") = dataToDB(Vergleich.RProfil)

            dr("ProfilVergleichTyp") = dataToDB(Vergleich.profilVergleichTyp)
            ' The properties LAnzeigeW and RAnzeigeW are stored in the columns LAnzeige and
            ' RAnzeige.
            dr("LAnzeige") = dataToDB(Vergleich.LAnzeigeW)
            dr("RAnzeige") = dataToDB(Vergleich.RAnzeigeW)

            dr("anzHM") = dataToDB(Vergleich.anzHM)
            dr("anzHMUeber") = dataToDB(Vergleich.anzHMUeber)
            dr("anzHMUnter") = dataToDB(Vergleich.anzHMUnter)
            dr("anzDM") = dataToDB(Vergleich.anzDM)
            dr("anzDMUeber") = dataToDB(Vergleich.anzDMUeber)
            dr("anzDMUnter") = dataToDB(Vergleich.anzDMUnter)

            dr("LLizenz") = dataToDB(Vergleich.LLizenz)
            dr("RLizenz") = dataToDB(Vergleich.RLizenz)

            dr("LStand") = dataToDB(Vergleich.LStand)
            dr("RStand") = dataToDB(Vergleich.RStand)

            dr("LProfilTyp") = dataToDB(Vergleich.LProfilTyp)
            dr("RProfilTyp") = dataToDB(Vergleich.RProfilTyp)

            dr("LBearbeiter") = dataToDB(Vergleich.LBearbeiter)
            dr("RBearbeiter") = dataToDB(Vergleich.RBearbeiter)
            dr("LGeaendertAm") = dataToDB(Vergleich.LGeaendertAm)
            dr("RGeaendertAm") = dataToDB(Vergleich.RGeaendertAm)

        End Sub
#End Region

#Region "Export - Tabellen füllen"
        ''' <summary>
        ''' {0} and {1} are composite-format placeholders left in the SQL. getTableFromListe
        ''' receives the template together with the list, so the base class never fills them itself.
        ''' </summary>
        Public Sub fillDataSetExport(ByVal Klienten As clsLKlienten, _
                ByVal dsExport As System.Data.DataSet)


            Dim sql As String

            sql = "SELECT * FROM KlientenVSel"
            sql += " WHERE BID={0} AND KID IN ({1})"

            ' The DataSet table is named Klienten, which is the name the import side looks for
            ' with GibtEsTabelle and getTabelleFromTyp. Export and import table names have to stay
            ' identical.
            getTableFromListe(Klienten, sql, "Klienten", dsExport)

        End Sub

        ''' <summary>
        ''' Overridable, unlike the Klienten and Firmen variants. Fills two tables, the profiles and
        ''' their feature values. The value query joins on AID and filters on both BID and the ID
        ''' list, so values of profiles outside the list, or of another BID, are not exported.
        ''' </summary>
        Public Overridable Sub fillDataSetExport(ByVal Anforderungen As clsLAnforderungen, _
                ByVal dsExport As System.Data.DataSet)

            Dim sql As String

            sql = "SELECT * FROM AnforderungenVSel"
            sql += " WHERE BID={0} AND AID IN ({1})"

            getTableFromListe(Anforderungen, sql, "Anforderungen", dsExport)

            sql = "SELECT W.AID, W.MID, W.BModus, W.Wert, W.TextWert, W.Bemerkung"
            ' The source table name comes from getXMWerteTabelleFromTypForExport, which subclasses
            ' may override. The DataSet table is always named AMWerte, the name
            ' getXMWerteTabelleFromTyp returns on import.
            sql += " FROM " & getXMWerteTabelleFromTypForExport(meltenorObjektTyp.meltenorOTAnforderung) & " W, AnforderungenVSel A"
            sql += " WHERE W.Aid=A.Aid AND A.BID={0} AND W.AID IN ({1})"


            getTableFromListe(Anforderungen, sql, "AMWerte", dsExport)

        End Sub

        ''' <summary>
        ''' Same two-table pattern as the requirements export, joined on FID, with the values placed
        ''' in a DataSet table named FMWerte.
        ''' </summary>
        Public Overridable Sub fillDataSetExport(ByVal Faehigkeiten As clsLFaehigkeiten, _
                ByVal dsExport As System.Data.DataSet)

            Dim sql As String

            sql = "SELECT * FROM FaehigkeitenVSel"
            sql += " WHERE BID={0} AND FID IN ({1})"

            getTableFromListe(Faehigkeiten, sql, "Faehigkeiten", dsExport)

            sql = "SELECT W.FID, W.MID, W.BModus, W.Wert, W.TextWert, W.Bemerkung"
            sql += " FROM " & getXMWerteTabelleFromTypForExport(meltenorObjektTyp.meltenorOTFaehigkeit) & " W, FaehigkeitenVSel F"
            sql += " WHERE W.Fid=F.Fid AND F.BID={0} AND W.FID IN ({1})"

            getTableFromListe(Faehigkeiten, sql, "FMWerte", dsExport)

        End Sub

        ''' <summary>
        ''' Comparison values also carry LWert, RWert and BemerkungPV, which getLMerkmale later
        ''' reads back into the V feature classes, so the column list here must keep them.
        ''' </summary>
        Public Overridable Sub fillDataSetExport(ByVal Vergleiche As clsLVergleiche, _
                ByVal dsExport As System.Data.DataSet)

            Dim sql As String

            sql = "SELECT * FROM VergleicheVSel"
            sql += " WHERE BID={0} AND VID IN ({1})"

            getTableFromListe(Vergleiche, sql, "Vergleiche", dsExport)

            sql = "SELECT W.VID, W.MID, W.BModus, W.Wert, W.TextWert, W.LWert, W.RWert, W.Bemerkung, W.BemerkungPV"
            sql += " FROM " & getXMWerteTabelleFromTypForExport(meltenorObjektTyp.meltenorOTVergleich) & " W, VergleicheVSel V"
            sql += " WHERE W.Vid=V.Vid AND V.BID={0} AND W.VID IN ({1})"

            getTableFromListe(Vergleiche, sql, "VMWerte", dsExport)

        End Sub

        ''' <summary>
        ''' Exports only the company table. Requirements linked to a company are exported through
        ''' the Anforderungen overload.
        ''' </summary>
        Public Sub fillDataSetExport(ByVal Firmen As clsLFirmen, _
                ByVal dsExport As System.Data.DataSet)

            Dim sql As String

            sql = "SELECT * FROM FirmenVSel"
            sql += " WHERE BID={0} AND FIID IN ({1})"

            getTableFromListe(Firmen, sql, "Firmen", dsExport)
        End Sub
#End Region

#Region "Import - Dataset -> Datenbank"

        ''' <summary>
        ''' The four passes depend on each other. First every row gets an IDDB. Then references are
        ''' rewritten to those IDDB values while the old key columns are still there to search. Then
        ''' rows flagged import=0 are marked Deleted, and finally the tables are written. Moving the
        ''' IDs earlier would break remapping, because getNewObjektID searches the old keys.
        ''' </summary>
        Public Sub importDS(ByVal ds As DataSet)
            ' erst neue ID ermitteln und zuweisen
            ' !!! muß also bei allen Tabellen in der richtigen reihenfolge ausgeführt werden!!!
            importIDsErmitteln(ds)
            ' Runs before importZeilenLoeschen, so a reference can still be remapped to a company
            ' or client row that is marked Deleted in the next step.
            abhaengigkeitenMitNeuenIDs(ds)
            ' bereits existierende IDs löschen (aktuell nur Firmen und Klienten => wird immer überschrieben)
            importZeilenLoeschen(ds)
            ' The Firmen and Klienten rows deleted just before arrive here with RowState Deleted;
            ' importTabelle decides how such rows are treated.
            importDataset(ds)
            ds = Nothing
        End Sub

        ''' <summary>
        ''' Each of the five tables that exists in ds gets its missing IDDB values; a table that ds
        ''' lacks is skipped inside getIDsForImportTable.
        ''' </summary>
        Protected Sub importIDsErmitteln(ByVal ds As DataSet)
            getIDsForImportTable(ds, "Anforderungen")
            getIDsForImportTable(ds, "Faehigkeiten")
            getIDsForImportTable(ds, "Firmen")
            getIDsForImportTable(ds, "Klienten")
            getIDsForImportTable(ds, "Vergleiche")
        End Sub

        ''' <summary>
        ''' Every remapping step below searches the old key columns (AID, FID, FIID, KID, VID), so
        ''' all of them must run before moveIDDBtoID overwrites those columns. Each step writes only
        ''' reference columns, never the key column it searches, so their order among each other
        ''' does not change the result.
        ''' </summary>
        Protected Sub abhaengigkeitenMitNeuenIDs(ByVal ds As DataSet)
            ' doppelte IDs vergleiche setzen
            VergleicheProfileIDsSetzen(ds)
            ' Abhängigkeiten zwischen Profil und Firma / Klient  
            ProfileIDsSetzen(meltenorObjektTyp.meltenorOTAnforderung, ds)
            ProfileIDsSetzen(meltenorObjektTyp.meltenorOTFaehigkeit, ds)

            ' BLOB Tabellen
            XMWerteIDsSetzen(meltenorObjektTyp.meltenorOTAnforderung, ds)
            XMWerteIDsSetzen(meltenorObjektTyp.meltenorOTFaehigkeit, ds)
            XMWerteIDsSetzen(meltenorObjektTyp.meltenorOTVergleich, ds)

            ' IDs von IDDB auf ID kopieren
            moveIDDBtoID(ds)
        End Sub

        ''' <summary>
        ''' Rows whose import column is 0 are marked Deleted, not removed, and only Firmen and
        ''' Klienten are handled. Select("import=0") needs an import column in these tables; without
        ''' it the filter expression throws.
        ''' </summary>
        Protected Sub importZeilenLoeschen(ByVal ds As DataSet)
            ' alte Profile löschen
            Dim rows() As DataRow
            Dim row As DataRow

            'nicht gefundene Firmen löschen
            'alle restlichen werden überschrieben
            If GibtEsTabelle(ds, "Firmen") Then
                rows = ds.Tables("Firmen").Select("import=0")
                For Each row In rows
                    row.Delete()
                Next
            End If

            'nicht gefundene Klienten löschen
            'alle restlichen werden überschrieben

            If GibtEsTabelle(ds, "Klienten") Then
                rows = ds.Tables("Klienten").Select("import=0")
                For Each row In rows
                    row.Delete()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Runs the per-type field adaptation once for each of the five object types.
        ''' </summary>
        Protected Sub FelderAbaendern(ByVal ds As DataSet)
            FelderTabelleAbaendern(ds, meltenorObjektTyp.meltenorOTAnforderung)
            FelderTabelleAbaendern(ds, meltenorObjektTyp.meltenorOTFaehigkeit)
            FelderTabelleAbaendern(ds, meltenorObjektTyp.meltenorOTFirma)
            FelderTabelleAbaendern(ds, meltenorObjektTyp.meltenorOTKlient)
            FelderTabelleAbaendern(ds, meltenorObjektTyp.meltenorOTVergleich)
        End Sub

        Protected Sub FelderTabelleAbaendern(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)
            'Möglichkeit um Felder von Vorgängerversion in aktuelle Version anzupassen
            Exit Sub

        End Sub

        ''' <summary>
        ''' Owners first, then profiles, then comparisons, then value tables, so each table is
        ''' written after the tables whose IDs it refers to.
        ''' </summary>
        Protected Sub importDataset(ByVal ds As DataSet)
            ' erst Profile eintragen, dann XMWerte, da dort die IDs benötigt werden.
            ' Profile
            importTabelle(ds, meltenorObjektTyp.meltenorOTFirma)
            importTabelle(ds, meltenorObjektTyp.meltenorOTKlient)
            importTabelle(ds, meltenorObjektTyp.meltenorOTAnforderung)
            importTabelle(ds, meltenorObjektTyp.meltenorOTFaehigkeit)
            importTabelle(ds, meltenorObjektTyp.meltenorOTVergleich)
            ' BLOB Tabellen
            importTabelleXMWerte(ds, meltenorObjektTyp.meltenorOTAnforderung)
            importTabelleXMWerte(ds, meltenorObjektTyp.meltenorOTFaehigkeit)
            importTabelleXMWerte(ds, meltenorObjektTyp.meltenorOTVergleich)
        End Sub

        ''' <summary>
        ''' Overwrites each table's key column with IDDB. Afterwards the exported keys are gone from
        ''' the DataSet, and getNewObjektID can no longer map old references.
        ''' </summary>
        Protected Sub moveIDDBtoID(ByVal Ds As DataSet)
            ' ID kopieren
            Dim R As DataRow
            Dim Tablename As String
            ' Firmen
            Tablename = "Firmen"
            If GibtEsTabelle(Ds, Tablename) Then

                For Each R In Ds.Tables(Tablename).Rows
                    R("FIID") = R("IDDB")
                Next
            End If
            ' Klienten
            Tablename = "Klienten"
            If GibtEsTabelle(Ds, Tablename) Then
                For Each R In Ds.Tables(Tablename).Rows
                    R("KID") = R("IDDB")
                Next
            End If
            ' Anforderungen
            Tablename = "Anforderungen"
            If GibtEsTabelle(Ds, Tablename) Then

                For Each R In Ds.Tables(Tablename).Rows
                    R("AID") = R("IDDB")
                Next
            End If

            ' Fähigkeiten
            Tablename = "Faehigkeiten"
            If GibtEsTabelle(Ds, Tablename) Then
                For Each R In Ds.Tables(Tablename).Rows
                    R("FID") = R("IDDB")
                Next
            End If
            Tablename = "Vergleiche"
            ' Vergleiche
            If GibtEsTabelle(Ds, Tablename) Then
                For Each R In Ds.Tables(Tablename).Rows
                    R("VID") = R("IDDB")
                Next
            End If
        End Sub

        ''' <summary>
        ''' nz turns a DBNull IDDB into -1, so a missing IDDB and an explicit -1 both get a fresh
        ''' number from getID("RID"). Any other value, including 0, is kept. Example: three rows
        ''' with IDDB DBNull, 17 and -1 end up as new, 17, new.
        ''' </summary>
        Protected Sub getIDsForImportTable(ByVal ds As DataSet, ByVal Tabelle As String)
            Dim neueID As Integer
            Dim R As DataRow
            Dim id As Integer

            If GibtEsTabelle(ds, Tabelle) Then
                For Each R In ds.Tables(Tabelle).Rows

                    id = nz(R("IDDB"), -1)

                    ' Profile mit einer ID <> 0 besitzen alle schon eine Datenbank ID
                    ' diese können in ihrer vorhande Form importiert werden
                    ' neu Profile und Importprofile (ID = -1) müssen eine neue ID erhalten die
                    ' hier ermittelt wird.
                    If id = -1 Then
                        neueID = getID("RID")
                        ' der wert wird in die Spalte IDDB geschrieben. mit der IDDB kann die zeile immer eindeutig identifiziert werden
                        R("IDDB") = neueID
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' For Anforderungen it rewrites FIID; for any other type, in practice Faehigkeiten, it
        ''' rewrites KID. A reference that no row matches becomes -1, and every reference becomes -1
        ''' when the owner table is missing from ds.
        ''' </summary>
        Protected Sub ProfileIDsSetzen(ByVal typ As meltenorObjektTyp, ByVal ds As DataSet)
            Dim oldID As Integer
            Dim newID As Integer
            Dim r As DataRow

            If GibtEsTabelle(ds, getTabelleFromTyp(typ)) Then

                For Each r In ds.Tables(getTabelleFromTyp(typ)).Rows

                    If typ = meltenorObjektTyp.meltenorOTAnforderung Then
                        'Bei einer Anforderung wurde die FirmaID der Tabelle Aid entnommen.
                        oldID = r("FIID")

                        'Wenn IDDB = 0 gesetzt wurde, dann is das die neue FirmaID
                        'ansonsten die neue KlientenID
                        If oldID = 0 Then
                            newID = 0
                        Else
                            newID = getNewObjektID(meltenorObjektTyp.meltenorOTFirma, oldID, ds)
                        End If
                        r("FIID") = newID
                    Else
                        ' KID gets no special case for 0. It is looked up like any other value and
                        ' becomes -1 unless a Klienten row has KID 0.
                        oldID = r("KID")
                        newID = getNewObjektID(meltenorObjektTyp.meltenorOTKlient, oldID, ds)
                        r("KID") = newID
                    End If

                Next
            End If

        End Sub

        ''' <summary>
        ''' Value rows point at their profile by the old AID, FID or VID, and each is replaced by
        ''' that profile's IDDB. Values whose profile is not in ds end up with -1.
        ''' </summary>
        Protected Sub XMWerteIDsSetzen(ByVal typ As meltenorObjektTyp, ByVal ds As DataSet)
            Dim oldID As Integer
            Dim newID As Integer
            Dim r As DataRow

            If GibtEsTabelle(ds, getXMWerteTabelleFromTyp(typ)) Then

                For Each r In ds.Tables(getXMWerteTabelleFromTyp(typ)).Rows

                    If typ = meltenorObjektTyp.meltenorOTAnforderung Then
                        oldID = r("AID")
                        newID = getNewObjektID(typ, oldID, ds)
                        r("AID") = newID
                    ElseIf typ = meltenorObjektTyp.meltenorOTFaehigkeit Then
                        oldID = r("FID")
                        newID = getNewObjektID(typ, oldID, ds)
                        r("FID") = newID
                    ElseIf typ = meltenorObjektTyp.meltenorOTVergleich Then
                        oldID = r("VID")
                        newID = getNewObjektID(typ, oldID, ds)
                        r("VID") = newID
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Both sides of a comparison are remapped the same way: profile type 0 is searched in
        ''' Anforderungen, any other value in Faehigkeiten. Example: LProfil 12 with LProfilTyp 0
        ''' becomes the IDDB of the Anforderungen row whose AID is 12, or -1 if there is none.
        ''' </summary>
        Protected Sub VergleicheProfileIDsSetzen(ByVal ds As DataSet)
            Dim oldID As Integer
            Dim newID As Integer
            Dim ProfilTyp As Integer
            Dim r As DataRow
            Dim dat As DateTime

            If GibtEsTabelle(ds, "Vergleiche") Then

                For Each r In ds.Tables("Vergleiche").Rows

                    oldID = r("Lprofil")
                    ProfilTyp = r("LProfilTyp")
                    If ProfilTyp = 0 Then 'Anforderung
                        newID = getNewObjektID(meltenorObjektTyp.meltenorOTAnforderung, oldID, ds)
                    Else
                        newID = getNewObjektID(meltenorObjektTyp.meltenorOTFaehigkeit, oldID, ds)
                    End If
                    r("Lprofil") = newID

                    oldID = r("Rprofil")
                    ProfilTyp = r("RProfilTyp")
                    If ProfilTyp = 0 Then 'Anforderung
                        newID = getNewObjektID(meltenorObjektTyp.meltenorOTAnforderung, oldID, ds)
                    Else
                        newID = getNewObjektID(meltenorObjektTyp.meltenorOTFaehigkeit, oldID, ds)
                    End If
                    r("Rprofil") = newID

                    ' Change dates with a year before 1900 are replaced by the fixed literal
                    ' below; a default Date, whose year is 1, is one such case.
                    dat = r("LGeaendertAM")
                    If dat.Year < 1900 Then
                        r("LGeaendertAM") = #1/1/1900#
                    End If

                    dat = r("RGeaendertAM")
                    If dat.Year < 1900 Then
                        r("RGeaendertAM") = #1/1/1900#
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds a filter such as "AID=12" from the type's key column and returns the first
        ''' matching row's IDDB. It returns -1 when the table is missing or no row matches; with
        ''' duplicate old keys, the first match wins.
        ''' </summary>
        Protected Function getNewObjektID(ByVal typ As meltenorObjektTyp, _
                ByVal id As Integer, _
                ByVal ds As DataSet) As Integer

            ' ds.Tables with an unknown name yields Nothing, the same test GibtEsTabelle uses.
            If IsNothing(ds.Tables(getTabelleFromTyp(typ))) Then Return -1

            Dim result() As DataRow
            result = ds.Tables(getTabelleFromTyp(typ)).Select(getIDFormTyp(typ) & "=" & id.ToString)
            If result.Length > 0 Then
                Return result(0)("IDDB")
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' DataTableCollection lookup by name returns Nothing rather than throwing when no table
        ''' has that name.
        ''' </summary>
        Protected Function GibtEsTabelle(ByVal ds As DataSet, ByVal tabelle As String) As Boolean
            If ds.Tables(tabelle) Is Nothing Then
                Return False

            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Key column per type, used by getNewObjektID to build its filter; it must match the
        ''' columns moveIDDBtoID writes. A type outside the five yields Nothing.
        ''' </summary>
        Protected Function getIDFormTyp(ByVal typ As meltenorObjektTyp) As String
            Select Case typ
                Case meltenorObjektTyp.meltenorOTAnforderung
                    Return "AID"
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    Return "FID"
                Case meltenorObjektTyp.meltenorOTFirma
                    Return "FIID"
                Case meltenorObjektTyp.meltenorOTKlient
                    Return "KID"
                Case meltenorObjektTyp.meltenorOTVergleich
                    Return "VID"
            End Select
        End Function

        ''' <summary>
        ''' These names must equal the DataSet table names the export methods use, since the import
        ''' side finds tables only by these names.
        ''' </summary>
        Protected Function getTabelleFromTyp(ByVal typ As meltenorObjektTyp) As String
            Select Case typ
                Case meltenorObjektTyp.meltenorOTAnforderung
                    Return "Anforderungen"
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    Return "Faehigkeiten"
                Case meltenorObjektTyp.meltenorOTFirma
                    Return "Firmen"
                Case meltenorObjektTyp.meltenorOTKlient
                    Return "Klienten"
                Case meltenorObjektTyp.meltenorOTVergleich
                    Return "Vergleiche"
            End Select
        End Function

        ''' <summary>
        ''' Export can read its values from another table than the one named by
        ''' getXMWerteTabelleFromTyp; by default both are the same. The DataSet table names in the
        ''' export methods stay fixed either way.
        ''' </summary>
        Protected Overridable Function getXMWerteTabelleFromTypForExport(ByVal typ As meltenorObjektTyp) As String
            Return getXMWerteTabelleFromTyp(typ)
        End Function

        ''' <summary>
        ''' Only requirements, capabilities and comparisons have value tables; Firma and Klient fall
        ''' through and return Nothing.
        ''' </summary>
        Protected Overridable Function getXMWerteTabelleFromTyp(ByVal typ As meltenorObjektTyp) As String
            Select Case typ
                Case meltenorObjektTyp.meltenorOTAnforderung
                    Return "AMWerte"
                Case meltenorObjektTyp.meltenorOTFaehigkeit
                    Return "FMWerte"
                Case meltenorObjektTyp.meltenorOTVergleich
                    Return "VMWerte"
            End Select
        End Function
#End Region

#Region "wrapper for experienced users"

        ''' <summary>
        ''' The sample company is the one stored under FIID 0, read with read rights.
        ''' </summary>
        Public Function getBeispielFirma() As clsFirma
            Return getFirma(ObjektRecht.orLESEN, 0)
        End Function

        Public Function getFirma(ByVal recht As ObjektRecht, ByVal FIID As Integer) As clsFirma
            Dim FIIDs As Array = Array.CreateInstance(GetType(String), 1)
            FIIDs.SetValue(FIID.ToString, 0)
            ' The ID goes to the list loader as a one-element string array, and the result is
            ' taken back out of the returned list by the same FIID.
            Return getLFirmen(recht, FIIDs, "")(FIID)
        End Function

        Public Function getLFirmen(ByVal recht As ObjektRecht) As clsLFirmen
            Return getLFirmen(recht, Nothing, "")
        End Function

        ''' <summary>
        ''' Passes Nothing for the ID array and uses read rights, so only the where clause narrows
        ''' the result; the rights overload above passes an empty clause instead.
        ''' </summary>
        Public Function getLFirmen(ByVal WhereClause As String) As clsLFirmen
            Return getLFirmen(ObjektRecht.orLESEN, Nothing, WhereClause)
        End Function


        '-----------------Anforderungen----------------
        Public Function getBeispielProfil(ByVal AID As Integer) As clsAnforderung
            Dim AIDs As Array
            AIDs = Array.CreateInstance(GetType(String), 1)
            AIDs.SetValue(AID.ToString, 0)

            ' Passes getBeispielFirma as owner, so the lookup is limited to requirements of the
            ' sample company; getAnforderung passes no company.
            getBeispielProfil = getLAnforderungen(ObjektRecht.orLESEN, getBeispielFirma, AIDs, "")(AID)
        End Function

        Public Function getAnforderung(ByVal recht As ObjektRecht, ByVal AID As Integer) As clsAnforderung
            Dim AIDs As Array
            AIDs = Array.CreateInstance(GetType(String), 1)
            AIDs.SetValue(AID.ToString, 0)

            ' Same one-element string array pattern as getFirma, with no company restriction.
            Return getLAnforderungen(recht, Nothing, AIDs, "")(AID)
        End Function

        Public Function getLAnforderungen(ByVal recht As ObjektRecht, ByVal Firma As clsFirma) As clsLAnforderungen
            Return getLAnforderungen(recht, Firma, Nothing, "")
        End Function

        Public Function getLAnforderungen(ByVal WhereClause As String) As clsLAnforderungen
            Return getLAnforderungen(ObjektRecht.orLESEN, Nothing, Nothing, WhereClause)
        End Function

        '--------------Klienten---------------
        Public Function getKlient(ByVal recht As ObjektRecht, ByVal KID As Integer) As clsKlient
            Dim KIDs As Array
            KIDs = Array.CreateInstance(GetType(String), 1)
            KIDs.SetValue(KID.ToString, 0)

            ' The client is read back from the list by the same KID that was sent as a string.
            Return getLKlienten(recht, KIDs, "")(KID)
        End Function

        Public Function getLKlienten(ByVal recht As ObjektRecht) As clsLKlienten
            Return getLKlienten(recht, Nothing, "")
        End Function

        Public Function getLKlienten(ByVal WhereClause As String) As clsLKlienten
            Return getLKlienten(ObjektRecht.orLESEN, Nothing, WhereClause)
        End Function

        '------------------Faehigkeiten-----------------
        Public Function getFaehigkeit(ByVal recht As ObjektRecht, ByVal FID As Integer) As clsFaehigkeit
            Dim FIDs As Array
            FIDs = Array.CreateInstance(GetType(String), 1)
            FIDs.SetValue(FID.ToString, 0)

            ' Passes Nothing for the client, so only the ID and recht limit the lookup.
            Return getLFaehigkeiten(recht, Nothing, FIDs, "")(FID)
        End Function

        Public Function getLFaehigkeiten(ByVal recht As ObjektRecht, ByVal Klient As clsKlient) As clsLFaehigkeiten
            Return getLFaehigkeiten(recht, Klient, Nothing, "")
        End Function

        Public Function getLFaehigkeiten(ByVal WhereClause As String) As clsLFaehigkeiten
            Return getLFaehigkeiten(ObjektRecht.orLESEN, Nothing, Nothing, WhereClause)
        End Function

        '-----------------Vergleiche-----------------------
        Public Function getLVergleiche(ByVal WhereClause As String) As clsLVergleiche
            ' Read rights, no ID array and pvtNone as comparison type; the where clause is the
            ' only filter passed on.
            Return getLVergleiche(ObjektRecht.orLESEN, Nothing, WhereClause, clsVergleich.pvTyp.pvtNone)

        End Function

        Public Function getVergleich(ByVal recht As ObjektRecht, ByVal VID As Integer) As clsVergleich
            Dim VIDs As Array
            VIDs = Array.CreateInstance(GetType(String), 1)
            VIDs.SetValue(VID.ToString, 0)

            ' pvtNone is passed as comparison type, and the result is taken from the list by VID.
            Return getLVergleiche(recht, VIDs, "", clsVergleich.pvTyp.pvtNone)(VID)
        End Function

        Public Function getLVergleiche(ByVal recht As ObjektRecht, ByVal VergleichTyp As clsVergleich.pvTyp) As clsLVergleiche
            Return getLVergleiche(recht, Nothing, "", VergleichTyp)
        End Function


#End Region

#Region "getLMerkmale"
        ' Liste der Merkmale + infofelder / falls übergeben mit werten
        Protected Function getLMerkmale(ByVal Profil As clsProfil, _
                ByVal MerkmaleTemplate As clsLMerkmale, _
                ByVal MerkmaleWerte As DataView) As clsLMerkmale

            ' Fills the template tree in place and returns the same object. Each feature, and
            ' recursively its DetailListe, is attached to Profil. When MerkmaleWerte is given,
            ' each feature's stored value is found by MID with DataView.Find, which requires the
            ' view to be sorted on the MID column; otherwise Find throws.
            Dim i As Integer
            Dim Merkmal As clsMerkmal
            ' Prüfen ob der Profilbesitzer ein Suchbesitzer ist -> Notwendig für infofelderliste
            Dim SucheProfilID As Boolean = False
            ' For search owners (pbtSuche) LWert and RWert are not loaded below, and TextWert is
            ' also split into SuchWerte.
            If Not IsNothing(Profil.Besitzer) AndAlso Profil.Besitzer.Typ = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
                SucheProfilID = True
            End If


            For Each Merkmal In MerkmaleTemplate.GetValueList
                Merkmal.Profil = Profil
                If Not IsNothing(Merkmal.DetailListe) Then
                    ' The recursion passes the same DataView, so child features find their values
                    ' by MID in the same sort order.
                    Merkmal.DetailListe = getLMerkmale(Profil, Merkmal.DetailListe, MerkmaleWerte)
                End If
                If Not IsNothing(MerkmaleWerte) Then

                    ' Werte erfassen
                    i = MerkmaleWerte.Find(Merkmal.MID)


                    ' Find returns -1 when no row has this MID; the feature then keeps its
                    ' template values and only its State changes below.
                    If i > -1 Then
                        'vorbelegung Merkmal
                        Dim merkmalWert As DataRowView = MerkmaleWerte.Item(i)
                        With merkmalWert
                            Select Case Merkmal.Typ
                                Case mtMerkmalJN, mtVMerkmalJN
                                    ' Missing values fall back to the feature's NullWert. Yes/no
                                    ' and number features read Wert, text features read TextWert.
                                    Merkmal.Wert = nz(.Item("Wert"), Merkmal.NullWert)
                                Case mtMerkmalNr, mtVMerkmalNr
                                    Merkmal.Wert = nz(.Item("Wert"), Merkmal.NullWert)
                                Case mtMerkmalTxt, mtVMerkmalTxt
                                    Merkmal.Wert = nz(.Item("TextWert"), Merkmal.NullWert)
                            End Select

                            Select Case Merkmal.Typ
                                Case mtVMerkmalJN
                                    ' Implicit narrowing conversion: it throws an
                                    ' InvalidCastException if a feature reports mtVMerkmalJN but
                                    ' is of another class. getLMerkmaleTemplate builds the V
                                    ' classes for comparison profiles.
                                    Dim vmjn As clsVMerkmalJN = Merkmal

                                    If Not SucheProfilID Then
                                        vmjn.LWert = nz(.Item("LWert"), "").ToString
                                        vmjn.RWert = nz(.Item("RWert"), "").ToString
                                    End If

                                    vmjn.BemerkungPV = nz(.Item("BemerkungPV"), "").ToString

                                Case mtVMerkmalNr
                                    Dim vmn As clsVMerkmalNr = Merkmal

                                    If Not SucheProfilID Then
                                        vmn.LWert = nz(.Item("LWert"), "").ToString
                                        vmn.RWert = nz(.Item("RWert"), "").ToString
                                    End If

                                    vmn.BemerkungPV = nz(.Item("BemerkungPV"), "").ToString

                                Case mtVMerkmalTxt
                                    Dim vmtxt As clsVMerkmalTxt = Merkmal

                                    If Not SucheProfilID Then
                                        vmtxt.LWert = nz(.Item("LWert"), "").ToString
                                        vmtxt.RWert = nz(.Item("RWert"), "").ToString
                                    End If

                                    vmtxt.BemerkungPV = nz(.Item("BemerkungPV"), "").ToString
                            End Select

                            ' Wenn Profilbesitzer ein Suchbesitzer ist, dann haben wir alle notwendigen informationen, um
                            ' die Suchparameterliste aufzubauen
                            ' Textwert enthält idealerweise die selektierten Listenpunkte
                            ' Werte getrennt durch , in einer listbox
                            ' Radiobuttons sind immer ein Kreuzerl
                            If SucheProfilID AndAlso nz(.Item("TextWert"), "").ToString <> "" Then
                                ' TextWert is split on commas and inserted at the start of
                                ' SuchWerte, e.g. "2,5" gives "2" and "5". An empty TextWert
                                ' (no value chosen) adds none. SuchWerte is there because
                                ' getLMerkmaleTemplate creates it for search owners.
                                Merkmal.SuchWerte.InsertRange(0, nz(.Item("TextWert"), "").ToString.Split(",".ToCharArray))
                            End If

                            'hier nicht aber beim Suchprofil!!
                            Merkmal.Bemerkung = nz(.Item("Bemerkung"), "").ToString
                            'BModus beifügen
                            Merkmal.BModus = nz(.Item("Bmodus"), "").ToString

                        End With
                    End If

                End If
                ' State is reset after the assignments above, so a freshly loaded feature counts
                ' as not modified whether or not a stored value was found.
                Merkmal.State = clsBaseDbObject.ObjectState.osNotModified
            Next

            Return MerkmaleTemplate
        End Function

        ' Erstellt eine Liste der zu einem Profil vorhandenen Merkmale und Infofelder
        Protected Function getLMerkmaleTemplate(ByVal Profil As clsProfil, _
                ByVal aVaterMerkmal As clsMerkmal, _
                ByVal Merkmale As DataView) As clsLMerkmale

            ' Builds the feature tree recursively from one DataView. FindRows(VaterID) returns the
            ' rows whose parent equals VaterID, so the view must be sorted on the parent column. A
            ' call without a parent starts at parent 0 with a new list.
            Dim VaterID As Integer
            Dim LMerkmale As clsLMerkmale

            If IsNothing(aVaterMerkmal) Then
                VaterID = 0
                LMerkmale = New clsLMerkmale
            Else
                VaterID = aVaterMerkmal.MID
                ' Children are added to the parent's existing DetailListe, so the recursive call
                ' returns that same list object.
                LMerkmale = aVaterMerkmal.DetailListe
            End If


            Dim Merkmal As clsMerkmal
            Dim tMerkmal As DataRowView

            Dim sTyp As String

            For Each tMerkmal In Merkmale.FindRows(VaterID)
                With tMerkmal
                    ' Typ is compared in lower case: zahl gives number features, jn yes/no
                    ' features and text text features. Comparison profiles get the V variants of
                    ' each.
                    sTyp = LCase(.Item("Typ").ToString)
                    If sTyp = "zahl" Then
                        Select Case Profil.Typ
                            Case clsProfil.ProfilTyp.ptVergleich
                                Merkmal = New clsVMerkmalNr(Profil, aVaterMerkmal)

                            Case Else
                                Merkmal = New clsMerkmalNr(Profil, aVaterMerkmal)

                        End Select

                        ' CInt on Min and Max has no nz, so number rows need both columns filled;
                        ' a DBNull there throws.
                        CType(Merkmal, clsMerkmalNr).Min = CInt(.Item("Min"))
                        CType(Merkmal, clsMerkmalNr).Max = CInt(.Item("Max"))

                        If nz(.Item("Beschriftung"), "").ToString <> "" Then
                            ' Number labels are split on colons, yes/no and text labels on
                            ' semicolons. For example "a:b" gives two labels for a number feature
                            ' but one label for a text feature.
                            Merkmal.Beschriftung = Split(nz(.Item("Beschriftung")).ToString, ":")
                        End If

                    ElseIf sTyp = "jn" Then
                        Select Case Profil.Typ
                            Case Is = clsProfil.ProfilTyp.ptVergleich
                                Merkmal = New clsVMerkmalJN(Profil, aVaterMerkmal)
                            Case Else
                                Merkmal = New clsMerkmalJN(Profil, aVaterMerkmal)
                        End Select

                        If nz(.Item("Beschriftung"), "").ToString <> "" Then
                            Merkmal.Beschriftung = Split(.Item("Beschriftung").ToString, ";")
                        End If

                    ElseIf sTyp = "text" Then
                        Select Case Profil.Typ
                            Case Is = clsProfil.ProfilTyp.ptVergleich
                                Merkmal = New clsVMerkmalTxt(Profil, aVaterMerkmal)
                            Case Else
                                Merkmal = New clsMerkmalTxt(Profil, aVaterMerkmal)
                        End Select

                        If nz(.Item("Beschriftung"), "").ToString <> "" Then
                            Merkmal.Beschriftung = Split(nz(.Item("Beschriftung")).ToString, ";")
                        End If
                    End If

                    If Not IsNothing(Profil.Besitzer) AndAlso Profil.Besitzer.Typ = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
                        ' Search owners get an empty SuchWerte list here; getLMerkmale later
                        ' inserts the split TextWert entries into it.
                        Merkmal.SuchWerte = New ArrayList
                    End If

                    Merkmal.MID = CInt(.Item("MID"))
                    Merkmal.State = clsBaseDbObject.ObjectState.osLoad

                    Merkmal.Bogen = clsLMerkmale.stringToBogenId(nz(.Item("Bogen"), "").ToString)
                    ' Lfdnr is passed through nz without a fallback before CInt, while MelbaLfdNr
                    ' falls back to -1 when DBNull.
                    Merkmal.BogenLfdnr = CInt(nz(.Item("Lfdnr")))

                    Merkmal.BogenLfdnr(True) = CInt(nz(.Item("MelbaLfdNr"), -1))
                    Merkmal.Gruppe = nz(.Item("Gruppe"), "").ToString
                    Merkmal.Gruppe(True) = nz(.Item("MelbaGruppe"), "").ToString
                    Merkmal.GruppeHelpId = nz(.Item("GruppeHelpID"), "").ToString
                    Merkmal.Merkmalname = nz(.Item("Merkmalname"), "").ToString
                    Merkmal.Merkmalname(True) = nz(.Item("MerkmalnameMelba"), "").ToString
                End With

                ' Builds the children before this feature is added to its parent's list, so the
                ' whole subtree exists when the list entry appears.
                Merkmal.DetailListe = getLMerkmaleTemplate(Profil, Merkmal, Merkmale)

                ' The list is keyed by MID, the same key getLMerkmale uses to find the stored
                ' value of each feature.
                LMerkmale.add(Merkmal.MID, Merkmal)
            Next

            Return LMerkmale

        End Function


        ''' <summary>
        ''' Routes a search to the list loader for its type, each time passing the where clause S
        ''' builds for this adapter. Sample-profile searches are further limited to requirements of
        ''' the sample company, and a type outside the six cases returns Nothing.
        ''' </summary>
        Public Function suchen(ByVal S As clsSuche) As clsLBaseDBObject

            Select Case S.Typ
                Case SuchTyp.stFirma
                    Return getLFirmen(S.WhereClause(Me))

                Case SuchTyp.stAnforderung
                    Return getLAnforderungen(S.WhereClause(Me))

                Case SuchTyp.stBeispielProfile
                    Return getLAnforderungen(ObjektRecht.orLESEN, getBeispielFirma, Nothing, S.WhereClause(Me))

                Case SuchTyp.stKlient
                    Return getLKlienten(S.WhereClause(Me))

                Case SuchTyp.stFaehigkeit
                    Return getLFaehigkeiten(S.WhereClause(Me))

                Case SuchTyp.stVergleich
                    Return getLVergleiche(S.WhereClause(Me))

            End Select

        End Function

#End Region

        ''' <summary>
        ''' Schließen der Datenbankverbindung, freigeben von Ressourcen
        ''' </summary>
        ''' <remarks>Grundsätzlich im Destruktor der Klasse aufgerufen, jedoch auch
        ''' ausserhalb verfügbar, wenn eine frühzeitige trennung der Verbindung notwendig
        ''' ist. </remarks>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            ' close commits any transaction that is still open, so work meant to be discarded must
            ' be rolled back before Dispose.
            If Not IsNothing(_Verbindung) Then
                close()
            End If

        End Sub

        Protected MustOverride Function doSql(ByVal sql As String) As Integer

        Protected MustOverride Function doSql_T(ByVal sql As String) As Integer

        ''' <summary>
        ''' Ausführen SQL ohne Rückgabe, innerhalb oder ausserhalb einer
        ''' Transaktion.
        ''' </summary>
        ''' <param name="sql">auszuführende SQL-Anweisung</param>
        ''' <remarks>Innerhalb einer Transaktion zu verwenden.
        ''' Der Transaktionsstart ist vorher mit startTransaction abzusetzen
        ''' </remarks>
        Protected MustOverride Function doSqlScalar_T(ByVal sql As String) As String

        Public MustOverride Function getDTBranchen() As DataTable
        ''' <summary>
        ''' getIDsForImportTable calls this with "RID" once for each import row that needs a new
        ''' IDDB.
        ''' </summary>
        Protected MustOverride Function getID(ByVal id As String) As Integer

        Protected MustOverride Function getTypFromRID_T(ByVal rid As Integer) As meltenorObjektTyp

#Region "BaumMenü"
        Public MustOverride Function getOrdner() As clsTreeNode
        Public MustOverride Sub getChildren(ByRef node As clsTreeNode, ByRef dt As DataTable)
        Public MustOverride Sub saveOrdner(ByVal dt As DataTable)
#End Region

#Region "Rechte verwalten"
        Public MustOverride Function getRecht_T(ByVal rid As Integer, ByVal bid As Integer) As ObjektRecht

        Public MustOverride Sub addRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)

        Public MustOverride Sub saveRecht_T(ByVal rid As Integer, ByVal bid As Integer, ByVal recht As ObjektRecht)

        Public MustOverride Sub deleteRecht_T(ByVal rid As Integer, ByVal bid As Integer)

        Public MustOverride Function anzahlRecht_T(ByVal rid As Integer, ByVal recht As ObjektRecht) As Integer

        Public MustOverride Sub setRechteBeispielprofile()

#End Region

#Region "Rechteverwaltung"
        Public MustOverride Function getRechtverwaltung(ByVal bid As Integer, _
                ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung

        Protected MustOverride Function getRechtverwaltung_T(ByVal bid As Integer, _
                    ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung

        Public MustOverride Function saveRechtverwaltung(ByVal rv As clsRechteverwaltung) As Boolean
#End Region

#Region "Login / Benutzer"
        Public MustOverride Function login(ByVal LoginInfo As strLoginInfo) As clsBenutzer

        Public MustOverride Sub logout()

        Public MustOverride Function loginAendern(ByVal KennwortNeu As String, ByVal KennwortAlt As String) As Boolean
        Public MustOverride Function getBenutzerListe() As DataTable
        Public MustOverride Function getBenutzer(ByVal bid As Integer) As clsBenutzer
        Public MustOverride Function setBenutzerSprache(ByVal sprache As String) As Boolean
        Public MustOverride Function addBenutzer(ByRef BB As clsBenutzer) As Boolean
        Public MustOverride Function createAdmin(ByRef BB As clsBenutzer) As Boolean
        Public MustOverride Function speicherBenutzer(ByRef BB As clsBenutzer) As Boolean
        Public MustOverride Function deleteBenutzer(ByRef BB As clsBenutzer) As Integer

#End Region

#Region "Misc"
        ''' <summary>
        ''' Called by every fillDataSetExport overload with an SQL template holding {0} and {1} and
        ''' with the name of the DataSet table to fill.
        ''' </summary>
        Public MustOverride Sub getTableFromListe(ByVal liste As clsLBaseDBObject, _
                    ByVal sql As String, _
                    ByVal TabellenName As String, _
                    ByVal DS As DataSet)

        ''' <summary>
        ''' Called by importDataset once per object type, after IDs were moved into the key columns
        ''' and unmatched Firmen and Klienten rows were marked Deleted.
        ''' </summary>
        Protected MustOverride Sub importTabelle(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)

        ''' <summary>
        ''' Called after all five importTabelle calls, so the profile rows the values point to are
        ''' written first.
        ''' </summary>
        Protected MustOverride Sub importTabelleXMWerte(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)

#End Region

#Region "Main Profile"
        ''' <summary>
        ''' Loader behind getFirma, getBeispielFirma, both short getLFirmen overloads and suchen;
        ''' FIIDs holds ID strings or is Nothing.
        ''' </summary>
        Public MustOverride Function getLFirmen( _
                    ByVal recht As ObjektRecht, _
                    ByVal FIIDs As Array, _
                    ByVal WhereClause As String) _
                    As clsLFirmen

        ''' <summary>
        ''' Loader behind getAnforderung, getBeispielProfil and the shorter overloads; Firma is the
        ''' sample company for sample lookups and Nothing otherwise.
        ''' </summary>
        Public MustOverride Function getLAnforderungen( _
                    ByVal Rechte As ObjektRecht, _
                    ByVal Firma As clsFirma, _
                    ByVal AIDs As Array, _
                    ByVal WhereClause As String) _
                    As clsLAnforderungen

        Public MustOverride Function getLKlienten( _
                    ByVal recht As ObjektRecht, _
                    ByVal KIDs As Array, _
                    ByVal WhereClause As String) _
                    As clsLKlienten

        Public MustOverride Function getLFaehigkeiten( _
                    ByVal Rechte As ObjektRecht, _
                    ByVal Klient As clsKlient, _
                    ByVal FIDs As Array, _
                    ByVal WhereClause As String) _
                    As clsLFaehigkeiten

        ''' <summary>
        ''' Loader behind getVergleich and both shorter overloads, which pass pvtNone unless the
        ''' caller supplies a comparison type.
        ''' </summary>
        Public MustOverride Function getLVergleiche( _
                    ByVal recht As ObjektRecht, _
                    ByVal VIDs As Array, _
                    ByVal WhereClause As String, _
                    ByVal VergleichTyp As clsVergleich.pvTyp) _
                    As clsLVergleiche

        Public MustOverride Function getLMerkmale(ByVal Profil As clsProfil) As clsLMerkmale


        ''' <summary>
        ''' createBeispielfirma stores the sample company through this overload.
        ''' </summary>
        Public MustOverride Function add(ByVal ProfilBesitzer As clsProfilBesitzer) As Boolean
        Public MustOverride Function add(ByVal profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
        Protected MustOverride Function add_T(ByVal Profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
        Public MustOverride Function save(ByVal profilbesitzer As clsProfilBesitzer) As Boolean
        Public MustOverride Function save(ByVal profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
        Public MustOverride Function delete(ByVal Profilbesitzer As clsProfilBesitzer) As Boolean
        Public MustOverride Function delete(ByVal Profil As clsProfil) As Boolean

#End Region

#Region "Suche"
        Public MustOverride Sub getSuchKriterien(ByVal S As clsSuche)

        Public MustOverride Function save(ByVal S As clsSuche) As Boolean

#End Region

        ''' <summary>
        ''' liefert den Wert eines Merkmals für das angegebene Profil
        ''' </summary>
        Public MustOverride Function getMerkmalWert(ByVal Profil As clsProfil, ByVal MID As Integer) As Object

        Public MustOverride Function clone() As clsDbAdapter
        ''' <summary>
        ''' Einen Parameter für die Datenbankklasse setzen oder aus dieser auslesen.
        ''' </summary>
        ''' <param name="Name">Name des Parameters.</param>
        ''' <param name="aDefault">Standardwert wenn der Parameter nicht existiert.</param>
        Default Public MustOverride Property Parameter(ByVal Name As String, ByVal aDefault As String) As String

        Public MustOverride Function dateToWhereString(ByVal D As Date) As String

        ' true = Wenn doppelte Anmeldung zulässig sein soll.
        Public Property DoppelteAnmeldung() As Boolean
            Get
                ' Only the exact stored text True, after trimming, counts as set. Value.ToString
                ' writes True or False, so stored values round-trip, while stored text such as
                ' "true" or "1" reads as False.
                Return Trim(Parameter("DoppelteAnmeldung", "False")) = "True"
            End Get

            Set(ByVal Value As Boolean)
                Parameter("DoppelteAnmeldung", "False") = Value.ToString
            End Set
        End Property
        ' true = Wenn die Alten alten Profile aus ORACLE kopiert sind.
        Public Property AlteDatenImportiert() As Boolean
            Get
                ' Same rule as DoppelteAnmeldung: only the trimmed text True reads as set, and an
                ' absent parameter reads as False.
                Return Trim(Parameter("AlteDatenImportiert", "False")) = "True"
            End Get

            Set(ByVal Value As Boolean)
                Parameter("AlteDatenImportiert", "False") = Value.ToString
            End Set
        End Property

        Public Property AltImportHash() As String
            Get
                ' Trimmed on read; an absent parameter reads as an empty string.
                Return Trim(Parameter("AltImportHash", ""))
            End Get

            Set(ByVal Value As String)
                Parameter("AltImportHash", "") = Value
            End Set
        End Property

    End Class
End Namespace
