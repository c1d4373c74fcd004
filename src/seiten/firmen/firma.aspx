<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.firma" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="drpBetriebsgroesse" Src="../allgemein/DropDownListBetriebsgroesseMeltenor.ascx" %>
<%@ Register TagPrefix="uc" TagName="drpBranchen" Src="../allgemein/drpBranchen.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucDruckenFirma" Src="../allgemein/ucDruckenFirma.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Firma</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="Lan__Firma" runat="server">Firma</asp:Label></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server"><p>Pflichtfelder sind Firma/Abteilung, Stand, Straße, PLZ und Ort. Das Detail zur Branche wird nur bei der Branche Sonstige gespeichert.</p></asp:Panel>
<p><asp:Button id="btnRechte" runat="server" Text="Rechte" /> <asp:Button id="btnNeueAnforderung" runat="server" Text="Neues Anforderungsprofil" /> <asp:Button id="btnAlleAnforderungen" runat="server" Text="Anforderungsprofile" /> <uc:ucDruckenFirma id="DruckenFirma" runat="server" /></p>
<p><asp:Button id="btnSpeichern" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<p><asp:Label id="lblMeldung" runat="server"></asp:Label></p>
<p><asp:Label id="Lan__Hinweis" runat="server">Felder mit * müssen ausgefüllt werden.</asp:Label></p>
<div id="cformularFirma" runat="server"><table>
<tr><td><asp:Label id="Lan__FirmaAbteilung" runat="server">Firma/Abteilung</asp:Label><asp:Label id="Lan__FirmaStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPFirmaAbteilung" runat="server" Columns="50" /></td></tr>
<tr><td><asp:Label id="Lan__Stand" runat="server">Stand</asp:Label><asp:Label id="Lan__StandStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtStandTag" runat="server" Columns="2" />.<asp:TextBox id="txtStandMonat" runat="server" Columns="2" />.<asp:TextBox id="txtStandJahr" runat="server" Columns="4" /> <asp:Label id="Lan__Datumsformat" runat="server">(TT.MM.JJJJ)</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Branche" runat="server">Branche</asp:Label></td><td><uc:drpBranchen id="imbadrpbranche" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__BrancheDetail" runat="server">Branche (bei Sonstige)</asp:Label></td><td><asp:TextBox id="txtBrancheDetail" runat="server" Columns="50" /></td></tr>
<tr><td><asp:Label id="Lan__Betriebsgroesse" runat="server">Betriebsgröße</asp:Label></td><td><uc:drpBetriebsgroesse id="imbadrpbetriebsgroesse" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Strasse" runat="server">Straße</asp:Label> *</td><td><asp:TextBox id="txtPStrasse" runat="server" Columns="50" /></td></tr>
<tr><td><asp:Label id="LanLan__d" runat="server">Land/PLZ/Ort</asp:Label><asp:Label id="Lan__PLZOrtStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPNPLZ" runat="server" Columns="3" /> <asp:TextBox id="txtPPLZ" runat="server" Columns="6" /> <asp:TextBox id="txtPOrt" runat="server" Columns="35" /></td></tr>
<tr><td><asp:Label id="Lan__Telefon" runat="server">Telefon</asp:Label></td><td><asp:TextBox id="txtPTelefon" runat="server" Columns="30" /></td></tr>
<tr><td><asp:Label id="Lan__Bemerkung" runat="server">Bemerkung</asp:Label></td><td><asp:TextBox id="txtPBemerkung" runat="server" TextMode="MultiLine" Rows="4" Columns="50" /></td></tr>
<tr><td><asp:Label id="Lan__LizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLizenzMELTENOR" runat="server"></asp:Label></td></tr>
</table></div>
<asp:Panel id="pnlBearbeiten" runat="server"><table>
<tr><td><asp:Label id="Lan__erstelltvon" runat="server">Erstellt von</asp:Label></td><td><asp:Label id="txtPErstelltvon" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__erstelltam" runat="server">Erstellt am</asp:Label></td><td><asp:Label id="txtPErstelltAm" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__geaendertvon" runat="server">Geändert von</asp:Label></td><td><asp:Label id="txtPGeaendertVon" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__geaendertam" runat="server">Geändert am</asp:Label></td><td><asp:Label id="txtPGeaendertAm" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Rechte" runat="server">Ihr Recht</asp:Label></td><td><asp:Label id="txtRechte" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__AnzAnforderungen" runat="server">Anforderungsprofile</asp:Label></td><td><asp:Label id="txtPAnzAnforderungen" runat="server"></asp:Label></td></tr>
</table></asp:Panel>
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen_2" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
