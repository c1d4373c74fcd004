<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichLoeschen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Profilvergleich löschen</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1 id="Lan__VergleichLoeschen" runat="server">Profilvergleich löschen</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<p><asp:Label id="Lan__VergleichLoeschentext" runat="server">Der geöffnete bzw. die ausgewählten Profilvergleiche werden gelöscht.</asp:Label></p>
<asp:Panel id="pnlVergleichNamen" runat="server" />
<asp:Panel id="pnlLoeschen" runat="server"><p>Wirklich löschen? <asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" /></p></asp:Panel>
<p><asp:Label id="Lan__MenueNavigation" runat="server">Wählen Sie die nächste Aufgabe im Menü.</asp:Label> <asp:Button id="btnListeVergleiche" runat="server" Text="Zur Liste der Vergleiche" /></p>
</form>
</body></html>
