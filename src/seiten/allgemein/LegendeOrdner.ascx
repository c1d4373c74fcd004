<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeOrdner" %>
<div class="legende">
<asp:Label id="Lan__Legende" runat="server">Legende</asp:Label>:
<asp:Label id="Label1" runat="server"><img src="../../bilder/meltenor-fi.gif" alt="FI" border="0"></asp:Label> <asp:Label id="Lan__Firma" runat="server">Firma</asp:Label>
<asp:Label id="Label2" runat="server"><img src="../../bilder/meltenor-a.gif" alt="A" border="0"></asp:Label> <asp:Label id="Lan__Anforderung" runat="server">Anforderungsprofil</asp:Label>
<asp:Label id="Label3" runat="server"><img src="../../bilder/meltenor-k.gif" alt="K" border="0"></asp:Label> <asp:Label id="Lan__Klient" runat="server">Klient</asp:Label>
<asp:Label id="Label4" runat="server"><img src="../../bilder/meltenor-f.gif" alt="F" border="0"></asp:Label> <asp:Label id="Lan__Faehigkeit" runat="server">Fähigkeitsprofil</asp:Label>
<asp:Label id="Label5" runat="server"><img src="../../bilder/meltenor-v.gif" alt="V" border="0"></asp:Label> <asp:Label id="Lan__Vergleich" runat="server">Vergleich</asp:Label>
<asp:Label id="Label9" runat="server" />
</div>
