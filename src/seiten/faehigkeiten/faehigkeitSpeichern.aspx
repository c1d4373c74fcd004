<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeitSpeichern" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Fähigkeitsprofil speichern</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1>Fähigkeitsprofil speichern</h1>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<asp:Panel id="pnlNichtBeurteilt" runat="server" Visible="false">
<p><asp:Label id="lblNichtBeurteilt" runat="server" /></p>
<p><asp:Label id="Lan__WollenSieFaehigkeitSpeichern" runat="server">Wollen Sie das Fähigkeitsprofil trotzdem speichern?</asp:Label></p>
<p><asp:CheckBox id="cbAuto" runat="server" /> <asp:Label id="Lan__BeurteilungsmodusAufKSetzten" runat="server" AssociatedControlID="cbAuto">Beurteilungsmodus der nicht beurteilten Merkmale auf K (keine Beurteilung) setzen</asp:Label></p>
<p><asp:Button id="btnJa" runat="server" Text="Ja, speichern" /></p>
</asp:Panel>
<asp:Panel id="pnlGespeichert" runat="server" Visible="false">
<p><asp:Label id="lblFaehigkeitSpeichernOK" runat="server" /></p>
</asp:Panel>
<p><asp:Button id="btnZurueckFaehigkeitsmerkmale" runat="server" Text="Zu den Merkmalen" />
<asp:Button id="btnZurueckFaehigkeitHauptseite" runat="server" Text="Zu den Profildaten" />
<asp:Button id="btnListeAlleFaehigkeiten" runat="server" Text="Liste der Fähigkeitsprofile" Visible="false" /></p>
</form>
</body></html>
