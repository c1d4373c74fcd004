Option Strict Off
Option Explicit On

Partial Public MustInherit Class ucDruckenVer

    '''<summary>
    '''btnDruckenVerVer-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents btnDruckenVerVer As System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDruckenVer-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents btnDruckenVer As System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDruckenVerErg-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents btnDruckenVerErg As System.Web.UI.WebControls.Button
End Class
