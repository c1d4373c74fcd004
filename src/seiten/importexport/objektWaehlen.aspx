<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.objektWaehlen" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Objekte wählen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1>Objekte wählen: <asp:Label id="lblBereich" runat="server" /></h1>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<asp:Panel id="pnlKombination" runat="server">
<asp:Button id="btnFirmen" runat="server" Text="Firmen" />
<asp:Button id="btnAnforderungen" runat="server" Text="Anforderungsprofile" />
<asp:Button id="btnKlienten" runat="server" Text="Klienten" />
<asp:Button id="btnFaehigkeiten" runat="server" Text="Fähigkeitsprofile" />
<asp:Button id="btnVergleiche" runat="server" Text="Vergleiche" />
</asp:Panel>
<asp:Panel id="pnlListe" runat="server" />
<p><asp:Button id="btnWeiter" runat="server" Text="Weiter" />
<asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
