<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenBeisp" %>
<asp:Button id="btnSuchenBeispNeu" runat="server" Text="Beispielprofile suchen" />
<asp:Button id="btnSuchenBeispLast" runat="server" Text="Letzte Suche" Visible="false" />
<asp:Button id="btnSuchenBeispAuswahl" runat="server" Text="Aktuelle Auswahl" />
