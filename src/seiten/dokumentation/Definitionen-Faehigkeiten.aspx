<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.Definitionen_faehigkeiten" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Definitionen der Fähigkeitsmerkmale</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1>Definitionen der Fähigkeitsmerkmale</h1>
<asp:Label id="lblContent" runat="server" />
</form>
</body></html>
