<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeHMDM" %>
<table class="legende">
<tr><td colspan="2"><asp:Label id="Lan__H" runat="server">Legende der Zählungen</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__HM" runat="server">HM</asp:Label></td><td><asp:Label id="Label1" runat="server">Hauptmerkmale</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__DM" runat="server">DM</asp:Label></td><td><asp:Label id="Label2" runat="server">Detailmerkmale</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__HMAnzahl" runat="server">HM (DM)</asp:Label></td><td><asp:Label id="Lan__DMAnzahl" runat="server">Anzahl der verglichenen Haupt- (Detail-)merkmale</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__PlusWert" runat="server">+n</asp:Label></td><td><asp:Label id="Label3" runat="server">Anzahl Merkmale mit Überforderung bzw. Steigerung</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__MinusWert" runat="server">-n</asp:Label></td><td><asp:Label id="Label4" runat="server">Anzahl Merkmale mit Unterforderung bzw. Verringerung</asp:Label></td></tr>
</table>
