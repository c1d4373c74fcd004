<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.clsMeltenorPage" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Seite nicht mehr gültig</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Diese Seite ist nicht mehr gültig</h1><p>Das Formular wurde bereits abgeschickt oder ist veraltet. Bitte wählen Sie die Aufgabe erneut im Menü.</p><p><a href="loginWelcome.aspx">Zur Startseite</a></p>
</form>
</body></html>
