Option Strict Off
Option Explicit On

Partial Public Class benutzerssprache
    
    '''<summary>
    '''btnAuswaehlen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents btnAuswaehlen As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''drpSprachen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents drpSprachen As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''Form1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''Lan__BenutzerSpracheMeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__BenutzerSpracheMeldung As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__SpracheWaehlen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__SpracheWaehlen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''lblMeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents lblMeldung As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__Sprache-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__Sprache As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Nav-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Nav As Global.nornetia.navigation
End Class
