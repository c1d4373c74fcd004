<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.login" %>
<html><head><title>Anmeldung</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<h1 id="Lan__HerzlichWillkommen" runat="server">Herzlich willkommen</h1>
<p id="Lan__HerzlichWillkommenEingang" runat="server">Bitte melden Sie sich an.</p>
<asp:Image id="imgAdler" runat="server" ImageUrl="../../bilder/adler.gif" AlternateText="" />
<asp:Label id="Lan__InstrumentFuerPersonaleinsatz" runat="server">Instrument für den Personaleinsatz</asp:Label>
<asp:Label id="Lan__gefoerdertdurch" runat="server"></asp:Label>
<asp:Panel id="pnlLogin" runat="server">
  <h2><asp:Label id="Lan__UeberschriftLogin" runat="server">Anmeldung</asp:Label></h2>
  <asp:Label id="lblFehlerLogin" runat="server" CssClass="fehler"></asp:Label><br />
  <asp:Label id="Lan__BenutzerID" runat="server" AssociatedControlID="txtBenutzerID">Benutzer-ID</asp:Label>
  <asp:TextBox id="txtBenutzerID" runat="server" /><br />
  <asp:Label id="Lan__Kennwort" runat="server" AssociatedControlID="txtKennwort">Kennwort</asp:Label>
  <asp:TextBox id="txtKennwort" runat="server" TextMode="Password" /><br />
  <asp:Panel id="pnlNeueLizenz" runat="server">
    <asp:Label id="Lan__Hinweis" runat="server">Ihre Lizenz ist abgelaufen oder nicht gültig.</asp:Label><br />
    <asp:Label id="Lan__Lizenz" runat="server">Lizenz</asp:Label>
    <asp:Label id="Lan__LizenzSoftwareStern" runat="server">Softwarelizenz *</asp:Label>
    <asp:TextBox id="txtLizenzSoftware" runat="server" /><br />
    <asp:Label id="Lan__gueltigbis" runat="server">gültig bis</asp:Label>
    <asp:TextBox id="txtGueltigbisTag" runat="server" MaxLength="2" Columns="2" />.
    <asp:TextBox id="txtGueltigbisdMonat" runat="server" MaxLength="2" Columns="2" />.
    <asp:TextBox id="txtGueltigbisJahr" runat="server" MaxLength="4" Columns="4" />
    <asp:Label id="Lan__Datumsformat" runat="server">(TT.MM.JJJJ)</asp:Label><br />
    <asp:Label id="Lan__AdminLizenz" runat="server">* Nur der Administrator kann die Lizenz eintragen.</asp:Label>
  </asp:Panel>
  <asp:Button id="btnAnmelden" runat="server" Text="Anmelden" />
</asp:Panel>
<p><asp:Label id="Lan__Version" runat="server">Version</asp:Label> <asp:Label id="lblVersionNr" runat="server" />
<asp:Label id="Lan__Datum" runat="server">Datum</asp:Label> <asp:Label id="lblDatum" runat="server" />
<asp:Label id="lblplatzhalter1" runat="server" /><asp:Label id="lblplatzhalter2" runat="server" /></p>
</form>
</body></html>
