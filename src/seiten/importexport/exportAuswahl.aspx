<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.exportAuswahl" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Exportieren</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1 id="Lan__ExportWaehlen" runat="server">Was möchten Sie exportieren?</h1>
<ul>
 <li><a id="Lan__Firmen" runat="server" href="exportAuswahl.aspx?auswahl=firmen">Firmen</a></li>
 <li><a id="Lan__Anforderungsprofile" runat="server" href="exportAuswahl.aspx?auswahl=anforderungen">Anforderungsprofile</a></li>
 <li><a id="Lan__Klienten" runat="server" href="exportAuswahl.aspx?auswahl=klienten">Klienten</a></li>
 <li><a id="Lan__Faehigkeitesprofile" runat="server" href="exportAuswahl.aspx?auswahl=faehigkeiten">Fähigkeitsprofile</a></li>
 <li><a id="Lan__Vergleiche" runat="server" href="exportAuswahl.aspx?auswahl=vergleich">Profilvergleiche</a></li>
 <li><a id="Lan__Kombination" runat="server" href="exportAuswahl.aspx?auswahl=kombination">Kombination</a></li>
</ul>
<div id="ReiheBeispielprofile" runat="server"><ul>
 <li><a id="Lan__Beispielprofile" runat="server" href="exportAuswahl.aspx?auswahl=beispielprofile">Beispielprofile</a></li>
 <li><a id="Lan__BeispielprofileVorschlagen" runat="server" href="exportAuswahl.aspx?auswahl=beispielprofilevorschlag">Beispielprofile vorschlagen</a></li>
</ul></div>
</form>
</body></html>
