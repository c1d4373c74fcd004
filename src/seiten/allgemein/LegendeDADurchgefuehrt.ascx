<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeDADurchgefuehrt" %>
<p class="legende"><img src="../../bilder/x.gif" alt="x" /> Detailanalyse durchgeführt.</p>
