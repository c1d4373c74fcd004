Partial Public Class anforderungLoeschen

    '''<summary>
    '''btnJa Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents btnJa As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnNein Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents btnNein As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblMeldung Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents lblMeldung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlLoeschen Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents pnlLoeschen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__Anforderungloeschentext Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents Lan__Anforderungloeschentext As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__WeitereNavigation Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents Lan__WeitereNavigation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__AnforderungsprofilLoeschen Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents Lan__AnforderungsprofilLoeschen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
