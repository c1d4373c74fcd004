<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeDAVorhanden" %>
<p class="legende"><img src="../../bilder/biDetail1.gif" alt="1" /> Detailanalyse (1 bis 4) vorhanden, nicht durchgeführt.</p>
