<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.firmaAuswaehlen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="firmenListe" Src="../allgemein/ucFirmenListe.ascx" %>
<html><head><title>Firma auswählen</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="lbltitelFirmenliste" runat="server" Text="Firma für das duplizierte Anforderungsprofil auswählen" /></h1>
<uc:firmenListe id="UcListe" runat="server" />
<p><asp:Button id="btnUebernehmen" runat="server" Text="Übernehmen" /></p>
</form>
</body></html>
