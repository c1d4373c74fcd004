<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungSpeichern" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Anforderungsprofil speichern</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1>Anforderungsprofil speichern</h1>
<p><asp:Label id="lblMeldung" runat="server" /></p>
<asp:Panel id="pnlNichtBeurteilt" runat="server" Visible="false">
<p><asp:Label id="lblNichtBeurteilt" runat="server" /></p>
<p>Wollen Sie das Anforderungsprofil trotzdem speichern?</p>
<p><asp:CheckBox id="cbAuto" runat="server" Text="Beurteilungsmodus der nicht beurteilten Merkmale auf K setzen" /></p>
<p><asp:Button id="btnJa" runat="server" Text="Ja" /></p>
</asp:Panel>
<asp:Panel id="pnlGespeichert" runat="server" Visible="false">
<p><asp:Label id="lblAnforderungSpeichernOK" runat="server" /></p>
</asp:Panel>
<p><asp:Button id="btnZurueckAnforderungsmerkmale" runat="server" Text="Zu den Merkmalen" /> <asp:Button id="btnZurueckAnforderungHauptseite" runat="server" Text="Zu den Profildaten" /> <asp:Button id="btnListeAlleAnforderungen" runat="server" Text="Anforderungsprofile der Firma" Visible="false" /></p>
</form>
</body></html>
