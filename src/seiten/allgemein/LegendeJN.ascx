<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeJN" %>
<p class="legende"><asp:Label id="Label1" runat="server">N / J</asp:Label> = <asp:Label id="Lan__NJ" runat="server">nein / ja</asp:Label></p>
