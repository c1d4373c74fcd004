<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.listebenutzer" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="../allgemein/waiGrid.ascx" %>
<html><head><title>Benutzerliste</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1 id="Lan__ListeDerBenutzer" runat="server">Liste der Benutzer</h1>
<uc:waiGrid id="dgBenutzerListe" runat="server" />
<p><asp:Button id="btnNeuerBenutzer" runat="server" Text="Neuer Benutzer" /></p>
</form>
</body></html>
