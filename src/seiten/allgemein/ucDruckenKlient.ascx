<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckenKlient" %>
<asp:Button id="btnDruckenKlient" runat="server" Text="Druckversion" />
