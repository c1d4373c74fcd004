<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.import" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Importieren</title>

</head>
<body>
<form id="Form1" method="post" enctype="multipart/form-data" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1><asp:Label id="Lan__UeberschriftImport" runat="server">Importieren</asp:Label></h1>
<uc:kontextHilfe id="UcKontextHilfe1" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Wählen Sie die Exportdatei, die Sie erhalten haben, und geben Sie das Kennwort ein, das Ihnen der Absender genannt hat.</p></asp:Panel>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" /><br />
<asp:Label id="Lan__ImportTyp" runat="server">Art des Imports</asp:Label><br />
<input type="radio" id="rbNormal" name="importTyp" runat="server" checked="true" /><span id="Lan__Normal" runat="server">Exportdatei</span>
<input type="radio" id="rbBeispielprofile" name="importTyp" runat="server" /><span id="Lan__Beispielprofile" runat="server">Beispielprofile</span>
<input type="radio" id="rbBeispielprofileVorschlag" name="importTyp" runat="server" /><span id="Lan__BeispielprofileVorschlaege" runat="server">Vorschläge für Beispielprofile</span><br />
<asp:Label id="Lan__ImportDatei" runat="server">Importdatei</asp:Label>
<input type="file" id="uploadImportdatei" runat="server" /><asp:Label id="lblplatzhalter1" runat="server" /><br />
<asp:Label id="Lan__PasswortExport" runat="server" AssociatedControlID="txtPWD">Kennwort</asp:Label>
<asp:TextBox id="txtPWD" runat="server" TextMode="Password" /><asp:Label id="lblplatzhalter2" runat="server" /><br />
<asp:Button id="btnImport" runat="server" Text="Importieren" />
</form>
</body></html>
