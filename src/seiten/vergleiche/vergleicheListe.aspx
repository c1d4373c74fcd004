<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleicheListe" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="liste" Src="../allgemein/ucVergleichListe.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenVer" Src="../suche/ucSuchenVer.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<%@ Register TagPrefix="uc" TagName="legendeVergleiche" Src="../allgemein/LegendeVergleiche.ascx" %>
<%@ Register TagPrefix="uc" TagName="legendeProfile" Src="../allgemein/LegendeProfile.ascx" %>
<%@ Register TagPrefix="uc" TagName="legendeHMDM" Src="../allgemein/LegendeHM_DM.ascx" %>
<html><head><title>Profilvergleiche</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1><asp:Label id="lblTitelProfilvergleiche" runat="server" /></h1>
<uc:kontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Ein Klick auf das Vergleichssymbol öffnet den Vergleich, ein Klick auf ein Profil öffnet das Profil. Markierte Vergleiche können gespeichert oder gelöscht werden.</p></asp:Panel>
<p><uc:suchenVer id="ucSuchenVer" runat="server" /></p>
<uc:liste id="UcListe" runat="server" />
<p><asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<uc:legendeVergleiche id="ucLegendeVergleiche" runat="server" />
<uc:legendeProfile id="ucLegendeProfile" runat="server" />
<uc:legendeHMDM id="ucLegendeHMDM" runat="server" />
</form>
</body></html>
