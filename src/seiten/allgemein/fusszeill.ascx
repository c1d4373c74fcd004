<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckFussZeile" %>
<p class="fussZeileBearb"><asp:Label id="Label1" runat="server">Erstellt mit nornetia</asp:Label></p>
