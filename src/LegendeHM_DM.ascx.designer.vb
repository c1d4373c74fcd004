Option Strict On
Option Explicit On

Partial Public MustInherit Class LegendeHMDM
    
    '''<summary>
    '''Lan__HM Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__HM As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Label1 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__MinusWert Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__MinusWert As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__PlusWert Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__PlusWert As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__DMAnzahl Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DMAnzahl As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Label3 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__HMAnzahl Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__HMAnzahl As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__DM Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DM As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Lan__H Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__H As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Label2 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Label4 Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
End Class
