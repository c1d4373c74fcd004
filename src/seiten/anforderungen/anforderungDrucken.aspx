<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungDrucken" %>
<%@ Register TagPrefix="uc" TagName="bogen" Src="../allgemein/ucMerkmalBogenPrint.ascx" %>
<html><head><title>Anforderungsprofil drucken</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<p><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<asp:Panel id="pnlMelbaLogo" runat="server">MELBA</asp:Panel>
<asp:Panel id="pnlMeltenorDaten" runat="server">
<h1><asp:Label id="Lan__DAnforderungsprofil" runat="server" Text="Anforderungsprofil" /> - <asp:Label id="Lan__DDeckblatt" runat="server" Text="Deckblatt" /></h1>
<table>
<tr><td>Tätigkeit</td><td><asp:Label id="txtPTaetigkeit" runat="server" /></td></tr>
<tr><td>Stand</td><td><asp:Label id="txtStand" runat="server" /></td></tr>
<tr><td>Firma</td><td><asp:Label id="txtPFirmenname" runat="server" /></td></tr>
<tr><td>Abteilung</td><td><asp:Label id="txtPFirmaAbteilung" runat="server" /></td></tr>
<tr><td>Branche</td><td><asp:Label id="txtPBranche" runat="server" /> <asp:Label id="txtPBrancheDetail" runat="server" /></td></tr>
<tr><td>Betriebsgröße</td><td><asp:Label id="txtBetriebsgroesse" runat="server" /></td></tr>
<tr><td>Ansprechpartner</td><td><asp:Label id="txtPAnsprechpartner" runat="server" /></td></tr>
<tr><td>Telefon</td><td><asp:Label id="txtPTelefon" runat="server" /></td></tr>
<tr><td>Beruf</td><td><asp:Label id="txtPBeruf" runat="server" /></td></tr>
<tr><td>Fachrichtung</td><td><asp:Label id="txtPFachrichtung" runat="server" /></td></tr>
<tr><td>Arbeitsaufgabe</td><td><asp:Label id="txtPArbeitsaufgabe" runat="server" /></td></tr>
<tr><td>Arbeitsorte</td><td><asp:Label id="txtPArbeitsorte" runat="server" /></td></tr>
<tr><td>Arbeitsmarkt</td><td><asp:Label id="txtArbeitsmarkt" runat="server" /></td></tr>
<tr><td>Einzelne Aufgaben</td><td><asp:Label id="txtPEinzelneAufgaben" runat="server" /></td></tr>
<tr><td>Notwendige Qualifikationen</td><td><asp:Label id="txtNotwendigeQualifikationen" runat="server" /> <asp:Label id="txtPNotQualDetail" runat="server" /></td></tr>
<tr><td>Zusatzqualifikationen</td><td><asp:Label id="txtPFormaleQualifikationen" runat="server" /></td></tr>
<tr><td>Lohn/Gehalt</td><td><asp:Label id="txtPLohnGehalt" runat="server" /></td></tr>
<tr><td>Arbeitsmittel</td><td><asp:Label id="txtPArbeitsmittel" runat="server" /></td></tr>
<tr><td>Bemerkung</td><td><asp:Label id="txtPBemerkung" runat="server" /></td></tr>
<tr><td>Bemerkung zur Datenerhebung</td><td><asp:Label id="txtPBemerkungDatenerhebung" runat="server" /></td></tr>
<tr><td>Erstellt von</td><td><asp:Label id="txtPErstelltVon" runat="server" /> <asp:Label id="txtPErstelltAm" runat="server" /></td></tr>
<tr><td>Geändert von</td><td><asp:Label id="txtPGeaendertVon" runat="server" /> <asp:Label id="txtPGeaendertAm" runat="server" /></td></tr>
<tr><td>Lizenz</td><td><asp:Label id="txtPLizenzMELTENOR" runat="server" /></td></tr>
</table>
</asp:Panel>
<asp:Panel id="pnlHauptBogen" runat="server">
<h2><asp:Label id="Lan__DHauptmerkmale" runat="server" Text="Hauptmerkmale: " /><asp:Label id="txtTaetigkeit_2" runat="server" /></h2>
<uc:bogen id="ucHauptBogen" runat="server" />
</asp:Panel>
<asp:Panel id="pnlMeltenorBogens" runat="server">
<asp:Panel id="pnlBogen1" runat="server"><h2>Detailanalyse 1 - <asp:Label id="txtTaetigkeit_3" runat="server" /></h2><uc:bogen id="ucBogen1" runat="server" /></asp:Panel>
<asp:Panel id="pnlBogen2" runat="server"><h2>Detailanalyse 2 - <asp:Label id="txtTaetigkeit_4" runat="server" /></h2><uc:bogen id="ucBogen2" runat="server" /></asp:Panel>
<asp:Panel id="pnlBogen3" runat="server"><h2>Detailanalyse 3 - <asp:Label id="txtTaetigkeit_5" runat="server" /></h2><uc:bogen id="ucBogen3" runat="server" /></asp:Panel>
<asp:Panel id="pnlBogen4" runat="server"><h2>Detailanalyse 4 - <asp:Label id="txtTaetigkeit_6" runat="server" /></h2><uc:bogen id="ucBogen4" runat="server" /></asp:Panel>
<asp:Panel id="pnlBemerkungen" runat="server"><h2>Bemerkungen</h2><asp:Table id="tBemerkungen" runat="server" /></asp:Panel>
</asp:Panel>
<asp:Panel id="pnlMeltenorDaten1" runat="server"><p><asp:Label id="lblTaetigkeit" runat="server" /> <asp:Label id="txtPTaetigkeit_1" runat="server" /> - <asp:Label id="txtPBearbeiter" runat="server" /></p></asp:Panel>
<asp:Panel id="pnlMelbaLogo1" runat="server">MELBA</asp:Panel>
<p><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
