''' <summary>
''' Builds an in-memory catalogue that maps message keys to German display texts, held in one
''' DataTable with a string key column IDText and a string text column MeldungText. The constructor
''' creates the columns, makes IDText the primary key and only then calls erzeugeMeldungen, which
''' passes each key/text pair to addRow. Because the key exists before any row is added, a repeated
''' key makes the constructor throw rather than store two rows. Texts can contain composite-format
''' placeholders such as {0}, HTML bold tags or carriage returns, and the last group is keyed by
''' database error numbers. Nothing in this class changes the table after the constructor, and
''' callers reach it through the public dtMeldungen field.
''' </summary>
Public Class clsMeldungen

    ''' <summary>
    ''' The catalogue itself. It is created and filled inside New, so an instance that was
    ''' constructed without an exception already holds every entry added in erzeugeMeldungen.
    ''' </summary>
    Public dtMeldungen As DataTable

    ''' <summary>
    ''' The order inside is required: columns first, then the primary key, then the data, so every
    ''' added row is checked against the key.
    ''' </summary>
    Public Sub New()

        ' "Meldungen" is only the table's name. Lookups go through the IDText column, not through
        ' this name.
        dtMeldungen = New DataTable("Meldungen")
        ' Both columns are typed String. Placeholder texts such as "Firmen {0}" are therefore
        ' stored unformatted and are filled in only by whoever formats them later.
        Dim IDText As DataColumn = New DataColumn("IDText", GetType(String))
        Dim meldungText As DataColumn = New DataColumn("MeldungText", GetType(String))

        dtMeldungen.Columns.Add(IDText)
        dtMeldungen.Columns.Add(meldungText)

        ' Only slot 0 is assigned, and the key built from this array is the single column IDText.
        Dim PrimaryKeyColumns(1) As DataColumn
        PrimaryKeyColumns(0) = IDText

        ' Setting the primary key adds a uniqueness constraint on IDText and lets rows be found by
        ' key, for example Rows.Find("FMFehler"). The table belongs to no DataSet, so
        ' CaseSensitive keeps its default of False and keys compare without regard to case.
        ' "mprofil" finds the row stored as "MProfil", and adding both would count as a duplicate.
        dtMeldungen.PrimaryKey = PrimaryKeyColumns
        ' This runs after the key is set so that each addRow is checked against it. If any call
        ' throws, the exception leaves New and no instance is produced.
        erzeugeMeldungen()
    End Sub

    ''' <summary>
    ''' Adds every entry in source order. Row order in the table follows the call order, but lookups
    ''' go by key, so position matters only to code that iterates the rows. Keys are plain strings,
    ''' so a key misspelt at the lookup site simply finds no row instead of failing at compile time.
    ''' </summary>
    Private Sub erzeugeMeldungen()

        'alle Meldungen, bei denen %-Zeichen vorkommen, sind in Test-Ausgabe-Klasse
        'ebenso alle Hilfetexte, bzw. Texte mit ^-Zeichen
        addRow("FMBeispielprofilFirmaIstNichtVorhanden", "Beispielfirma ist nicht vorhanden.")
        addRow("FMFehler", "Fehler")
        addRow("FMFehlerDatum", "Fehler im Datum")
        addRow("FMRechteverletzung", "Rechteverletzung")

        'Benutzer anmelden
        addRow("FMKennwortFehlt", "Das Kennwort fehlt.")
        ' Its text is shorter than the one for FMIhrKontoIstGesperrt below. The two are separate
        ' keys, so each caller gets the wording of the key it asks for.
        addRow("FMKontoIstGesperrt", "Das Konto ist gesperrt.")
        addRow("FMKennwortbestaetigungfehlgeschlagen", "Kennwortbestätigung fehlgeschlagen")
        addRow("FMKennwortMussMindestensAus6ZeichenBestehen", "Kennwort muss mindestens aus 6 Zeichen bestehen.") 'nicht komplex
        addRow("FMKennwortMussMindestensAus8ZeichenBestehen", "Kennwort muss mindestens aus 8 Zeichen bestehen.") 'komplex
        addRow("FMKennwortEntsprichtDenKomplexAnforderungenNicht", "Kennwort entspricht nicht den Sicherheitsanforderungen.")
        addRow("FMKennwortIstZuKurz", "Kennwort ist zu kurz")
        addRow("FMIhreSoftwareLizenzIstNichtGueltig", "Ihre Softwarelizenz ist nicht gültig.")
        addRow("FMIhreDatenbankLizenzIstNichtGueltig", "Ihre Datenbanklizenz ist nicht gültig.")
        addRow("FMBenutzerIDFehlt", "Die BenutzerID fehlt.")
        ' Each doubled quote inside the literal becomes one quote character, so the stored text
        ' reads "Gültig bis" ist abgelaufen. with the label in quotes.
        addRow("FMGueltigBisIstAbgelaufen", """Gültig bis"" ist abgelaufen.")
        addRow("FMParameterDateiNichtMehrGueltig", "Die Parameterdatei ist nicht mehr gültig.")
        addRow("FMIhrKontoIstGesperrt", "Ihr Konto ist gesperrt. Wenden Sie sich bitte an Ihren Administrator.")
        addRow("FMIhrKontoIstNichtMehrGueltig", "Ihr Konto ist nicht mehr gültig.")
        addRow("FMAnzahlDerFalschenVersucheIstUeberschrittet", "Die Anzahl der falschen Versuche ist überschritten.")
        addRow("FMIhreEingabeIstUngueltig", "Ihre Eingabe ist ungültig.")
        addRow("FMKennwortIstFalsch", "Kennwort ist falsch.")
        addRow("FMAltesUndNeuesKennwortSindGleich", "Altes und neues Kennwort sind gleich.")
        addRow("FMBenutzerExistiertNicht", "Benutzer existiert nicht.")
        addRow("FMBittefuellenSiealleFelderaus", "Bitte füllen Sie alle erforderlichen Felder aus.")
        addRow("FMAdminIDIstZuKurz", "BenutzerID des Administrators sollte mindestens 6 Zeichen haben.")

        'MeltenorRechte
        addRow("FMObjektIstNothing", "Objekt ist nicht vorhanden.")
        addRow("FMEigenschaftIstNichtGefunden", "Eigenschaft kann nicht gefunden werden.")
        addRow("FMEigenschaftKannNichtGelesenWerden", "Eigenschaft kann nicht gelesen werden.")
        addRow("FMEigenschaftKannNichtGeschriebenWerden", "Eigenschaft kann nicht geschrieben werden.")
        addRow("FMAenderungenKonntenNichtGespeichertWerden", "Änderungen konnten nicht gespeichert werden.")
        addRow("FMBesitzKonnteNichtUebergebenWerden", "Besitz konnte nicht übergeben werden.")
        ' The range 0 to 100 appears only in the text. Nothing in this class checks a number
        ' against it.
        addRow("FMBitteEineZahlZwischen0und100eingeben", "Bitte eine Zahl zwischen 0 und 100 für Grad der Behinderung eingeben.")
        addRow("FMKeinAuswahl", "Es wurde nichts ausgewählt.")
        addRow("FMFehlerElementMitDieserBezeichnungBereitsVorhanden", "Fehler: Element mit dieser Bezeichnung ist bereits vorhanden.")

        'Classic-ASP-Seiten
        addRow("MUnzureichendeRechte", "Unzureichende Rechte")
        addRow("FMKeineSuchKriterienWurdenGespeichert", "Es wurden keine Suchkriterien gespeichert.")
        addRow("FMSuchKriterienSindLeer", "Es gibt kein Suchkriterium.")
        addRow("FMNichtsGefunden", "Es wurde nichts gefunden.")
        ' This has the same text as FMKeinAuswahl. Texts may repeat freely because only IDText is
        ' constrained.
        addRow("FMNichtsAusgewaehlt", "Es wurde nichts ausgewählt.")
        ' The text takes two placeholders, a number at {0} and a plural noun at {1}. Formatting it
        ' with 500 and "Firmen" gives "Es sind mehr als 500 Firmen. Bitte geben Sie ...".
        addRow("MUeberfuellt", "Es sind mehr als {0} {1}. Bitte geben Sie Suchkriterien ein, um die Auswahl genauer zu spezifizieren.")
        addRow("MLeereKriterienAusBlenden", "Leere Kriterien ausblenden")
        addRow("MLeereKriterienEinBlenden", "Leere Kriterien einblenden")
        ' The MBereich labels repeat the wording of MFirmen, MKlienten and so on, but they are
        ' separate keys, so either can be reworded without affecting the other.
        addRow("MBereichFirmen", "Firmen")
        addRow("MBereichAnforderungen", "Anforderungen")
        addRow("MBereichBeispielprofile", "Beispielprofile")
        addRow("MBereichKlienten", "Klienten")
        addRow("MBereichFaehigkeiten", "Fähigkeiten")
        addRow("MBereichVergleiche", "Vergleiche")
        addRow("MErweiterteSucheEinblenden", "Erweiterte Suche einblenden")
        addRow("MErweiterteSucheAusblenden", "Erweiterte Suche ausblenden")

        addRow("FMFehlerInMerkmale", "Falsche Eingabe in der Merkmalliste.")
        addRow("FMSieSindSchonAngemeldet", "Sie sind schon angemeldet.")
        addRow("FMSieSindVomAdministratorAbgemeldet", "Sie sind vom Administrator abgemeldet.")
        addRow("FMIhrKontoIstBesetzt", "Ihr Konto ist besetzt.")

        addRow("MSieSollenZuerstDatenSpeichern", "Bitte speichern Sie die Daten.")
        addRow("MDatenwurdengespeichert", "Daten wurden gespeichert.")
        addRow("MAenderungenwurdengespeichert", "Änderungen wurden gespeichert.")
        addRow("MSicherVergleichLoeschen", "Sind Sie sicher, dass Sie folgende Vergleiche löschen wollen?")
        addRow("MVergleichWurdeAngelegt", "Vergleich wurde gespeichert.")
        addRow("MVergleichWurdeGespeichert", "Vergleich wurde gespeichert.")
        addRow("MVergleicheWurdenGeloescht", "Vergleiche wurden gelöscht.")
        addRow("MVergleichWurdeGeloescht", "Vergleich wurde gelöscht.")
        ' {0} takes the number of selected objects. For example, 3 gives "3 Objekte für Export
        ' ausgewählt.", and the next key works the same way.
        addRow("MAnzahlObjekteFuerExport", "{0} Objekte für Export ausgewählt.")
        addRow("MAnzahlObjekteFuerRechte", "{0} Objekte für Rechtevergabe ausgewählt.")
        addRow("MBitteMindestensEineBenutzerIDAngeben", "Bitte mindestens eine BenutzerID angeben.")

        ' Because this row and MFirmaWurdeGespeichert hold identical text, the user cannot tell
        ' from the notice whether a company was created or updated.
        addRow("MFirmaWurdeAngelegt", "Firma wurde gespeichert.") ' selbe Meldung wie "Firma wurde gespeichert"
        addRow("MFirmaWurdeGespeichert", "Firma wurde gespeichert.")
        addRow("MFirmaWurdeGeloescht", "Firma wurde gelöscht.")
        addRow("MKlientWurdeAngelegt", "Klient wurde gespeichert.") ' selbe Meldung wie "Klient wurde gespeichert"
        addRow("MKlientWurdeGespeichert", "Klient wurde gespeichert.")
        addRow("MKlientWurdeGeloescht", "Klient wurde gelöscht.")

        addRow("MBitteMindestensEinObjektAuswaehlen", "Bitte mindestens ein Objekt auswählen.")
        addRow("MBitteMindestensEinProfilAuswaehlen", "Bitte mindestens ein Profil auswählen.")
        addRow("MBitteProfileWaehlen", "Bitte Profile wählen.")
        addRow("MEswurdenXObjekteuebergeben", "Es wurden {0} Objekte übergeben.")
        addRow("MDoppelteAnmeldungIstErlaubt", "Doppelte Anmeldung ist erlaubt.")
        addRow("MDoppelteAnmeldungIstNichtErlaubt", "Doppelte Anmeldung ist nicht erlaubt.")
        ' vbCr inserts a lone carriage return, not a CR/LF pair, so the text breaks into three
        ' lines only where the output honours CR. {0} takes the idle minutes: 20 gives "Hinweis:
        ' Wenn Sie 20 Minuten keine Aktion vornehmen,".
        addRow("MHinweisWillkommen", "Hinweis: Wenn Sie {0} Minuten keine Aktion vornehmen," & vbCr & "meldet der Server Sie automatisch ab" & vbCr & "und Sie müssen sich beim nächsten Zugriff erneut anmelden.")

        addRow("MTemporaereVergleichergebnisse", "Temporäre Vergleichsergebnisse")
        addRow("MVerfuegbareProfilvergleiche", "Verfügbare Profilvergleiche")

        addRow("MAdminAnlegen", "Administrator anlegen")
        addRow("MBenutzerAnlegen", "Benutzer anlegen")
        addRow("MAdminBearbeiten", "Administrator bearbeiten")
        addRow("MBenutzerBearbeiten", "Benutzer bearbeiten")

        addRow("MProfilGeaendert", "Profil wurde geändert")
        addRow("MProfilNichtVerfügbar", "Profil ist nicht verfügbar")

        addRow("MAnforderungsprofil", "Anforderungsprofil")
        addRow("MBeispielprofil", "Beispielprofil")
        addRow("MMerkmale", "Merkmale")
        addRow("MProfil", "Profil")
        addRow("MProfilFaehigkeitsDaten", "Fähigkeitsprofildaten")
        addRow("MDrucken", "Druckversion")
        addRow("MErgebnisseDrucken", "Ergebnisprotokoll")
        addRow("MErgebnisseVerlaufDrucken", "Ergebnispro. (im Verl.)")
        addRow("MAnforderung", "Anforderung")
        addRow("MAnforderungen", "Anforderungen")
        addRow("MAnforderungsprofileAnzahl", "Anforderungsprofile {0}")
        addRow("MAnforderungsprofile", "Anforderungsprofile")
        addRow("MFaehigkeitsprofile", "Fähigkeitsprofile")
        addRow("MFaehigkeit", "Fähigkeit")
        addRow("MFaehigkeiten", "Fähigkeiten")

        addRow("MFaehigkeitsprofileAnzahl", "Fähigkeitsprofile {0}")

        addRow("MFirma", "Firma")
        addRow("MFirmen", "Firmen")
        addRow("MFirmenAnzahl", "Firmen {0}")
        addRow("MKlient", "Klient")
        addRow("MKlienten", "Klienten")
        addRow("MKlientenAnzahl", "Klienten {0}")
        addRow("MVergleich", "Vergleich")
        addRow("MVergleiche", "Vergleiche")
        addRow("MVergleicheAnzahl", "Vergleiche {0}")
        addRow("MExport", "Export")
        addRow("MExportBeispielprofile", "Export Beispielprofile")
        addRow("MExportBeispielprofileVorschlaege", "Export Beispielprofile Vorschläge")
        addRow("MOrdner", "Ordner")
        addRow("MBerechtigungen", "Berechtigungen")
        addRow("MKontextHilfe", "Kontexthilfe einblenden")
        addRow("MKontextHilfeAus", "Kontexthilfe ausblenden")

        'bereinigte Oherflaeche nach 2004-07
        addRow("MStand", "Stand")
        addRow("MFirmaAbteilung", "FirmaAbteilung")
        addRow("MOrt", "Ort")
        addRow("MVorname", "Vorname")
        addRow("MZuname", "Zuname")
        addRow("MTaetigkeit", "Tätigkeit")
        ' These texts equal MProfil1 and MProfil2 further down, but they are kept under their own
        ' keys.
        addRow("MLAnzeige", "Profil 1")
        addRow("MRAnzeige", "Profil 2")
        addRow("MAlle", "Alle")

        addRow("MLetzterLogin", "Letzter Login")
        addRow("MBenutzer", "Benutzer")
        addRow("MBenutzerID", "BenutzerID")
        addRow("MSessionStart", "Sessionstart")
        addRow("MLetzterZugriff", "Letzter Zugriff")
        addRow("MErstelltAm", "Erstellt am")
        addRow("MErstelltVon", "Erstellt von")
        addRow("MProfile", "Profile")
        addRow("MAbteilung", "Abteilung")
        addRow("MAnzAnf", "Anz. Anf.")
        addRow("MAuswahl", "Auswahl")
        addRow("MRechte", "Rechte")
        addRow("MProfil1", "Profil 1")
        addRow("MProfil2", "Profil 2")
        addRow("MTyp", "Typ")

        'bereinigte Ansicht
        addRow("MDatenbankObjektIstNichtVerfuegbar", "Angefordertes Objekt ist nicht verfügbar.")   'ohne _ sucher aktuell noch nicht
        addRow("MFirmaIstNichtVerfuegbar", "Firma ist nicht verfügbar.")
        addRow("MAnforderungsprofilIstNichtVerfuegbar", "Anforderungsprofil ist nicht verfügbar.")
        addRow("MKlientIstNichtVerfuegbar", "Klient ist nicht verfügbar.")
        addRow("MFaehigkeitsprofilIstNichtVerfuegbar", "Fähigkeitsprofil ist nicht verfügbar.")
        addRow("MVergleichIstNichtVerfuegbar", "Vergleich ist nicht verfügbar.")

        ' The leading space in this text and the next two is part of the stored value and comes
        ' back with every lookup.
        addRow("MElementKannNichtVerschobenWerden", " Element kann nicht verschoben werden, da Quellordner und Zielordner identisch sind.")   'ohne _ sucher aktuell noch nicht
        addRow("MElementKannNichtNachSichSelberVerschobenWerden", " Element kann nicht nach sich selber verschoben werden.")
        addRow("MElementKannNichtKopiertWerden", " Element kann nicht kopiert werden.")

        'Rechte
        addRow("MRECHTKEIN", "kein")
        addRow("MRECHTLESEN", "lesen")
        addRow("MRECHTSCHREIBEN", "schreiben")
        addRow("MRECHTLOESCHEN", "löschen")
        addRow("MRECHTBESITZER", "Besitzer")
        addRow("MBesitzUebergeben", "Besitz übergeben")
        addRow("MAnforderungsprofilWurdeGeloescht", "Anforderungsprofil wurde gelöscht.")

        addRow("MKlientWaehlen", "Klient wählen")
        addRow("MFirmaWaehlen", "Firma wählen")

        'Beispielprofile
        addRow("MBeispielprofile", "Beispielprofile")
        addRow("MBeispielprofileEinblenden", "Beispielprofile einblenden")
        addRow("MBeispielprofileAusblenden", "Beispielprofile ausblenden")

        ' {0} takes the number of main features not yet assessed. For example, 4 gives "Es sind 4
        ' Hauptmerkmale nicht beurteilt worden!".
        addRow("MEsSindXMerkmaleNichtBeurteiltWorden", "Es sind {0} Hauptmerkmale nicht beurteilt worden!")

        'Beispielprofile bearbeiten
        addRow("MAnforderungWurdeAngelegt", "Anforderungsprofil wurde gespeichert.")  'IST nun DEf. ANg.
        addRow("MAnforderungWurdeDupliziert", "Anforderungsprofil wurde dupliziert.")
        ' This text matches MAnforderungWurdeAngelegt, so creating and saving a requirement
        ' profile show the same notice. The same holds for the Fähigkeitsprofil pair below.
        addRow("MAnforderungWurdeGespeichert", "Anforderungsprofil wurde gespeichert.")
        addRow("MFaehigkeitsprofilWurdeAngelegt", "Fähigkeitsprofil wurde gespeichert.")  'IST nun DEf. ANg.
        addRow("MFaehigkeitsprofilWurdeDupliziert", "Fähigkeitsprofil wurde dupliziert.")
        addRow("MFaehigkeitsprofilWurdeGespeichert", "Fähigkeitsprofil wurde gespeichert.")
        addRow("MFaehigkeitsprofilWurdeGeloescht", "Fähigkeitsprofil wurde gelöscht.")

        'Beispielprofile Vorschlaege bearbeiten
        addRow("MAnforderungsprofilWaehlen", "Anforderungsprofil wählen")
        addRow("MAnforderungsprofileWaehlen", "Anforderungsprofile wählen")
        addRow("MAnforderungsprofile2Waehlen", "Anforderungsprofile 2 wählen")
        addRow("MAnforderungsprofil1Waehlen", "Anforderungsprofil 1 wählen")
        addRow("MAnforderungsprofil2Waehlen", "Anforderungsprofil 2 wählen")

        addRow("MFaehigkeitsprofil1waehlen", "Fähigkeitsprofil 1 wählen")
        addRow("MFaehigkeitsprofilewaehlen", "Fähigkeitsprofile wählen")
        addRow("MFaehigkeitsprofile2waehlen", "Fähigkeitsprofile 2 wählen")
        addRow("MFaehigkeitsprofilwaehlen", "Fähigkeitsprofil wählen")

        'Vergleichsauswahl
        addRow("MAutomatischeAktivierungvonAbhaengigkeiten", "Automatische Aktivierung von Abhängigkeiten ist erfolgt.")
        addRow("MFirmenprofileAuswaehlen", "Firmenprofile auswählen")
        addRow("MKlientenprofileAuswaehlen", "Klientenprofile auswählen")
        addRow("MProfilvergleicheAuswaehlen", "Profilvergleiche auswählen")
        addRow("MFaehigkeitsprofileAuswaehlen", "Fähigkeitsprofile auswählen")
        addRow("MAnforderungsprofileAuswaehlen", "Anforderungsprofile auswählen")

        'Export_1.asp
        addRow("MInhaltImportdatei", "Inhalt Importdatei")

        'Export_2.asp 'Im text langer als 50 Zeichen
        addRow("MInhaltDatenbank", "Inhalt Datenbank")
        addRow("MAlsMelbaAnzeigen", "Als Melba-Profil anzeigen")
        addRow("MAlsMeltenorAnzeigen", "Als MELTENOR-Profil anzeigen")

        'attach1
        addRow("MFaehigkeitsprofil", "Fähigkeitsprofil")
        ' The colon belongs to the key, so this row and "MTaetigkeit" above are distinct keys that
        ' coexist under the primary key. The same applies to "MName:" two lines below.
        addRow("MTaetigkeit:", "Tätigkeit:")
        addRow("MTaetigkeitNr", "Tätigkeit/Datum:")
        addRow("MName:", "Name:")
        addRow("MNameNr", "Name/Datum:")

        'Import_x.asp
        addRow("FMUngueltigesPasswort", "Ungültiges Passwort")
        addRow("FMKeineBenutzerinExportdatei", "Keine Benutzer in Exportdatei")
        addRow("FMImportPassenNichtZumBenutzer", "Importdaten passen nicht zum Benutzer.")
        addRow("MBittePassworteingeben", "Bitte Passwort eingeben.")
        addRow("MBitteEineDateiangeben", "Bitte eine Datei angeben.")
        addRow("MAlteBenutzer", "alte Benutzer")
        addRow("MNeueBenutzer", "neue Benutzer")
        addRow("FMSiegelStimmtNicht", "Alte MELTENOR-Datenbank passt nicht zum letzten Importvorgang.")
        addRow("MEsGibtKeinObjektZumImport", "Es gibt kein Objekt zum Import.")
        addRow("FMOrdnenSieDieBenutzernEin", "Bitte ordnen Sie die Benutzer ein.")
        addRow("MImportWurdeDurchgefuehrt", "Import wurde durchgeführt.")
        addRow("MImportIstAbgeschlossen", "Import ist abgeschlossen.")
        addRow("MKomprimierenDatenbank", "Bitte komprimieren Sie die Datenbank (auf der Seite 'Sessionverwaltung').")
        addRow("MImportWurdeAngehalten", "Import wurde angehalten.")
        ' The text has three placeholders, filled in order as {0}, {1} and {2}. If it is formatted
        ' with String.Format and given fewer than three arguments, String.Format throws a
        ' FormatException.
        addRow("MWurdenImportiert", "Import läuft {0} ... {1} Datensätze wurden bearbeitet. Es gibt noch {2}.")
        addRow("MGeschaetzteZeit", "Geschätzte verbleibende Zeit {0}.")
        addRow("MbtnLoeschen", "Löschen")
        addRow("MZustimmungBesitzerFehlt", "Zustimmung des Besitzers fehlt.")
        addRow("FMXMLDateiNichtKorrekt", "XML-Datei ist nicht korrekt.")
        ' This key lacks the M or FM prefix used elsewhere. A lookup must use exactly this text,
        ' apart from case.
        addRow("FremdImportErfolg", "Der Datenimport wurde erfolgreich abgeschlossen. Es wurden {0} Firmendatensätze und {1} Klientendatensätze importiert.")

        'domainklasse
        addRow("MFKAwurdenaufgrundderAbhaenigkeitautomatsichaktiviert", "Anforderungsprofil wurde aufgrund einer Abhängigkeit zum Vergleich automatisch aktiviert.")
        addRow("MFKFwurdenaufgrundderAbhaenigkeitautomatsichaktiviert", "Fähigkeitsprofil wurde aufgrund einer Abhängigkeit zum Vergleich automatisch aktiviert.")
        addRow("MVergleichwurdenautomatischdeaktiviertweilBesitzrechtefehlen", "Vergleich wurde aufgrund fehlender Besitzrechte and Firmen, Klienten, Anforderungsprofilen oder Fähigkeitsprofilen automatisch deaktiviert.")
        addRow("MVergleichwurdenautomatischdeaktiviertweilBesitzernichtvorhanden", "Vergleich wurde aufgrund fehlender Firmen oder Klienten automatisch deaktiviert.")
        addRow("MVergleichwurdenautomatischdeaktiviertweilProfilenichtvorhanden", "Vergleich wurde aufgrund eines fehlenden Anforderungsprofils oder Fähigkeitsprofils automatisch deaktiviert.")
        addRow("MKlientwurdeaufgrundeinerAbhaengigkeitaktiviert", "Klient wurde aufgrund einer Abhängigkeit aktiviert.")
        addRow("MFaehigkteitsprofilWurdeaufgrundFehlenderBesitzrechteAnDemKlientdeaktiviert", "Fähigkeitsprofil wurde aufgrund fehlender Besitzrechte am Klienten deaktiviert.")
        addRow("MFaehigkteitsprofilwurdenaufgrundDesFehlensDesKlientendeaktiviert", "Fähigkeitsprofil wurden aufgrund des Fehlens des Klienten deaktiviert.")
        addRow("MFirmawurdeaufgrundeinerAbhaengigkeitaktiviert", "Firma wurde aufgrund einer Abhängigkeit aktiviert.")
        addRow("MAnforderungsprofilWurdenaufgrundFehlenderBesitzrechteAnDerFirmadeaktiviert", "Anforderungsprofile wurden aufgrund fehlender Besitzrechte an der Firma deaktiviert.")
        addRow("MAnforderungsprofilwurdeaufgrundDesFehlensderFirmadeaktiviert", "Anforderungsprofil wurde aufgrund des Fehlens der Firma deaktiviert.")

        'Session_verwalten.asp
        addRow("FMEsGibtBenutzer", "Es gibt noch angemeldete Benutzer.")
        addRow("MDBWurdeKomprimiert", "Datenbank wurde komprimiert.")

        '###############Ausgabe 2003#############
        addRow("MVergleichsergebnis", "Vergleichsergebnis")

        ' Several keys in this block and the Mpvt block below share texts. For example, MA_AAmax
        ' and MpvtA_AAmax both return "Profilvergleich AA - Fokus auf höhere Werte".
        addRow("MA_FFmin", "Profilvergleich A-FF - Fokus auf Überforderungen")
        addRow("MAA_Fmin", "Profilvergleich AA-F - Fokus auf Überforderungen")
        addRow("MF_FFmax", "Profilvergleich F im Verlauf - Fokus auf Verbesserungen")
        addRow("MF_FFmin", "Profilvergleich F im Verlauf - Fokus auf Verschlechterungen")
        addRow("MA_AAmax", "Profilvergleich AA - Fokus auf höhere Werte")
        addRow("MA_AAmin", "Profilvergleich AA - Fokus auf niedrigere Werte")

        addRow("MpvtA_AAmax", "Profilvergleich AA - Fokus auf höhere Werte")
        addRow("MpvtA_AAmin", "Profilvergleich AA - Fokus auf niedrigere Werte")
        addRow("MpvtA_AAmaxVerlauf", "Profilvergleich A im Verlauf - Fokus auf höhere Werte")
        addRow("MpvtA_AAminVerlauf", "Profilvergleich A im Verlauf - Fokus auf niedrigere Werte")
        addRow("MpvtA_FFmin", "Profilvergleich AF - Fokus auf Überforderungen")
        addRow("MpvtF_FFmax", "Profilvergleich F im Verlauf - Fokus auf Verbesserungen")
        addRow("MpvtF_FFmin", "Profilvergleich F im Verlauf - Fokus auf Verschlechterungen")

        ' These return the same texts as "MTaetigkeit:" and "MName:", but under keys without a
        ' colon.
        addRow("MTaetigkeitErgebnisse", "Tätigkeit:")
        addRow("MNameErgebnisse", "Name:")
        addRow("MZumZeitpunkt", "zum Zeitpunkt")

        ' {0} takes the total and {1} the compared count. For example, 20 and 17 give "Von den 20
        ' MELTENOR-Hauptmerkmalen wurden 17 verglichen.".
        addRow("MWurdenVerglichen", "Von den {0} MELTENOR-Hauptmerkmalen wurden {1} verglichen.")
        addRow("MZusaetzlichVerglichen", "Zusätzlich fanden von den {0} möglichen Vergleichen in der Detailanalyse {1} Vergleiche statt.")
        ' The text embeds HTML <b> tags. Written into an HTML page as is, the word unter shows in
        ' bold. If the text is HTML-encoded before output, the tags appear literally instead.
        addRow("MAAUnter", "Bei {0} Hauptmerkmalen liegen die Anforderungen bei B <b>unter</b> den Anforderungen bei A.") '10
        addRow("MAAUeber", "Bei {0} Hauptmerkmalen liegen die Anforderungen bei B <b>über</b> den Anforderungen bei A.") '10
        addRow("MAAUnterVerlauf", "Bei {0} Hauptmerkmalen liegen die Anforderungen zum Zeitpunkt t2 <b>unter</b> den Anforderungen zum Zeitpunkt t1.") '10
        addRow("MAAUeberVerlauf", "Bei {0} Hauptmerkmalen liegen die Anforderungen zum Zeitpunkt t2 <b>über</b> den Anforderungen zum Zeitpunkt t1.") '10
        addRow("MFFUnter", "Bei {0} Hauptmerkmalen liegen die Fähigkeiten zum Zeitpunkt t2 <b>unter</b> den Fähigkeiten zum Zeitpunkt t1.")
        addRow("MFFUeber", "Bei {0} Hauptmerkmalen liegen die Fähigkeiten zum Zeitpunkt t2 <b>über</b> den Fähigkeiten zum Zeitpunkt t1.")
        addRow("MAFFUnter", "Bei {0} Hauptmerkmalen liegen die Fähigkeiten <b>unter</b> den Anforderungen.") '10
        addRow("MAFFUeber", "Bei {0} Hauptmerkmalen liegen die Fähigkeiten <b>über</b> den Anforderungen.") '10
        addRow("MMerkmaleMitHandlungsbedarf", "Merkmale mit Handlungsbedarf")

        addRow("MPVBemerkung", "PV Bemerkung")
        addRow("MVerschlechterung", "Verschlechterung")
        addRow("MVerbesserung", "Verbesserung")
        addRow("MUeberforderung", "Überforderung")
        addRow("MUnterforderung", "Unterforderung")
        addRow("MSteigerung", "Steigerung")
        addRow("MVerringerung", "Verringerung")

        addRow("drpNotwendigeQualifikationenValue", "") 'Achtung: Leerstring kommt schon in Variante darunter vor. 2 HW in List-Detailview
        addRow("drpNotwendigeQualifikationenValueangelernteTaetigkeit", "angelernte Tätigkeit")
        addRow("drpNotwendigeQualifikationenValueAusbildungsberuf", "Ausbildungsberuf")
        addRow("drpNotwendigeQualifikationenValueTechnikerMeister", "Techniker/Meister")
        addRow("drpNotwendigeQualifikationenValueakademischeAusbildung", "akademische Ausbildung")

        ' Empty texts are allowed here and in the other dropdown groups. MeldungText has no
        ' constraint, and only IDText must be unique.
        addRow("drpArbeitsmarktValue", "")
        ' Suffixes 1 to 3 name labour markets and suffix 4 a training place. The key suffix is the
        ' only numbering of these values.
        addRow("drpArbeitsmarktValue1", "1. Arbeitsmarkt")
        addRow("drpArbeitsmarktValue2", "2. Arbeitsmarkt")
        addRow("drpArbeitsmarktValue3", "3. Arbeitsmarkt")
        addRow("drpArbeitsmarktValue4", "Ausbildungsplatz")

        addRow("drpBetriebsgroesseValue", "")
        ' The size limits exist only as part of the display text. Nothing here stores them as
        ' numbers.
        addRow("drpBetriebsgroesseValueKleinstbetriebe", "Kleinstbetriebe <10 Beschäftigte")
        addRow("drpBetriebsgroesseValuekleineBetriebe", "kleine Betriebe <50 Beschäftigte")
        addRow("drpBetriebsgroesseValuemittlereBetriebe", "mittlere Betriebe <250 Beschäftigte")
        addRow("drpBetriebsgroesseValueGrossbetriebe", "Grossbetriebe >250 Beschäftigte")

        ' Status keys run from 1 to 6 and, unlike the three dropdown groups above, have no entry
        ' with an empty text.
        addRow("drpStatusValue1", "arbeitslos")
        addRow("drpStatusValue2", "EU-/BU-Rente")
        addRow("drpStatusValue3", "Rehabilitand")
        addRow("drpStatusValue4", "befristet beschäftigt")
        addRow("drpStatusValue5", "unbefristet beschäftigt")
        addRow("drpStatusValue6", "keine Angabe")
        'wird aber wenn möglich durch add-Flag ersetzt. 20005-07-03

        ''Database-Meldungen (können keine Wildcards enthalten)
        addRow("DBMeldung-20001", "DB-MELTENOR Nicht die erforderlichen Rechte.")
        addRow("DBMeldung-20002", "DB-MELTENOR Passwort stimmt nicht.")
        addRow("DBMeldung-20003", "DB-MELTENOR Benutzer existiert nicht.")
        addRow("DBMeldung-20004", "DB-MELTENOR Nicht die erforderlichen Rechte um Firma zu löschen.")
        addRow("DBMeldung-20005", "DB-MELTENOR Nicht die erforderlichen Rechte um Klient zu löschen.")
        addRow("DBMeldung-20006", "DB-MELTENOR Nicht die erforderlichen Rechte um Anforderung zu löschen.")
        addRow("DBMeldung-20007", "DB-MELTENOR Nicht die erforderlichen Rechte um Fähigkeit zu löschen.")
        addRow("DBMeldung-20008", "DB-MELTENOR Nicht die erforderlichen Rechte um Vergleich zu löschen.")
        ' Numbering jumps from 20008 to 20010. No row is keyed DBMeldung-20009, so a lookup for it
        ' finds nothing.
        addRow("DBMeldung-20010", "DB-MELTENOR Nicht die erforderlichen Rechte um Firma zu speichern.")
        addRow("DBMeldung-20011", "DB-MELTENOR Nicht die erforderlichen Rechte um Klient zu speichern.")
        addRow("DBMeldung-20012", "DB-MELTENOR Nicht die erforderlichen Rechte um Firma zu lesen.")
        addRow("DBMeldung-20013", "DB-MELTENOR Nicht die erforderlichen Rechte um Anforderung zu speichern.")
        addRow("DBMeldung-20014", "DB-MELTENOR Nicht die erforderlichen Rechte um Klient zu lesen.")
        addRow("DBMeldung-20015", "DB-MELTENOR Nicht die erforderlichen Rechte um Fähigkeit zu speichern.")
        addRow("DBMeldung-20016", "DB-MELTENOR Nicht die erforderlichen Rechte um Vergleich zu speichern.")
        addRow("DBMeldung-20017", "DB-MELTENOR Nicht die erforderlichen Rechte um Merkmal zu speichern.")
    End Sub

    ''' <summary>
    ''' This is the single place where rows enter the table. Every entry in erzeugeMeldungen passes
    ''' through here, so a rule applied to all messages belongs in this method.
    ''' </summary>
    Private Sub addRow(ByVal idtext As String, ByVal MeldungText As String)
        ' NewRow returns a detached row shaped by the table's columns. Constraints are not checked
        ' until the row is attached.
        Dim myRow As DataRow = dtMeldungen.NewRow()
        ' Columns are addressed by name, so these strings must match the names given in New.
        myRow.Item("IDText") = idtext
        myRow.Item("MeldungText") = MeldungText
        ' Attaching the row checks the primary key. A key already present, including one that
        ' differs only in case, throws a ConstraintException, which propagates through
        ' erzeugeMeldungen out of the constructor.
        dtMeldungen.Rows.Add(myRow)
    End Sub
End Class
