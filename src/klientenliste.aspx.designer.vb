Option Strict On
Option Explicit On


Partial Public Class klientenListe

    '''<summary>
    '''btnAbbrechen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld aus der Designerdatei in die Codedatei verschieben.
    '''</remarks>
    Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''kontextHilfe-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld aus der Designerdatei in die Codedatei verschieben.
    '''</remarks>
    Protected WithEvents kontextHilfe As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__UeberschriftKlientenliste-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld aus der Designerdatei in die Codedatei verschieben.
    '''</remarks>
    Protected WithEvents Lan__UeberschriftKlientenliste As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UcListe-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld aus der Designerdatei in die Codedatei verschieben.
    '''</remarks>
    Protected UcListe As Global.nornetia.ucKlientenListe
End Class
