<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.firmaLoeschen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Firma löschen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="Lan__FirmaLoeschen" runat="server">Firma löschen</asp:Label></h1>
<p><asp:Label id="lblMeldung" runat="server"></asp:Label></p>
<p><asp:Label id="Lan__Firmaloeschentext" runat="server">Wollen Sie die Firma mit allen Anforderungsprofilen wirklich löschen?</asp:Label></p>
<asp:Panel id="pnlLoeschen" runat="server"><p><asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" /></p></asp:Panel>
<p><asp:Label id="Lan__Navigation" runat="server">Bitte wählen Sie die nächste Aufgabe im Menü.</asp:Label></p>
</form>
</body></html>
