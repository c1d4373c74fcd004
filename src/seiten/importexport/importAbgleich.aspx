<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.importAbgleich" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="../allgemein/waiGrid.ascx" %>
<html><head><title>Import abgleichen</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<asp:Panel id="pnlAbgleich" runat="server">
 <h1><asp:Label id="Lan__AbgleichImportMitDatenbank" runat="server">Abgleich des Imports mit der Datenbank</asp:Label></h1>
 <asp:Button id="btnUebernehmen" runat="server" Text="Übernehmen" /><asp:Label id="lblplatzhalter1" runat="server" />
 <h2 id="Lan__AbgleichKlienten" runat="server">Klienten, die es schon gibt</h2>
 <uc:waiGrid id="dataGridKlienten" runat="server" />
 <h2 id="Lan__AbgleichFirmen" runat="server">Firmen, die es schon gibt</h2>
 <uc:waiGrid id="dataGridFirmen" runat="server" />
 <asp:Button id="btnUebernehmen_2" runat="server" Text="Übernehmen" /><asp:Label id="lblplatzhalter2" runat="server" />
</asp:Panel>
<asp:Panel id="pnlErfolg" runat="server" Visible="false">
 <asp:Panel id="pnlImportErfolg" runat="server" Visible="false"><p id="Lan__ImportErfolgreich" runat="server">Der Import war erfolgreich.</p></asp:Panel>
 <asp:Panel id="pnlFremdImportErfolg" runat="server" Visible="false"><asp:Label id="lblFremdImportErfolg" runat="server" /></asp:Panel>
</asp:Panel>
</form>
</body></html>
