<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.benutzerLoeschen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Benutzer löschen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1 id="Lan__BenutzerLoeschen" runat="server">Benutzer löschen</h1>
<asp:Panel id="pnlLoeschen" runat="server">
 <p><asp:Label id="Lan__Benutzerloeschentext" runat="server">Wollen Sie den Benutzer wirklich löschen? Seine Objekte werden Ihnen übergeben.</asp:Label></p>
 <p><asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" /></p>
</asp:Panel>
<asp:Panel id="pnlgeloescht" runat="server">
 <p id="Lan__BenutzerWurdeGeloescht" runat="server">Der Benutzer wurde gelöscht.</p>
 <p><asp:Label id="lblMeldung" runat="server" /></p>
 <p><a href="benutzerliste.aspx">Zur Benutzerliste</a></p>
</asp:Panel>
</form>
</body></html>
