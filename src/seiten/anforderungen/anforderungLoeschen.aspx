<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungLoeschen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Anforderungsprofil löschen</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1 id="Lan__AnforderungsprofilLoeschen" runat="server">Anforderungsprofil löschen</h1>
<p><asp:Label id="lblMeldung" runat="server" /></p>
<p><asp:Label id="Lan__Anforderungloeschentext" runat="server" Text="Wollen Sie das Anforderungsprofil wirklich löschen?" /></p>
<asp:Panel id="pnlLoeschen" runat="server"><p><asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" /></p></asp:Panel>
<p><asp:Label id="Lan__WeitereNavigation" runat="server" Text="Wählen Sie die nächste Aufgabe im Menü." Visible="false" /></p>
</form>
</body></html>
