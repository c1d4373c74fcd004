<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckenAnf" %>
<asp:Button id="btnDruckenAnf" runat="server" Text="Drucken" />
