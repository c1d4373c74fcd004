<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenFirmen" %>
<asp:Button id="btnSuchenFirmenNeu" runat="server" Text="Suchen" />
<asp:Button id="btnSuchenFirmenLast" runat="server" Text="Letzte Suchergebnisse" Visible="false" />
<asp:Button id="btnSuchenFirmenAuswahl" runat="server" Text="Auswahl anzeigen" />
