Option Strict On
Option Explicit On


Partial Public Class exportAuswahl

    '''<summary>
    '''Control Lan__Firmen.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Firmen As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__Anforderungsprofile.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Anforderungsprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__Klienten.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Klienten As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__Faehigkeitesprofile.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Faehigkeitesprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__Vergleiche.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Vergleiche As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__Kombination.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Kombination As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control ReiheBeispielprofile.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ReiheBeispielprofile As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control Lan__Beispielprofile.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Beispielprofile As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__BeispielprofileVorschlagen.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__BeispielprofileVorschlagen As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control Lan__ExportWaehlen.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__ExportWaehlen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
