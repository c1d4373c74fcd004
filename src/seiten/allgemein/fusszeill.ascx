<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckFussZeile" %>
<p class="fussZeile"><asp:Label id="Label1" runat="server">nornetia – Ausdruck</asp:Label></p>
