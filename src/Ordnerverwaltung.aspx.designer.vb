Option Strict On
Option Explicit On

Partial Public Class Ordnerverwaltung

    '''<summary>
    '''pnlOrdnerInhalt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Modifizieren verschieben Sie die Felddeklaration von der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlOrdnerInhalt As System.Web.UI.WebControls.Panel
End Class
