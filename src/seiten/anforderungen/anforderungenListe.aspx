<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungenListe" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="liste" Src="../allgemein/ucAnforderungenListe.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenAnf" Src="../suche/ucSuchenAnf.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenBeisp" Src="../suche/ucSuchenBeisp.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Anforderungsprofile</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="lblTitelAnforderungsliste" runat="server" /></h1>
<uc:kontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Die Liste zeigt die Anforderungsprofile der gewählten Firma oder aller Firmen. Der Bogen öffnet die Merkmale, die Tätigkeit die Profildaten.</p></asp:Panel>
<asp:Panel id="kontextHilfebeispiele" runat="server" Visible="false"><p>Die Liste zeigt die Beispielprofile. Der Bogen öffnet die Merkmale, die Tätigkeit die Profildaten.</p></asp:Panel>
<p><uc:suchenAnf id="SuchenAnf" runat="server" /><uc:suchenBeisp id="SuchenBeisp" runat="server" Visible="false" /></p>
<uc:liste id="UcListe" runat="server" />
<p><asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
