<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeitDaten" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucDruckenFae" Src="../allgemein/ucDruckenFae.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Fähigkeitsprofil</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1><asp:Label id="Lan__klientenUeberschrift" runat="server">Fähigkeitsprofil</asp:Label> <asp:Label id="klientenUeberschrift" runat="server" /></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Hier werden die Daten des Fähigkeitsprofils bearbeitet. Mit * markierte Felder sind Pflichtfelder.</p></asp:Panel>
<p><asp:Button id="btnMerkmale" runat="server" Text="Merkmale" />
<asp:Button id="btnSpeichern" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen" runat="server" Text="Löschen" />
<asp:Button id="btnDublizieren" runat="server" Text="Duplizieren" />
<asp:Button id="btnRechte" runat="server" Text="Rechte" />
<asp:Button id="btnAbbrechen" runat="server" Text="Zurück" />
<uc:ucDruckenFae id="ucDruckenFae" runat="server" /></p>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<table class="formular">
<tr><td><asp:Label id="Lan__Klient" runat="server">Klient</asp:Label></td><td><asp:Label id="txtPKlientVollname" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__StandStern" runat="server">Stand *</asp:Label><asp:Label id="Lan__Stand" runat="server" Visible="false">Stand</asp:Label></td>
 <td><asp:TextBox id="txtStandTag" runat="server" MaxLength="2" Columns="2" />.<asp:TextBox id="txtStandMonat" runat="server" MaxLength="2" Columns="2" />.<asp:TextBox id="txtStandJahr" runat="server" MaxLength="4" Columns="4" />
 <asp:Label id="Lan__Datumsformat_2" runat="server">(TT.MM.JJJJ)</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__AuftraggeberStern" runat="server">Auftraggeber</asp:Label><asp:Label id="Lan__Auftraggeber" runat="server" Visible="false">Auftraggeber</asp:Label></td><td><asp:TextBox id="txtPAuftraggeber" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Kostentraeger" runat="server">Kostenträger</asp:Label></td><td><asp:TextBox id="txtPKostentraeger" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__ICD_Diagnose" runat="server">ICD-Diagnose</asp:Label></td><td><asp:TextBox id="txtPICD_Diagnose" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Hauptdiagnose" runat="server">Hauptdiagnose</asp:Label></td><td><asp:TextBox id="txtPHauptdiagnose" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Diagnose" runat="server">Weitere Diagnosen</asp:Label></td><td><asp:TextBox id="txtPDiagnose" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
<tr><td><asp:Label id="Lan__Untersuchungsgrund" runat="server">Untersuchungsgrund</asp:Label></td><td><asp:TextBox id="txtPUntersuchungsgrund" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
<tr><td><asp:Label id="Lan__Bemerkung" runat="server">Bemerkung</asp:Label></td><td><asp:TextBox id="txtPBemerkung" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
<tr><td><asp:Label id="Lan__BemerkungDatenerhebung" runat="server">Bemerkung zur Datenerhebung</asp:Label></td><td><asp:TextBox id="txtPBemerkungDatenerhebung" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
<tr><td><asp:Label id="Lan__LizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLizenzMELTENOR" runat="server" /></td></tr>
</table>
<asp:Panel id="pnlBearbeiten" runat="server">
<table class="formular">
<tr><td><asp:Label id="Lan__erstelltam" runat="server">erstellt am</asp:Label></td><td><asp:Label id="txtPerstelltam" runat="server" /></td>
 <td><asp:Label id="Lan__erstelltvon" runat="server">erstellt von</asp:Label></td><td><asp:Label id="txtPerstelltvon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__geaendertam" runat="server">geändert am</asp:Label></td><td><asp:Label id="txtPgeaendertam" runat="server" /></td>
 <td><asp:Label id="Lan__geaendertvon" runat="server">geändert von</asp:Label></td><td><asp:Label id="txtPgeaendertvon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Rechte" runat="server">Ihre Rechte</asp:Label></td><td colspan="3"><asp:Label id="txtRechte" runat="server" /></td></tr>
</table>
</asp:Panel>
<p><asp:Label id="Lan__Hinweis" runat="server">* Pflichtfeld</asp:Label><asp:Label id="lblplatzhalter1" runat="server" /><asp:Label id="lblplatzhalter2" runat="server" /></p>
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" />
<asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
