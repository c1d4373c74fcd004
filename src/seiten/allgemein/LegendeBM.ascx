<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeBM" %>
<p class="legende">BM = Beurteilungsmodus: K = keine Beurteilung; A, B, T = weitere Beurteilungsmodi; leer = nicht festgelegt.</p>
