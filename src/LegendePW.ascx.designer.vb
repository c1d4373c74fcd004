Partial Public MustInherit Class LegendePWerteA

    '''<summary>
    '''Lan__PWA3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWA3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWA5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWA5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWA2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWA2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWA1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWA1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW4 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW0-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW0 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__Profilwerte-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__Profilwerte As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__NJ-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__NJ As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWA4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWA4 As System.Web.UI.WebControls.Label

End Class

Partial Public MustInherit Class LegendePWerteF

    '''<summary>
    '''Label3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWF5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWF5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW4 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PW0-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PW0 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__Profilwerte-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__Profilwerte As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWF4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWF4 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWF3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWF3 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWF1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWF1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__NJ-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__NJ As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__PWF2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Deklaration in der Designerdatei in eine Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__PWF2 As System.Web.UI.WebControls.Label

End Class
