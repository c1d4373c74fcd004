Option Strict On
Option Explicit On
Public Class klientenListe
    Inherits clsMeltenorPage


#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer verlangt diesen Methodenaufruf
        'Das Bearbeiten ist mit dem Web Form-Designer nicht möglich.
        InitializeComponent()
    End Sub


#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        If Not sm.Login Then
            sm.referer = Request.ServerVariables("SCRIPT_NAME")
        End If
        ' Falls vorherige Seite keine Klientenliste war
        ' muss die Liste aktualisiert werden, d.h. alle Daten (Name, IDs etc) neu aus der DB geholt werden
        If myName.CompareTo(nornetia.Hilfsklassen.clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) <> 0 Then
            sm.KlientenListe.aktualisieren()
        End If

        ' When there are too many hits, the list is not shown and the page is not pushed onto the
        ' cancel stack.
        If sm.KlientenListe.Liste.Ueberfuellt Then
            ' zu viel Suchergebnisse -> Weitersuchen
            sm.SucheMan.suchen(nornetia.ObjektSuche.SuchTyp.stKlient, Me.Page, False)
        Else
            ' Liste anzeigen
            UcListe.go(sm.KlientenListe.Liste)


            ' The page is pushed before kannAbbrechen is asked, so the check already sees this
            ' page.
            sm.abbruchStack.push(Me)
            btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)

        End If
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub
End Class
