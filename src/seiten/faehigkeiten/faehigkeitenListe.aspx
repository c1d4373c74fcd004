<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeitenListe" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucFaehigkeitenListe" Src="../allgemein/ucFaehigkeitenListe.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucSuchenFae" Src="../suche/ucSuchenFae.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Fähigkeitsprofile</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1><asp:Label id="lblTitelListeFaehigkeiten" runat="server">Fähigkeitsprofile</asp:Label></h1>
<asp:Label id="Titel" runat="server" />
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Die Liste zeigt die Fähigkeitsprofile des gewählten Klienten oder alle. Der Bogen öffnet die Merkmale, der zweite Verweis die Profildaten.</p></asp:Panel>
<uc:ucSuchenFae id="SuchenFae" runat="server" />
<uc:ucFaehigkeitenListe id="UcListe" runat="server" />
<asp:Button id="btnAbbrechen" runat="server" Text="Zurück" />
</form>
</body></html>
