<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendePWerteA" %>
<p class="legende"><asp:Label id="Lan__Profilwerte" runat="server">Profilwerte:</asp:Label>
<asp:Label id="Lan__PW0" runat="server">0</asp:Label> = keine Anforderung,
<asp:Label id="Lan__PW1" runat="server">1</asp:Label> = <asp:Label id="Lan__PWA1" runat="server">sehr geringe Anforderung</asp:Label>,
<asp:Label id="Lan__PW2" runat="server">2</asp:Label> = <asp:Label id="Lan__PWA2" runat="server">geringe Anforderung</asp:Label>,
<asp:Label id="Lan__PW3" runat="server">3</asp:Label> = <asp:Label id="Lan__PWA3" runat="server">mittlere Anforderung</asp:Label>,
<asp:Label id="Lan__PW4" runat="server">4</asp:Label> = <asp:Label id="Lan__PWA4" runat="server">hohe Anforderung</asp:Label>,
<asp:Label id="Lan__PW5" runat="server">5</asp:Label> = <asp:Label id="Lan__PWA5" runat="server">sehr hohe Anforderung</asp:Label>;
<asp:Label id="Lan__NJ" runat="server">N / J = nein / ja</asp:Label></p>
