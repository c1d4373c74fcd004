<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.klientenListe" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKlientenListe" Src="../allgemein/ucKlientenListe.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucSuchenKlienten" Src="../suche/ucSuchenKlienten.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Klienten</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1><asp:Label id="Lan__UeberschriftKlientenliste" runat="server">Klienten</asp:Label></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server"><p>Die Liste zeigt alle Klienten, die Sie sehen dürfen. Ein Klick auf den Namen öffnet den Klienten, ein Klick auf die Zahl seine Fähigkeitsprofile, ein Klick auf eine Spaltenüberschrift sortiert.</p></asp:Panel>
<uc:ucSuchenKlienten id="SuchenKlienten" runat="server" />
<uc:ucKlientenListe id="UcListe" runat="server" />
<p><asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
