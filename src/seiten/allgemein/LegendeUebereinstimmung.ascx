<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeUebereinstimmung" %>
<p class="legende"><asp:Label id="Label1" runat="server">0</asp:Label> = <asp:Label id="Lan__Uebereinstimmung" runat="server">Übereinstimmung; links und rechts davon der Abstand der Werte</asp:Label></p>
