<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenFae" %>
<asp:Button id="btnSuchenFaeNeu" runat="server" Text="Fähigkeitsprofile suchen" />
<asp:Button id="btnSuchenFaeLast" runat="server" Text="Letzte Suchergebnisse" Visible="false" />
<asp:Button id="btnSuchenFaeAuswahl" runat="server" Text="Auswahl" />
