<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckenFae" %>
<asp:Button id="btnDruckenFae" runat="server" Text="Drucken" />
