<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichErgebnisseDrucken" %>
<%@ Register TagPrefix="uc" TagName="fussZeile" Src="../allgemein/fusszeill.ascx" %>
<html><head><title>Ergebnisse des Profilvergleichs drucken</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<p class="knoepfe"><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<h1><asp:Label id="Lan__Ergebnisprotokoll" runat="server">Ergebnisprotokoll</asp:Label>: <asp:Label id="lblVergleichTyp" runat="server" /></h1>
<table class="formular">
<tr><td></td><td><asp:Label id="lblLProfil" runat="server" /></td><td><asp:Label id="lblRProfil" runat="server" /></td></tr>
<tr><td></td><td><asp:Label id="lblLAnzeige" runat="server" /> <asp:Label id="txtPLAnzeigeOhneStand" runat="server" /></td>
 <td><asp:Label id="lblRAnzeige" runat="server" /> <asp:Label id="txtPRAnzeigeOhneStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Datum" runat="server">Stand</asp:Label></td><td><asp:Label id="txtLStand" runat="server" /></td><td><asp:Label id="txtRStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Berabeiter" runat="server">Bearbeiter</asp:Label></td><td><asp:Label id="txtPLBearbeiter" runat="server" /></td><td><asp:Label id="txtPRBearbeiter" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Lizenz" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLLizenz" runat="server" /></td><td><asp:Label id="txtPRLizenz" runat="server" /></td></tr>
</table>
<p><asp:Label id="Lan__BearbeitetVon" runat="server">Vergleich bearbeitet von</asp:Label> <asp:Label id="txtPBearbeiter" runat="server" />
<asp:Label id="Lan__Am" runat="server">am</asp:Label> <asp:Label id="txtPBearbeitungsDatum" runat="server" />,
<asp:Label id="Lan__Lizenz_1" runat="server">Lizenz</asp:Label> <asp:Label id="txtPLizenzMeltenor" runat="server" /></p>
<h2><asp:Label id="Lan__Statistik" runat="server">Statistik</asp:Label></h2>
<p><asp:Label id="lblWurdenVerglichen" runat="server" /><br><asp:Label id="lblZusaetzlichVerglichen" runat="server" /></p>
<asp:Table id="tStatistik" runat="server" CssClass="statistik" />
<h2><asp:Label id="Lan__Ergebnisse" runat="server">Ergebnisse</asp:Label></h2>
<p><asp:Label id="txtErgebnisse1" runat="server" /><br><asp:Label id="txtErgebnisse2" runat="server" /></p>
<h2><asp:Label id="Lan__Abweichungen" runat="server">Abweichungen</asp:Label></h2>
<asp:Table id="tAbweichungen" runat="server" CssClass="abweichungen" />
<h2><asp:Label id="Lan__BemerkungenZumProfilVergleich" runat="server">Bemerkungen zum Profilvergleich</asp:Label></h2>
<asp:Table id="tBemerkungen" runat="server" CssClass="bemerkungen" />
<uc:fussZeile id="ucDruckFussZeile" runat="server" />
<p class="knoepfe"><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
