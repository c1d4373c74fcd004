<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeZumHBogen" %>
<p class="legende"><img src="../../bilder/zumHauptBogen.gif" alt="H" /> <asp:Label id="Lan__ZumHBogen" runat="server">Die Schaltfläche mit der Nummer führt zurück zum Bogen des übergeordneten Merkmals.</asp:Label></p>
