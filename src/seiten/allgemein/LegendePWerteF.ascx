<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendePWerteF" %>
<p class="legende"><asp:Label id="Lan__Profilwerte" runat="server">Profilwerte:</asp:Label>
<asp:Label id="Lan__PW0" runat="server">0</asp:Label> = keine Fähigkeit,
<asp:Label id="Lan__PW1" runat="server">1</asp:Label> = <asp:Label id="Lan__PWF1" runat="server">sehr geringe Fähigkeit</asp:Label>,
<asp:Label id="Lan__PW2" runat="server">2</asp:Label> = <asp:Label id="Lan__PWF2" runat="server">geringe Fähigkeit</asp:Label>,
<asp:Label id="Lan__PW3" runat="server">3</asp:Label> = <asp:Label id="Lan__PWF3" runat="server">mittlere Fähigkeit</asp:Label>,
<asp:Label id="Lan__PW4" runat="server">4</asp:Label> = <asp:Label id="Lan__PWF4" runat="server">hohe Fähigkeit</asp:Label>,
<asp:Label id="Lan__PW5" runat="server">5</asp:Label> = <asp:Label id="Lan__PWF5" runat="server">sehr hohe Fähigkeit</asp:Label>;
<asp:Label id="Lan__NJ" runat="server">N / J = nein / ja</asp:Label></p>
