<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenKlienten" %>
<asp:Button id="btnSuchenKlientenNeu" runat="server" Text="Suchen" />
<asp:Button id="btnSuchenKlientenLast" runat="server" Text="Letzte Suchergebnisse" Visible="false" />
<asp:Button id="btnSuchenKlientenAuswahl" runat="server" Text="Auswahl anzeigen" />
