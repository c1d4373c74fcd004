<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.firmenListe" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucFirmenListe" Src="../allgemein/ucFirmenListe.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucSuchenFirmen" Src="../suche/ucSuchenFirmen.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Firmen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="Lan__UeberschriftFirmenliste" runat="server">Firmen</asp:Label> <asp:Label id="Titel" runat="server"></asp:Label></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server"><p>Die Liste zeigt alle Firmen, die Sie sehen dürfen. Ein Klick auf den Namen öffnet die Firma, ein Klick auf die Zahl ihre Anforderungsprofile, ein Klick auf eine Spaltenüberschrift sortiert.</p></asp:Panel>
<uc:ucSuchenFirmen id="SuchenFirmen" runat="server" />
<uc:ucFirmenListe id="UcListe" runat="server" />
<p><asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
