<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.Rechteverwaltung" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="../allgemein/waiGrid.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Rechteverwaltung</title>

</head>
<body id="genericbody" runat="server">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1><asp:Label id="Lan__Rechteverwaltung" runat="server">Rechteverwaltung</asp:Label></h1>
<asp:Panel id="pnlallgAngaben" runat="server">
<span id="llblAllgAngaben" runat="server">Objekt:</span> <asp:Label id="lblAllgAngaben" runat="server" />
</asp:Panel>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Nur der Besitzer vergibt Rechte: kein, lesen, schreiben oder löschen je Benutzer. "Besitz übergeben" macht einen anderen Benutzer zum Besitzer; Sie wählen dabei, welches Recht Sie selbst behalten.</p></asp:Panel>
<asp:Label id="lblFehlermeldung" runat="server" CssClass="fehler" />
<asp:Panel id="pnlRechte" runat="server">
<p id="Lan__RechteAngeben" runat="server">Geben Sie an, welche Rechte die Benutzer an dem Objekt haben.</p>
<p><asp:Button id="btnAenderungenUebernehmen" runat="server" Text="Änderungen übernehmen" />
<asp:Button id="btnZurueck" runat="server" Text="Zurück" /></p>
<uc:waiGrid id="grdAktuelleRechte" runat="server" />
<p><asp:Button id="btnAenderungenUebernehmen_2" runat="server" Text="Änderungen übernehmen" />
<asp:Button id="btnZurueck_2" runat="server" Text="Zurück" /></p>
</asp:Panel>
<asp:Panel id="pnlSicherheitsAbfrage" runat="server" Visible="false">
<h2 id="Lan__BesitzUebergeben" runat="server">Besitz übergeben</h2>
<p id="Lan__HinweisRechteuebergabe" runat="server">Wollen Sie den Besitz wirklich übergeben? Welches Recht behalten Sie selbst?</p>
<p><input type="radio" id="Radio1" name="rgrpNeuesRecht" value="0" runat="server" /><asp:Label id="Lan__Keine" runat="server">kein</asp:Label>
<input type="radio" id="Radio2" name="rgrpNeuesRecht" value="1" runat="server" /><asp:Label id="Lan__Lesen" runat="server">lesen</asp:Label>
<input type="radio" id="Radio3" name="rgrpNeuesRecht" value="2" runat="server" /><asp:Label id="Lan__Schreiben" runat="server">schreiben</asp:Label>
<input type="radio" id="Radio4" name="rgrpNeuesRecht" value="3" runat="server" checked="true" /><asp:Label id="Lan__Loeschen" runat="server">löschen</asp:Label></p>
<p><asp:Button id="btnJa" runat="server" Text="Ja" /> <asp:Button id="btnNein" runat="server" Text="Nein" /></p>
</asp:Panel>
</form>
</body></html>
