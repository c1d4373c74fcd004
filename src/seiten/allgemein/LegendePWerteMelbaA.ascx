<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendePWerteMelbaA" %>
<p class="legende"><asp:Label id="Lan__Profilwerte" runat="server">Profilwerte (Anforderung):</asp:Label>
<asp:Label id="Lan__PWA1" runat="server">1</asp:Label> = <asp:Label id="Lan__PWMA1" runat="server">gering</asp:Label>,
<asp:Label id="Lan__PW3" runat="server">3</asp:Label> = <asp:Label id="Lan__PWMA3" runat="server">mittel</asp:Label>,
<asp:Label id="Lan__PW5" runat="server">5</asp:Label> = <asp:Label id="Lan__PWMA5" runat="server">hoch</asp:Label></p>
