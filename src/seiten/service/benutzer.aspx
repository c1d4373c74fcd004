<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.benutzer" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Benutzer</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="nav" runat="server" typ="mtService" />
<h1 id="lblBenutzerAnlegenBearbeiten" runat="server">Benutzer</h1>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" /></p>
<asp:Panel id="pnlStammdaten" runat="server">
 <div id="rowAdminID" runat="server"><asp:Label id="Lan__AdminID" runat="server">Administrator</asp:Label> <asp:TextBox id="txtAdminID" runat="server" Enabled="false" /></div>
 <div><asp:Label id="Lan__BenutzerIDStern" runat="server">BenutzerID *</asp:Label> <asp:TextBox id="txtBenutzerID" runat="server" /></div>
 <div><asp:Label id="Lan__VornameStern" runat="server">Vorname *</asp:Label> <asp:TextBox id="txtVorname" runat="server" /></div>
 <div><asp:Label id="Lan__ZunameStern" runat="server">Zuname *</asp:Label> <asp:TextBox id="txtZuname" runat="server" /></div>
 <div><asp:Label id="Lan__InstitutionStern" runat="server">Institution *</asp:Label> <asp:TextBox id="txtInstitution" runat="server" /></div>
 <div><asp:Label id="Lan__LizenzMELTENORStern" runat="server">Lizenz *</asp:Label> <asp:TextBox id="txtLizenzMELTENOR" runat="server" /></div>
 <div><asp:Label id="Lan__LizenzSoftwareStern" runat="server">Softwarelizenz *</asp:Label> <asp:TextBox id="txtLizenzSoftware" runat="server" />
  <asp:Label id="Lan__LizenzSoftware" runat="server" /></div>
 <div><asp:Label id="Lan__gueltigbis" runat="server">gültig bis</asp:Label>
  <asp:TextBox id="txtGueltigbisTag" runat="server" MaxLength="2" Columns="2" />.
  <asp:TextBox id="txtGueltigbisdMonat" runat="server" MaxLength="2" Columns="2" />.
  <asp:TextBox id="txtGueltigbisJahr" runat="server" MaxLength="4" Columns="4" />
  <asp:Label id="Lan__Datumsformat" runat="server">(TT.MM.JJJJ)</asp:Label></div>
 <div id="rowDBAdapter" runat="server"><asp:Label id="Lan__Datenbankadapter" runat="server">Datenbankadapter</asp:Label> <asp:TextBox id="txtDatenbankadapter" runat="server" /></div>
 <div id="rowSprachen" runat="server"><asp:Label id="Lan__Sprachen" runat="server">Sprachen</asp:Label> <asp:TextBox id="txtSprachen" runat="server" /></div>
 <div id="rowParameters" runat="server"><asp:Label id="Lan__Parameters" runat="server">Datenbankparameter</asp:Label> <asp:TextBox id="txtParameters" runat="server" /></div>
</asp:Panel>
<asp:Panel id="pnlkennwort" runat="server">
 <div><asp:Label id="Lan__Kennwort1Stern" runat="server">Kennwort *</asp:Label> <asp:TextBox id="txtKennwort1" runat="server" TextMode="Password" /></div>
 <div><asp:Label id="Lan__Kennwort2Stern" runat="server">Kennwort wiederholen *</asp:Label> <asp:TextBox id="txtKennwort2" runat="server" TextMode="Password" /></div>
</asp:Panel>
<asp:Panel id="pnlBearbeiten" runat="server">
 <div><asp:Label id="Lan__AnzahlLoginFehl" runat="server">Fehlgeschlagene Anmeldungen</asp:Label> <asp:TextBox id="txtAnzahlLoginFehl" runat="server" Columns="3" /></div>
 <div><asp:Label id="Lan__BenutzerGesperrt" runat="server">Benutzer gesperrt</asp:Label> <asp:CheckBox id="cbGesperrt" runat="server" /></div>
 <div><asp:Label id="Lan__LetzterLogin" runat="server">Letzter Login</asp:Label> <asp:Label id="lblLetzterLogin" runat="server" /></div>
 <div><asp:Label id="Lan__angelegtAm" runat="server">Angelegt am</asp:Label> <asp:Label id="lblAngelegtAm" runat="server" /></div>
 <div><asp:Label id="Lan__GeaendertAm" runat="server">Geändert am</asp:Label> <asp:Label id="lblGeaendertAm" runat="server" /></div>
</asp:Panel>
<p><asp:Label id="Lan__Hinweis" runat="server">* Pflichtfelder</asp:Label><asp:Label id="lblPlatzhalter1" runat="server" /><asp:Label id="lblplatzhalter2" runat="server" /></p>
<p><asp:Button id="btnAnlegen" runat="server" Text="Anlegen" />
<asp:Button id="btnSpeichern" runat="server" Text="Speichern" />
<asp:Button id="btnKennwortNeuFestlegen" runat="server" Text="Kennwort neu festlegen" />
<asp:Button id="btnLoeschen" runat="server" Text="Löschen" />
<asp:Button id="btnBenutzerliste" runat="server" Text="Benutzerliste" /></p>
</form>
</body></html>
