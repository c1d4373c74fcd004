<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucSuchenVer" %>
<asp:Button id="btnSucheVerNeu" runat="server" Text="Profilvergleiche suchen" />
<asp:Button id="btnSuchenVerLast" runat="server" Text="Letzte Suche" Visible="false" />
<asp:Button id="btnSuchenVerAuswahl" runat="server" Text="Aktuelle Auswahl" />
