<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.kennwortAendern" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Kennwort ändern</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Kennwort ändern</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<div><asp:Label runat="server" AssociatedControlID="txtKennwortAlt">Altes Kennwort</asp:Label> <asp:TextBox id="txtKennwortAlt" runat="server" TextMode="Password" /></div>
<div><asp:Label runat="server" AssociatedControlID="txtKennwort1">Neues Kennwort</asp:Label> <asp:TextBox id="txtKennwort1" runat="server" TextMode="Password" /></div>
<div><asp:Label runat="server" AssociatedControlID="txtKennwort2">Neues Kennwort wiederholen</asp:Label> <asp:TextBox id="txtKennwort2" runat="server" TextMode="Password" /></div>
<p><asp:Button id="btnAendern" runat="server" Text="Kennwort ändern" /></p>
</form>
</body></html>
