Option Strict On
Option Explicit On

Partial Public MustInherit Class LegendeProfile
    
    '''<summary>
    '''Lan__Legende Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__Legende As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblAnforderung Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblAnforderung As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblProfilGeaendert Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblProfilGeaendert As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblFaehigkeit Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblFaehigkeit As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblProfilNichtVerfuegbar Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblProfilNichtVerfuegbar As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__Fae Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__Fae As Global.System.Web.UI.WebControls.Label
End Class
