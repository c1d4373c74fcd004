<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichSpeichern" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Profilvergleich speichern</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1>Profilvergleich speichern</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" EnableViewState="false" /></p>
<asp:Panel id="pnlGespeichert" runat="server" Visible="false"><p><asp:Label id="lblVergleichSpeichernOK" runat="server" /></p></asp:Panel>
<p><asp:Button id="btnListeVergleiche" runat="server" Text="Zur Liste der Vergleiche" Visible="false" />
<asp:Button id="btnZurueckVerglecih" runat="server" Text="Zurück zum Vergleich" /></p>
</form>
</body></html>
