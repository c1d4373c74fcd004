<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungDaten" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="arbeitsmarkt" Src="../allgemein/dropDownListArbeitsmarkt.ascx" %>
<%@ Register TagPrefix="uc" TagName="qualifikation" Src="../allgemein/drpNotwendigeQualifikationen.ascx" %>
<%@ Register TagPrefix="uc" TagName="betriebsgroesse" Src="../allgemein/DropDownListBetriebsgroesseMeltenor.ascx" %>
<%@ Register TagPrefix="uc" TagName="branche" Src="../allgemein/drpBranchen.ascx" %>
<%@ Register TagPrefix="uc" TagName="drucken" Src="../allgemein/ucDruckenAnf.ascx" %>
<html><head><title>Anforderungsprofil</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1>Anforderungsprofil</h1>
<p><asp:Button id="btnMerkmale" runat="server" Text="Merkmale" /> <asp:Button id="btnSpeichern" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen" runat="server" Text="Löschen" /> <asp:Button id="btnRechte" runat="server" Text="Rechte" /> <asp:Button id="btnDuplizieren" runat="server" Text="Duplizieren" /> <uc:drucken id="ucDruckenAnf" runat="server" /> <asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<p><asp:Label id="lblMeldung" runat="server" EnableViewState="false" /></p>
<table>
<tr><td>Firma</td><td><asp:Label id="txtPFirmenName" runat="server" /></td></tr>
<tr><td>Abteilung</td><td><asp:TextBox id="txtPFirmaAbteilung" runat="server" /></td></tr>
<tr><td>Branche</td><td><uc:branche id="meltenorDrpBranche" runat="server" /></td></tr>
<tr><td>Branche (Detail)</td><td><asp:TextBox id="txtPBrancheDetail" runat="server" /></td></tr>
<tr><td>Betriebsgröße</td><td><uc:betriebsgroesse id="meltenorDrpBetriebsgroesse" runat="server" /></td></tr>
<tr><td>Ansprechpartner</td><td><asp:TextBox id="txtPAnsprechpartner" runat="server" /></td></tr>
<tr><td>Telefon</td><td><asp:TextBox id="txtPTelefon" runat="server" /></td></tr>
<tr><td>Stand * (TT MM JJJJ)</td><td><asp:TextBox id="txtStandTag" runat="server" Columns="2" /> <asp:TextBox id="txtStandMonat" runat="server" Columns="2" /> <asp:TextBox id="txtStandJahr" runat="server" Columns="4" /></td></tr>
<tr><td>Tätigkeit</td><td><asp:TextBox id="txtPTaetigkeit" runat="server" /></td></tr>
<tr><td>Beruf</td><td><asp:TextBox id="txtPBeruf" runat="server" /></td></tr>
<tr><td>Fachrichtung</td><td><asp:TextBox id="txtPFachrichtung" runat="server" /></td></tr>
<tr><td>Arbeitsaufgabe</td><td><asp:TextBox id="txtPArbeitsaufgabe" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Arbeitsorte</td><td><asp:TextBox id="txtPArbeitsorte" runat="server" /></td></tr>
<tr><td>Arbeitsmarkt</td><td><uc:arbeitsmarkt id="meltenorDrpArbeitsmarkt" runat="server" /></td></tr>
<tr><td>Einzelne Aufgaben</td><td><asp:TextBox id="txtPEinzelneAufgaben" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Notwendige Qualifikationen</td><td><uc:qualifikation id="meltenorDrpNotwendigeQualifikationen" runat="server" /></td></tr>
<tr><td>Qualifikation (Detail)</td><td><asp:TextBox id="txtPNotQualDetail" runat="server" /></td></tr>
<tr><td>Zusatzqualifikationen</td><td><asp:TextBox id="txtPFormaleQualifikationen" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Lohn/Gehalt</td><td><asp:TextBox id="txtPLohnGehalt" runat="server" /></td></tr>
<tr><td>Arbeitsmittel</td><td><asp:TextBox id="txtPArbeitsmittel" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Bemerkung</td><td><asp:TextBox id="txtPBemerkung" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Bemerkung zur Datenerhebung</td><td><asp:TextBox id="txtPBemerkungDatenerhebung" runat="server" TextMode="MultiLine" /></td></tr>
<tr><td>Lizenz</td><td><asp:Label id="txtPLizenzMELTENOR" runat="server" /></td></tr>
</table>
<asp:Panel id="pnlBearbeiten" runat="server">
<table>
<tr><td>Erstellt von</td><td><asp:Label id="txtPErstelltVon" runat="server" /></td><td>am</td><td><asp:Label id="txtPErstelltAm" runat="server" /></td></tr>
<tr><td>Geändert von</td><td><asp:Label id="txtPGeaendertVon" runat="server" /></td><td>am</td><td><asp:Label id="txtPGeaendertAm" runat="server" /></td></tr>
<tr><td>Rechte</td><td><asp:Label id="txtRechte" runat="server" /></td></tr>
</table>
</asp:Panel>
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen_2" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
