<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.benutzerssprache" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Sprache wählen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="Nav" runat="server" typ="mtService" />
<h1 id="Lan__SpracheWaehlen" runat="server">Sprache wählen</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<p><asp:Label id="Lan__Sprache" runat="server" AssociatedControlID="drpSprachen">Sprache</asp:Label>
<asp:DropDownList id="drpSprachen" runat="server" />
<asp:Button id="btnAuswaehlen" runat="server" Text="Auswählen" /></p>
<p><asp:Label id="Lan__BenutzerSpracheMeldung" runat="server">Die Sprache wurde gespeichert.</asp:Label></p>
</form>
</body></html>
