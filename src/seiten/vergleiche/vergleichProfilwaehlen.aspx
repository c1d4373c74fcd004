<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichProfilLinks" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="../allgemein/waiGrid.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenBeisp" Src="../suche/ucSuchenBeisp.ascx" %>
<html><head><title>Profile für den Vergleich wählen</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1><span id="imgProfilvergleichTyp" runat="server"></span> <asp:Label id="lblVergleichProfil" runat="server" /></h1>
<uc:kontextHilfe id="ucKontextHilfe1" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Wählen Sie die Profile der rechten Seite und starten Sie den Vergleich.</p></asp:Panel>
<asp:Panel id="kontextHilfeA_FFmin" runat="server" Visible="false"><p>Wählen Sie ein Anforderungsprofil. Es wird danach mit einem oder mehreren Fähigkeitsprofilen verglichen.</p></asp:Panel>
<asp:Panel id="kontextHilfeAA_Fmin" runat="server" Visible="false"><p>Wählen Sie ein oder mehrere Anforderungsprofile. Sie werden danach mit einem Fähigkeitsprofil verglichen.</p></asp:Panel>
<asp:Panel id="kontextHilfeA_AAmax" runat="server" Visible="false"><p>Wählen Sie das erste Anforderungsprofil. Es wird danach mit weiteren Anforderungsprofilen verglichen (Maximum).</p></asp:Panel>
<asp:Panel id="kontextHilfeA_AAmin" runat="server" Visible="false"><p>Wählen Sie das erste Anforderungsprofil. Es wird danach mit weiteren Anforderungsprofilen verglichen (Minimum).</p></asp:Panel>
<asp:Panel id="kontextHilfeF_FFmax" runat="server" Visible="false"><p>Wählen Sie das erste Fähigkeitsprofil. Es wird danach mit späteren Fähigkeitsprofilen desselben Klienten verglichen (Maximum).</p></asp:Panel>
<asp:Panel id="kontextHilfeF_FFmin" runat="server" Visible="false"><p>Wählen Sie das erste Fähigkeitsprofil. Es wird danach mit späteren Fähigkeitsprofilen desselben Klienten verglichen (Minimum).</p></asp:Panel>
<p><asp:Label id="lblMeldung" runat="server" CssClass="fehler" EnableViewState="false" /></p>
<uc:waiGrid id="Liste" runat="server" />
<p><asp:Button id="btnProfileLinks" runat="server" Text="Zurück zur linken Seite" />
<asp:Button id="btnProfileRechts" runat="server" Text="Weiter zur rechten Seite" />
<asp:Button id="btnVergleichDurchfuehren" runat="server" Text="Vergleich durchführen" />
<asp:Button id="b_tnBeispielProfile" runat="server" Text="Beispielprofile einblenden" Visible="false" /></p>
<div id="SucheIcons" runat="server"></div>
<p><uc:suchenBeisp id="UcSuchenBeisp1" runat="server" Visible="false" /></p>
</form>
</body></html>
