<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.clsMeltenorPage" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Objekt nicht verfügbar</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Das Objekt ist nicht verfügbar</h1><p>Es ist kein Objekt mehr ausgewählt, oder es wurde inzwischen gelöscht.</p><p><a href="loginWelcome.aspx">Zur Startseite</a></p>
</form>
</body></html>
