<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeZumDBogen" %>
<p class="legende"><img src="../../bilder/zumDetailBogen.gif" alt="D" /> <asp:Label id="Lan__ZumDetBogen" runat="server">Die Schaltfläche mit der Nummer öffnet den Detailbogen (1 bis 4) des Merkmals.</asp:Label></p>
