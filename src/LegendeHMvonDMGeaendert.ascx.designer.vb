Option Strict On
Option Explicit On

Partial Public MustInherit Class LegendeHMVonDMGeaendert
    
    '''<summary>
    '''Lan__ZumDetBogen Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__ZumDetBogen As Global.System.Web.UI.WebControls.Label
End Class
