<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeitLoeschen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Fähigkeitsprofil löschen</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1 id="Lan__TitelFaegihkeitLoeschen" runat="server">Fähigkeitsprofil löschen</h1>
<p><asp:Label id="lblMeldung" runat="server" /></p>
<asp:Label id="Lan__Faehigkeitloeschentext" runat="server">Wollen Sie das Fähigkeitsprofil wirklich löschen?</asp:Label>
<asp:Panel id="pnlLoeschen" runat="server">
<asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" />
</asp:Panel>
<asp:Label id="Lan__WeitereNavigation" runat="server" Visible="false">Wählen Sie im Menü, wie es weitergeht.</asp:Label>
</form>
</body></html>
