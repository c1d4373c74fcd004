<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichDrucken" %>
<%@ Register TagPrefix="uc" TagName="bogenPrint" Src="../allgemein/ucMerkmalBogenPrint.ascx" %>
<%@ Register TagPrefix="uc" TagName="fussZeile" Src="../allgemein/fusszeill.ascx" %>
<html><head><title>Profilvergleich drucken</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<p class="knoepfe"><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<h1><asp:Label id="Lan__DProfilvergleich" runat="server">Profilvergleich</asp:Label> – <asp:Label id="Lan__DDeckblatt" runat="server">Deckblatt</asp:Label></h1>
<p><asp:Label id="lblProfilvergleich" runat="server" /></p>
<table class="formular">
<tr><td></td><td><asp:Label id="lblLProfil" runat="server" /></td><td><asp:Label id="lblRProfil" runat="server" /></td></tr>
<tr><td></td><td><asp:Label id="lblLKopfAnzeige" runat="server" /> <asp:Label id="txtPLAnzeigeOhneStand" runat="server" /></td>
 <td><asp:Label id="lblRKopfAnzeige" runat="server" /> <asp:Label id="txtPRAnzeigeOhneStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DStand" runat="server">Stand</asp:Label></td><td><asp:Label id="txtLStand" runat="server" /></td><td><asp:Label id="txtRStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DBearbeiter" runat="server">Bearbeiter</asp:Label></td><td><asp:Label id="txtPLBearbeiter" runat="server" /></td><td><asp:Label id="txtPRBearbeiter" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DLizenz" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLLizenz" runat="server" /></td><td><asp:Label id="txtPRLizenz" runat="server" /></td></tr>
</table>
<table class="formular">
<tr><td><asp:Label id="Lan__DErstelltAm" runat="server">erstellt am</asp:Label></td><td><asp:Label id="txtPErstelltAm" runat="server" /></td>
 <td><asp:Label id="Lan__DErstelltVon" runat="server">erstellt von</asp:Label></td><td><asp:Label id="txtPErstelltVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DGeaendertam" runat="server">geändert am</asp:Label></td><td><asp:Label id="txtPGeaendertAm" runat="server" /></td>
 <td><asp:Label id="Lan__DGeaendertvon" runat="server">geändert von</asp:Label></td><td><asp:Label id="txtPGeaendertVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DLizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLizenzMELTENOR" runat="server" /></td>
 <td><asp:Label id="Lan__DBearbeiter_1" runat="server">Bearbeiter</asp:Label></td><td><asp:Label id="txtPBearbeiter" runat="server" /></td></tr>
</table>
<uc:fussZeile id="ucDruckFussZeile" runat="server" />
<asp:Panel id="pnlHauptBogen" runat="server">
<h2><asp:Label id="lblProfilvergleich_2" runat="server" /> – <asp:Label id="Lan__DHauptmerkmale" runat="server">Hauptmerkmale</asp:Label></h2>
<p><asp:Label id="lblLAnzeige_1" runat="server" /> <asp:Label id="txtPLAnzeigeOhneStand_1" runat="server" />, <asp:Label id="txtLStand_1" runat="server" /><br>
<asp:Label id="lblRAnzeige_1" runat="server" /> <asp:Label id="txtPRAnzeigeOhneStand_1" runat="server" />, <asp:Label id="txtRStand_1" runat="server" /></p>
<uc:bogenPrint id="ucHauptBogen" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen1" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseProfilvergleich" runat="server">Profilvergleich – Detailanalyse</asp:Label> 1</h2>
<p><asp:Label id="lblLAnzeige_2" runat="server" /> <asp:Label id="txtPLAnzeige_2" runat="server" /><br><asp:Label id="lblRAnzeige_2" runat="server" /> <asp:Label id="txtPRAnzeige_2" runat="server" /></p>
<uc:bogenPrint id="ucBogen1" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen2" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseProfilvergleich_1" runat="server">Profilvergleich – Detailanalyse</asp:Label> 2</h2>
<p><asp:Label id="lblLAnzeige_3" runat="server" /> <asp:Label id="txtPLAnzeige_3" runat="server" /><br><asp:Label id="lblRAnzeige_3" runat="server" /> <asp:Label id="txtPRAnzeige_3" runat="server" /></p>
<uc:bogenPrint id="ucBogen2" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen3" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseProfilvergleich_2" runat="server">Profilvergleich – Detailanalyse</asp:Label> 3</h2>
<p><asp:Label id="lblLAnzeige_4" runat="server" /> <asp:Label id="txtPLAnzeige_4" runat="server" /><br><asp:Label id="lblRAnzeige_4" runat="server" /> <asp:Label id="txtPRAnzeige_4" runat="server" /></p>
<uc:bogenPrint id="ucBogen3" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen4" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseProfilvergleich_3" runat="server">Profilvergleich – Detailanalyse</asp:Label> 4</h2>
<p><asp:Label id="lblLAnzeige_5" runat="server" /> <asp:Label id="txtPLAnzeige_5" runat="server" /><br><asp:Label id="lblRAnzeige_5" runat="server" /> <asp:Label id="txtPRAnzeige_5" runat="server" /></p>
<uc:bogenPrint id="ucBogen4" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBemerkungen" runat="server">
<h2><asp:Label id="lblProfilvergleich_3" runat="server" /> – <asp:Label id="Lan__DBemerkungen" runat="server">Bemerkungen</asp:Label></h2>
<asp:Table id="tBemerkungen" runat="server" CssClass="bemerkungen" />
</asp:Panel>
<asp:Panel id="pnlPVBemerkungen" runat="server">
<h2><asp:Label id="lblProfilvergleich_4" runat="server" /> – <asp:Label id="Lan__DPVBemerkungen" runat="server">Bemerkungen zum Profilvergleich</asp:Label></h2>
<asp:Table id="tPVBemerkungen" runat="server" CssClass="bemerkungen" />
</asp:Panel>
<uc:fussZeile id="ucDruckFussZeile1" runat="server" />
<p class="knoepfe"><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
