<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucKontextHilfe" %>
<asp:Button id="btnKontextHilfe" runat="server" Text="Kontexthilfe einblenden" />
<asp:Button id="btnKontextHilfeAus" runat="server" Text="Kontexthilfe ausblenden" />
