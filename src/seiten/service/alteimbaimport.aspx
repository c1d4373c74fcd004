<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.alteMeltenorImport" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Alte Daten importieren</title>

</head>
<body>
<form id="form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Alte Daten importieren</h1>
<p><asp:Label id="Lan__Info" runat="server">Die Daten der alten Datenbank werden Schritt für Schritt übernommen. Jeder Schritt wird erst möglich, wenn der vorige abgeschlossen ist.</asp:Label></p>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<table>
 <tr><td><asp:Label id="Lan__SchrittFirmen" runat="server">1. Firmen</asp:Label></td><td><asp:Button id="btnFirmenImportieren" runat="server" Text="Firmen importieren" /></td></tr>
 <tr><td><asp:Label id="Lan__SchrittAnforderungen" runat="server">2. Anforderungsprofile</asp:Label></td><td><asp:Button id="btnAnforderungenImportieren" runat="server" Text="Anforderungsprofile importieren" /></td></tr>
 <tr><td><asp:Label id="Lan__SchrittKlienten" runat="server">3. Klienten</asp:Label></td><td><asp:Button id="btnKlientenImportieren" runat="server" Text="Klienten importieren" /></td></tr>
 <tr><td><asp:Label id="Lan__SchrittFaehigkeiten" runat="server">4. Fähigkeitsprofile</asp:Label></td><td><asp:Button id="btnFaehigkeitenImportieren" runat="server" Text="Fähigkeitsprofile importieren" /></td></tr>
 <tr><td><asp:Label id="Lan__SchrittVergleiche" runat="server">5. Profilvergleiche</asp:Label></td><td><asp:Button id="btnVergleicheImportieren" runat="server" Text="Profilvergleiche importieren" /></td></tr>
 <tr><td><asp:Label id="Lan__SchrittBenutzer" runat="server">6. Benutzer</asp:Label></td><td><asp:Label id="Lan__SchrittRechte" runat="server">alte Benutzer neuen Benutzern zuordnen (Rechte und Besitz)</asp:Label></td></tr>
</table>
<asp:Button id="btnImportAnhalten" runat="server" Text="Import anhalten" />
<asp:Panel id="pnlBenutzer" runat="server" Visible="false">
 <h2><asp:Label id="Lan__BenutzerEinordnen" runat="server">Alte Benutzer einordnen</asp:Label></h2>
 <asp:Panel id="pnlBenutzerListe" runat="server" />
 <asp:Button id="btnEinordnen" runat="server" Text="Einordnen" />
</asp:Panel>
</form>
</body></html>
