<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.loginWelcome" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Willkommen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Herzlich willkommen</h1><p>Wählen Sie eine Aufgabe im Menü.</p>
</form>
</body></html>
