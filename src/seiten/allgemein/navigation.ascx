<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.navigation" %>
<div class="navigation">
<p>Angemeldet: <asp:Label id="lblBenutzer" runat="server" /></p>
<ul>
 <li><span id="Lan__NavPersoenlicheOrdner" runat="server">Persönliche Ordner</span>
  <ul><li><a id="Lan__NavAnzeigenBearbeiten" runat="server" href="../ordnerverwaltung/ordnerverwaltung.aspx?menu=true">Anzeigen/Bearbeiten</a></li></ul></li>
 <li><span id="Lan__NavAnforderungen" runat="server">Anforderungen</span>
  <ul><li><a id="Lan__NavFirmen" runat="server" href="../firmen/firmenListe.aspx?menu=true">Firmen</a></li>
   <li><a id="Lan__NavAnforderungsprofile" runat="server" href="../anforderungen/anforderungenListe.aspx?alle=1&amp;menu=true">Anforderungsprofile</a></li>
   <li><a id="Lan__NavBeispielprofile" runat="server" href="../anforderungen/anforderungenListe.aspx?alle=2&amp;menu=true">Beispielprofile</a></li>
   <li><a id="Lan__NavDefinitionen" runat="server" href="../dokumentation/Definitionen-Anforderungen.aspx">Definitionen</a></li></ul></li>
 <li><span id="Lan__NavFaehigkeiten" runat="server">Fähigkeiten</span>
  <ul><li><a id="Lan__NavKlienten" runat="server" href="../klienten/klientenListe.aspx?menu=true">Klienten</a></li>
   <li><a id="Lan__NavFaehikgeitsprofile" runat="server" href="../faehigkeiten/faehigkeitenListe.aspx?alle=1&amp;menu=true">Fähigkeitsprofile</a></li>
   <li><a id="Lan__NavDefinitionen_2" runat="server" href="../dokumentation/Definitionen-Faehigkeiten.aspx">Definitionen</a></li></ul></li>
 <li><span id="Lan__NavProfilvergleich" runat="server">Profilvergleich</span>
  <ul><li><a id="Lan__NavDurchfuehren" runat="server" href="../vergleiche/vergleichAuswahl.aspx?menu=true">Durchführen</a></li>
   <li><a id="Lan__NavProfilvergleiche" runat="server" href="../vergleiche/vergleicheListeAuswahl.aspx?menu=true">Profilvergleiche</a></li></ul></li>
 <li><span id="Lan__NavService" runat="server">Service</span>
  <ul><li id="liAlteMeltenorImportieren" runat="server"><a id="Lan__NavAlteMeltenorImportieren" runat="server" href="../service/alteimbaimport.aspx?menu=true">Alte Daten importieren</a></li>
   <li><a id="Lan__NavBerechtigungen" runat="server" href="../importexport/objektWaehlen.aspx?Typ=RECHTE&amp;menu=true">Berechtigungen</a></li>
   <li id="liBenutzerverwaltung" runat="server"><a id="Lan__NavBenutzerverwaltung" runat="server" href="../service/benutzerliste.aspx?menu=true">Benutzerverwaltung</a></li>
   <li id="liSessionvewaltung" runat="server"><a id="Lan__NavSessionverwaltung" runat="server" href="../service/benutzer_session.aspx?menu=true">Sessionverwaltung</a></li>
   <li><a id="Lan__NavImportieren" runat="server" href="../importexport/import.aspx?menu=true">Importieren</a></li>
   <li><a id="Lan__NavExportieren" runat="server" href="../importexport/exportAuswahl.aspx?menu=true">Exportieren</a></li>
   <li><a id="Lan__NavKennwortAendern" runat="server" href="../service/kennwortAendern.aspx?menu=true">Kennwort ändern</a></li>
   <li><a id="Lan__NavSpracheWaehlen" runat="server" href="../service/benutzer_sprache.aspx?menu=true">Sprache wählen</a></li>
   <li><a id="Lan__NavKonakt" runat="server">Kontakt</a></li>
   <li id="liNeuAnmelden" runat="server"><a id="Lan__NavNeuAnmelden" runat="server" href="../service/login.aspx">Neu anmelden</a></li>
   <li id="liAbmelden" runat="server"><a id="Lan__NavAbmelden" runat="server" href="../service/abmelden.aspx">Abmelden</a></li>
   <li id="liDokumentation" runat="server"><a id="Lan__NavDokumentation" runat="server">Dokumentation</a></li></ul></li>
 <li><span id="Lan__NavLinks" runat="server">Links</span>
  <ul><li><a id="Lan__NavExterneLinks" runat="server">Externe Links</a></li>
   <asp:Panel id="PnlNavFremdImport" runat="server" Visible="false"><li><a id="Lan__NavFremdImport" runat="server">Fremdimport</a></li></asp:Panel></ul></li>
</ul>
</div>
