<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.benutzerSession" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="../allgemein/waiGrid.ascx" %>
<html><head><title>Sessionverwaltung</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1 id="Lan__Sessionverwaltung" runat="server">Sessionverwaltung</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<uc:waiGrid id="Liste" runat="server" />
<p><asp:Button id="btnBenutzerAbmelden" runat="server" Text="Ausgewählte Benutzer abmelden" />
<asp:Button id="btnAnzeigeAktualisieren" runat="server" Text="Anzeige aktualisieren" /></p>
<p><asp:Label id="lblDoppelteAnmeldung" runat="server" />
<asp:Button id="btnDoppelteAnmeldung" runat="server" Text="Doppelte Anmeldung erlauben/verbieten" /></p>
<asp:Panel id="pnlDatenbankverwaltung" runat="server" Visible="false">
 <h2 id="Lan__Datenbankverwaltung" runat="server">Datenbankverwaltung</h2>
 <p><asp:Button id="btnKomprimieren" runat="server" Text="Datenbank komprimieren" /></p>
</asp:Panel>
</form>
</body></html>
