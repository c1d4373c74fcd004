Option Strict Off
Option Explicit On

Partial Public Class benutzerSession
    
    '''<summary>
    '''btnDoppelteAnmeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents btnDoppelteAnmeldung As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnAnzeigeAktualisieren-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents btnAnzeigeAktualisieren As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnBenutzerAbmelden-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents btnBenutzerAbmelden As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''Liste-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Liste As Global.nornetia.waiGrid
    
    '''<summary>
    '''lblDoppelteAnmeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents lblDoppelteAnmeldung As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__Sessionverwaltung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__Sessionverwaltung As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''Lan__Datenbankverwaltung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__Datenbankverwaltung As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''btnKomprimieren-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents btnKomprimieren As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''pnlDatenbankverwaltung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents pnlDatenbankverwaltung As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''lblMeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren Feldeadeklaration von Designerdatei in Codebehinddatei verschieben.
    '''</remarks>
    Protected WithEvents lblMeldung As Global.System.Web.UI.WebControls.Label
End Class
