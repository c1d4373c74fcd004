<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.suche" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucMerkmalBogen" Src="../allgemein/ucMerkmalBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Suche</title>

</head>
<body id="body" runat="server">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtKein" />
<h1><asp:Label id="Lan__Suche" runat="server">Suche</asp:Label>: <asp:Label id="lblBereich" runat="server" /></h1>
<uc:ucKontextHilfe id="UcKontextHilfe1" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Geben Sie Kriterien ein; mehrere Kriterien werden mit und/oder verknüpft, "nicht" kehrt ein Kriterium um. Die erweiterte Suche vergleicht auch Merkmalswerte: ein angekreuzter Wert sucht genau diesen Wert, zwei angekreuzte Werte einen Bereich. Wählen Sie unter den Treffern aus und übernehmen Sie die Auswahl in die Liste.</p></asp:Panel>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<a name="eingabe"></a>
<asp:Panel id="pnlKriterien" runat="server" />
<p><asp:Button id="btnAddKriterium" runat="server" Text="Kriterium hinzufügen" />
<asp:Button id="btnRemoveKriterium" runat="server" Text="Letztes Kriterium entfernen" />
<asp:Button id="btnLeereKriterien" runat="server" Text="Leere Kriterien einblenden" />
<asp:Button id="b_tnErweiterteSuche" runat="server" Text="Erweiterte Suche einblenden" /></p>
<p><asp:Button id="btnKriterienSpeichern" runat="server" Text="Kriterien speichern" />
<asp:Button id="btnKriterienLaden" runat="server" Text="Gespeicherte Kriterien laden" /></p>
<uc:ucMerkmalBogen id="MerkmalBogen" runat="server" />
<p><asp:Button id="btnSuchen" runat="server" Text="Suchen" />
<asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<a name="ergebnisse"></a>
<asp:Panel id="pnlSuchErgebnisse" runat="server" />
<asp:Panel id="pnlZusatz" runat="server">
<asp:Button id="btnAuswahlUebergeben" runat="server" Text="Auswahl übernehmen" />
<asp:Button id="btnAuswahlLoeschen" runat="server" Text="Auswahl verwerfen" />
<asp:Button id="btnSuchErgebnisseLoeschen" runat="server" Text="Suchergebnisse löschen" />
</asp:Panel>
</form>
</body></html>
