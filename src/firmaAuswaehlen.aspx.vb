Partial Public Class firmaAuswaehlen
	Inherits clsMeltenorPage


	Protected WithEvents btnUebernehmen As System.Web.UI.WebControls.Button
	Protected WithEvents lbltitelFirmenliste As System.Web.UI.WebControls.Label
    Protected UcListe As ucFirmenListe

    Public Sub New()
        MyBase.New()
        ' Page_Load is attached here by hand; adding Handles MyBase.Load as well would run it
        ' twice per request.
        AddHandler MyBase.Load, AddressOf Page_Load
    End Sub

#Region " Vom Web Form Designer generierter Code "

	'Dieser Aufruf ist für den Web Form-Designer erforderlich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich.
		'Der Code kann mit dem Code-Editor geändert werden.
		InitializeComponent()

	End Sub

#End Region

	''' <summary>
	''' Shows the companies with one radio button each; the picked one becomes sm.FirmenListe's
	''' selection, which btnUebernehmen_Click takes over.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
		sm.validateMe(Me)
		If Not IsPostBack Then sm.FirmenListe.aktualisieren()
		sm.FirmenListe.Liste.Flag(LBaseDBObjectFlags.flSingleSelection) = True
		UcListe.go(sm.FirmenListe.Liste)
		sm.FirmenListe.Liste.Flag(LBaseDBObjectFlags.flSingleSelection) = False
	End Sub

	Private Sub btnUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUebernehmen.Click
		' With no company picked the click does nothing and the page stays open.
		If Not sm.FirmenListe.SelectedItem Is Nothing Then
            'Firma in Anforderung übernehmen
            With sm.AnforderungenListe.SelectedItem
                .AID = -1
                .Firma = sm.FirmenListe.SelectedItem
                .State = clsBaseDbObject.ObjectState.osNewDupliziert
                .Rechte = ObjektRecht.orBESITZER
            End With
			Response.Redirect("../anforderungen/anforderungSpeichern.aspx")
		End If
	End Sub

End Class
