<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeHBedarf" %>
<p class="legende">H = Handlungsbedarf beim Merkmal.</p>
