<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.Definitionen_anforderungen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Definitionen der Anforderungsmerkmale</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1>Definitionen der Anforderungsmerkmale</h1>
<asp:Label id="lblContent" runat="server" />
<p><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" OnClientClick="history.back(); return false;" /></p>
</form>
</body></html>
