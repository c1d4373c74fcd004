<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichMerkmale" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="bogen" Src="../allgemein/ucMerkmalBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="drucken" Src="../allgemein/ucDruckenVer.ascx" %>
<html><head><title>Profilvergleich</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1><asp:Panel id="pnlProfilIco" runat="server" /><asp:Label id="lblTitelProfilvergleich" runat="server" /></h1>
<p><asp:Button id="btnSpeichern" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen" runat="server" Text="Löschen" />
<asp:Button id="btnRechte" runat="server" Text="Rechte" />
<uc:drucken id="druckenVer" runat="server" />
<asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" EnableViewState="false" /></p>
<table class="formular"><tr>
<td><asp:Panel id="pnlLAnzeige" runat="server">
 <asp:Label id="lblLAnzeige" runat="server" />: <asp:Label id="txtLAnzeige" runat="server" />
 <asp:Panel id="pnlLAnzeigeHaupt" runat="server">
 <asp:Label id="Lan__LStand" runat="server">Stand</asp:Label>: <asp:Label id="txtLStand" runat="server" /><br>
 <asp:Label id="Lan__LBearbeiter" runat="server">Bearbeiter</asp:Label>: <asp:Label id="txtLBearbeiter" runat="server" /><br>
 <asp:Label id="Lan__LLizenz" runat="server">Lizenz</asp:Label>: <asp:Label id="txtLLizenz" runat="server" />
 </asp:Panel></asp:Panel></td>
<td><asp:Panel id="pnlRAnzeige" runat="server">
 <asp:Label id="lblRAnzeige" runat="server" />: <asp:Label id="txtRAnzeige" runat="server" />
 <asp:Panel id="pnlRAnzeigeHaupt" runat="server">
 <asp:Label id="Lan__RStand" runat="server">Stand</asp:Label>: <asp:Label id="txtRStand" runat="server" /><br>
 <asp:Label id="Lan__RBearbeiter" runat="server">Bearbeiter</asp:Label>: <asp:Label id="txtRBearbeiter" runat="server" /><br>
 <asp:Label id="Lan__RLizenz" runat="server">Lizenz</asp:Label>: <asp:Label id="txtRLizenz" runat="server" />
 </asp:Panel></asp:Panel></td>
</tr></table>
<asp:Panel id="pnlHauptBogen" runat="server">
<table class="formular">
<tr><td><asp:Label id="Lan__Bemerkung" runat="server">Bemerkung</asp:Label></td><td colspan="3"><asp:TextBox id="txtBemerkung" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
<tr><td><asp:Label id="Lan__ErstelltAm" runat="server">Erstellt am</asp:Label></td><td><asp:Label id="txtErstelltAm" runat="server" /></td>
 <td><asp:Label id="Lan__ErstelltVon" runat="server">Erstellt von</asp:Label></td><td><asp:Label id="txtErstelltVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__GeaendertAm" runat="server">Geändert am</asp:Label></td><td><asp:Label id="txtGeaendertAm" runat="server" /></td>
 <td><asp:Label id="Lan__GeaendertVon" runat="server">Geändert von</asp:Label></td><td><asp:Label id="txtGeaendertVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Rechte" runat="server">Rechte</asp:Label></td><td><asp:Label id="txtRechte" runat="server" /></td>
 <td><asp:Label id="Lan__LizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtLizenzMELTENOR" runat="server" /></td></tr>
</table>
</asp:Panel>
<uc:bogen id="MerkmalBogen" runat="server" />
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" />
<asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
