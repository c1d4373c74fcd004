<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.optFrauHerr" %>
<input type="radio" id="rbFrau" name="Anrede" value="Frau" runat="server" /><label for="rbFrau">Frau</label>
<input type="radio" id="rbHerr" name="Anrede" value="Herr" runat="server" /><label for="rbHerr">Herr</label>
