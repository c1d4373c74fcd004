Public Class vergleicheListe
	Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

	Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
	Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
	Protected WithEvents lblTitelProfilvergleiche As System.Web.UI.WebControls.Label

	'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
	'Das Bearbeiten mit dem Code-Editor ist zulässig.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents UcListe As nornetia.ucVergleichListe

	'HINWEIS: Der Einzelblattgenerator benötigt die folgende Plazierung der Methodendeklaration.
	'Sie kann mit dem Web Form Designer modifiziert werden.
	'Fügen Sie keinen anderen Code, außer dem mit dem Designer modifizierten oder generierten Code.
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: Der Einzelblattgenerator benötigt diesen Methodenaufruf.
		'Nicht mit dem Code-Editor bearbeiten.
		InitializeComponent()
	End Sub

#End Region
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aktuelleSeiteIstAktualisiert As Boolean = False

        ' This runs before any session flag or list is read.
        sm.validateMe(Me)

        ' Temporary results skip the type selection from the request and the refresh below, so the
        ' list is shown as it is.
        If sm(Hilfsklassen.SessionFlags.flTempVergleiche) = True Then
            'If aufgerufen über Download-Popup
            lblTitelProfilvergleiche.Text = rm.getMeldung("MTemporaereVergleichergebnisse")
            aktuelleSeiteIstAktualisiert = True

        Else
            If Not IsPostBack Then
                ' An empty, missing or unknown "v" matches no case and leaves ProfilVergleichTyp
                ' as it was.
                Dim vT As String = Request("v")

                'we have to set the ProfilVergleichTyp
                'This code is only executed when a re-sort of the ucVergleichListe is initiated
                'or when the Params come from the HTML-page vergleicheListe
                'The initial value for the ucVergleichListe is set in sucheMan.vergleichzuweisen

                Select Case vT
                    Case "AFFmin"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtA_FFmin
                    Case "AAFmin"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtAA_Fmin
                    Case "AAAmin"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtA_AAmin
                    Case "FFFmin"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtF_FFmin
                    Case "AAAmax"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtA_AAmax
                    Case "FFFmax"
                        sm.VergleichListe.ProfilVergleichTyp = nornetia.Profile.clsVergleich.pvTyp.pvtF_FFmax
                End Select
            End If

            lblTitelProfilvergleiche.Text = rm.getMeldung("MVerfuegbareProfilvergleiche")
            aktuelleSeiteIstAktualisiert = False
        End If

        'Ist Aktualisisieren noetig?
        If myName.CompareTo(Hilfsklassen.clsUtilites.extractSeiteName(Request.ServerVariables("HTTP_REFERER"))) <> 0 Then
            'User kommt nicht von sich selbst (Über Reload-Button z.b.) -> Aktualisieren
            If aktuelleSeiteIstAktualisiert = False Then
                ' Refresh only when the referrer is another page and the temporary-comparison
                ' branch did not run. A reload of this page keeps the current list.
                DirectCast(sm.VergleichListe, Hilfsklassen.clsSLProfile).aktualisieren()
            End If
        End If

        'Abbrechen-Button abhaengig von letzten Suchergebnis und Seitenname hinzufuegen bzw. entfernen
        sm.abbruchStack.push(Me, False)
        ' This is read after this page has been pushed onto abbruchStack, so the button reflects
        ' the stack including this page.
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)


        ' An overfilled list is never rendered. The search is run again so the user can narrow it.
        If sm.VergleichListe.Liste.Ueberfuellt Then
            'Nur eingrenzung Suchen ist moeglich
            sm.SucheMan.suchen(ObjektSuche.SuchTyp.stVergleich, Page, False)
        Else
            UcListe.go(sm.VergleichListe.Liste)
        End If


    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub
End Class
