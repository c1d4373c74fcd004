<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenAnf" %>
<asp:Button id="btnSuchenAnfNeu" runat="server" Text="Anforderungsprofile suchen" />
<asp:Button id="btnSuchenAnfLast" runat="server" Text="Letzte Suche" Visible="false" />
<asp:Button id="btnSuchenAnfAuswahl" runat="server" Text="Aktuelle Auswahl" />
