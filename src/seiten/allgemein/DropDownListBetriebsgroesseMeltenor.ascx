<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.drpBetriebsgroesse" %>
<asp:DropDownList id="l" runat="server">
<asp:ListItem Value=""></asp:ListItem>
<asp:ListItem Value="Kleinstbetriebe">Kleinstbetriebe</asp:ListItem>
<asp:ListItem Value="kleineBetriebe">kleine Betriebe</asp:ListItem>
<asp:ListItem Value="mittlereBetriebe">mittlere Betriebe</asp:ListItem>
<asp:ListItem Value="Grossbetriebe">Grossbetriebe</asp:ListItem>
</asp:DropDownList>
