<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeHMVonDMGeaendert" %>
<p class="legende"><img src="../../bilder/detailBewertet.gif" alt="Details" /> Details bewertet; <img src="../../bilder/HMVonDMGeaendert.gif" alt="!" /> <asp:Label id="Lan__ZumDetBogen" runat="server">Wert des Hauptmerkmals weicht von seinen Detailwerten ab.</asp:Label></p>
