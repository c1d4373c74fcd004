<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckenFirma" %>
<asp:Button id="btnDruckenFirma" runat="server" Text="Druckversion" />
