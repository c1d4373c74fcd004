<%@ Page Language="C#" AutoEventWireup="false" EnableViewState="false" Inherits="nornetia.Ordnerverwaltung" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="LegendeOrdner" Src="../allgemein/LegendeOrdner.ascx" %>
<html><head><title>Persönliche Ordner</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtKein" />
<h1 id="Lan__PersoenlicheOrdner" runat="server">Persönliche Ordner</h1>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<asp:Label id="lblSelectedElement" runat="server" />
<asp:Panel id="pnlOrdner" runat="server">
<asp:Button id="btnCreateTree" runat="server" Text="Neuer Ordner" />
<asp:Button id="btnRenameElement" runat="server" Text="Umbenennen" />
<asp:Button id="btnRemoveElement" runat="server" Text="Entfernen" />
<asp:Button id="btnAddItem" runat="server" Text="Objekte einfügen" />
<asp:Button id="btnCopyElement" runat="server" Text="Kopieren" />
<asp:Button id="btnMoveElement" runat="server" Text="Verschieben" />
</asp:Panel>
<asp:Panel id="pnlOrdnerEinfuegen" runat="server" Visible="false">
<label for="txtFolderName">Name des neuen Ordners</label> <asp:TextBox id="txtFolderName" runat="server" MaxLength="100" />
<asp:Button id="btnDoCreateFolder" runat="server" Text="Anlegen" />
<asp:Button id="btnAbortCreateFolder" runat="server" Text="Abbrechen" />
<asp:Label id="lblCreateFolderError" runat="server" CssClass="fehler" />
</asp:Panel>
<asp:Panel id="pnlUmbenennen" runat="server" Visible="false">
<asp:Label id="Lan__HinweistextUmbenennen" runat="server">Neuer Name für</asp:Label> <asp:Label id="lblOrdnerText" runat="server" />:
<asp:TextBox id="txtNewName" runat="server" MaxLength="100" />
<asp:Button id="btnDoRename" runat="server" Text="Umbenennen" />
<asp:Button id="btnAbortRename" runat="server" Text="Abbrechen" />
<asp:Label id="lblRenameError" runat="server" CssClass="fehler" />
</asp:Panel>
<asp:Panel id="pnlRemoveElement" runat="server" Visible="false">
<asp:Label id="Lan__RemoveHinweis" runat="server">Soll das ausgewählte Element mit seinem Inhalt aus den Ordnern entfernt werden?</asp:Label>
<asp:Button id="btnDoRemove" runat="server" Text="Entfernen" />
<asp:Button id="btnAbortRemove" runat="server" Text="Abbrechen" />
</asp:Panel>
<asp:Panel id="pnlCopyElement" runat="server" Visible="false">
<asp:Label id="Lan__HinweisKopieren" runat="server">Kopieren nach</asp:Label>
<asp:DropDownList id="lstCopyTarget" runat="server" />
<asp:Button id="btnDoCopyElement" runat="server" Text="Kopieren" />
<asp:Button id="btnAbortCopyElement" runat="server" Text="Abbrechen" />
<asp:Label id="lblCopyError" runat="server" CssClass="fehler" />
</asp:Panel>
<asp:Panel id="pnlMoveElement" runat="server" Visible="false">
<asp:Label id="Lan__TextMoveElement" runat="server">Verschieben nach</asp:Label>
<asp:DropDownList id="lstMoveTarget" runat="server" />
<asp:Button id="btnDoMoveElement" runat="server" Text="Verschieben" />
<asp:Button id="btnAbortMoveElement" runat="server" Text="Abbrechen" />
<asp:Label id="lblMoveError" runat="server" CssClass="fehler" />
</asp:Panel>
<asp:Panel id="pnlEinfuegen" runat="server" Visible="false">
<h2 id="Lan__ElementEinfuegen" runat="server">Objekte einfügen</h2>
<asp:Label id="Lan__EinfuegenHinweis" runat="server">Welche Objekte sollen in den ausgewählten Ordner eingefügt werden?</asp:Label><br />
<asp:Button id="btnFirmen" runat="server" Text="Firmen" />
<asp:Button id="btnAnforderungsprofile" runat="server" Text="Anforderungsprofile" />
<asp:Button id="btnKlienten" runat="server" Text="Klienten" />
<asp:Button id="btnFaehigkeitsprofile" runat="server" Text="Fähigkeitsprofile" />
<asp:Button id="btnVergleiche" runat="server" Text="Vergleiche" />
<asp:Button id="btnKombination" runat="server" Text="Kombination" />
</asp:Panel>
<asp:Panel id="pnlOrdnerInhalt" runat="server" />
<uc:LegendeOrdner id="LegendeOrdner1" runat="server" />
</form>
</body></html>
