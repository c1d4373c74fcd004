Option Strict On
Option Explicit On 

Imports System.Data.OracleClient
Imports System.Web.UI
Imports nornetia.Konfiguration
Imports nornetia.ObjektSuche
Imports nornetia.Hilfsklassen
Imports nornetia.Profile
Imports nornetia.Profile.clsMerkmal

Partial Public Class suche
    Inherits clsMeltenorPage

    Private kv As New clsSuchKriterienView
    ''' <summary>
    ''' Set only in Page_Load and read by the click handlers of the same request. A new page
    ''' instance starts each request with False.
    ''' </summary>
    Private KriterienFehler As Boolean = False
    ''' <summary>
    ''' Set by kriterienSpeichern when saving the criteria to the database failed.
    ''' </summary>
    Private SpeichernFehler As Boolean = False

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form Designer erforderlich.
    Protected WithEvents pnlKriterien As System.Web.UI.WebControls.Panel
    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnSuchen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAddKriterium As System.Web.UI.WebControls.Button
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents btnRemoveKriterium As System.Web.UI.WebControls.Button
    Protected WithEvents btnLeereKriterien As System.Web.UI.WebControls.Button
    Protected WithEvents btnKriterienSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents lblBereich As System.Web.UI.WebControls.Label
    Protected WithEvents pnlSuchErgebnisse As System.Web.UI.WebControls.Panel
    Protected WithEvents Liste As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnAuswahlUebergeben As System.Web.UI.WebControls.Button
    Protected WithEvents btnAuswahlLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnDummy As System.Web.UI.WebControls.Button
    Protected WithEvents btnKriterienLaden As System.Web.UI.WebControls.Button
    Protected WithEvents Lan__Suche As System.Web.UI.WebControls.Label
    Protected WithEvents b_tnErweiterteSuche As System.Web.UI.WebControls.Button
    Protected WithEvents UcKontextHilfe1 As ucKontextHilfe
    Protected WithEvents pnlZusatz As System.Web.UI.WebControls.Panel
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected WithEvents btnSuchErgebnisseLoeschen As System.Web.UI.WebControls.Button
    Protected MerkmalBogen As nornetia.ucMerkmalBogen
    Protected body As System.Web.UI.HtmlControls.HtmlGenericControl

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Sie kann mit dem Web Form Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Webformdesigner verlangt diesen Methodenaufruf
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' View state is kept in Session rather than in the page, under a key of this page's own, so a
    ''' postback never loads what another page saved.
    ''' </summary>
    Protected Overrides Function LoadPageStateFromPersistenceMedium() As Object
        Return Session("ViewState" & Request.Path)
    End Function

    Protected Overrides Sub SavePageStateToPersistenceMedium(ByVal viewState As Object)
        Session("ViewState" & Request.Path) = viewState

        ' avoid error "A potentially dangerous Request.Form value was detected."
        RegisterHiddenField("__VIEWSTATE", "")
    End Sub
#End Region

    'SuchTyp wird aus sm.LaufendeSuche gelesen
    'auf KriterienAnzeigen wird ueber sm.Laufende gesucht zugegriffen

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     Fuehrt die Objektkriteriensuche fuer verschiedene Tabellen 
        '               durch
        ' Aufrufkontext: Page_Load
        '
        ' Eingabe:      -
        ' Ausgabe       -
        '   
        ' Voraussetzung:-
        '
        ' Technical Review:
        '
        '
        ' Historie:
        ' Wann      Wer Was
        '
        ' Variablendeklaration
        Dim BO As clsLBaseDBObject
        Dim ObjektBereich As String
        Dim BO_ClassName As String
        '********************************************************************************
        If Not sm.validateMe(Me, False, True) Then
            Exit Sub
        End If

        'Falls ein Postback aufgrund eines Fehlers zurückgegangen wird, wird
        'die Meldungs-Variable so zurückgesetzt, daß immer nur die
        'letzte Meldungs-Variable angezeigt wird.
        lblMeldung.Visible = False

        'Die ObjektSuche kann fuer versch. Typen aufgerufen werden    
        'Darstellungsaenderungen von Suche zu Suche werden in SuchTyp gespeichert
        Select Case sm.SucheMan.LaufendeSuche.Typ
            ' Every SuchTyp handled elsewhere on this page has a case here. Any other value leaves
            ' BO_ClassName as Nothing.
            Case SuchTyp.stFirma, SuchTyp.stAnforderung, SuchTyp.stBeispielProfile : BO_ClassName = "anforderung"
            Case SuchTyp.stKlient, SuchTyp.stFaehigkeit : BO_ClassName = "faehigkeit"
            Case SuchTyp.stVergleich : BO_ClassName = "vergleich"
        End Select

        ' The body class selects the look per search kind. Firma and Beispielprofile use the
        ' Anforderung look, and Klient uses the Faehigkeit look.
        body.Attributes.Add("class", BO_ClassName)


        If IsPostBack Then
            'Request("btnSuchen") kann aus Formular heraus geliefert werden, oder
            '                            auch beim ersten Aufruf nach MenueWahl
            '                            da sm.SucheManager bis zum klick auf "suchen" nicht
            '                            weder geloescht noch zurueckgesetzt wird
            '                            Daher wird beim ersten Aufruf nach Menuewahl kein
            '                            Postback produziert,

            'In einem Unterformular, z.B. neue Anforderung, auf btnSuchen zugreifen.
            Try
                ' Page_Load runs before the button click handlers. This is where the posted
                ' criteria are parsed, so KriterienFehler is already set when a handler reads it.
                ' Or, not OrElse, so both Request lookups always run.
                If Request("btnSuchen") <> "" Or _
                     Request("btnAddKriterium") <> "" Then
                    kv.kriterienEingabeBearbeiten(sm.SucheMan.LaufendeSuche, Request.Params)
                End If
            Catch ex As clsMeltenorException
                KriterienFehler = True
                lblMeldung.Text = rm.getMeldung(ex)
                lblMeldung.Visible = True
                ' weiter : es kommt vor: Benutzer gibt erst alles ein, und erst dann wird Merkmal aus Liste gewaehlt  
            Catch ex As Exception
                KriterienFehler = True
                lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
                lblMeldung.Visible = True
                'weiter
            End Try
        Else
            'Anzahlbegrenzungsmeldung
            'wird gesetzt, wenn beim Laden von Ergebnissen in DB aus Speicherverwaltungsgruenden die weitere Speicherung abgebrochen wird
            'Anzahl wird in manLiefGrenze festgelegt
            'Hier wird nur der BZ fuer die Meldung festgelegt.
            'die Meldung wird dann in temporäreErgebnisseAanzeigen anhand des Flags ausgegeben
            Select Case sm.SucheMan.LaufendeSuche.Typ
                Case SuchTyp.stAnforderung
                    ObjektBereich = rm.getMeldung("MAnforderungsprofile", True, Nothing)
                    ' Anforderungsprofile and Beispielprofile share the same list object, so both
                    ' read the same Ueberfuellt flag.
                    BO = sm.AnforderungenListe.Liste
                Case SuchTyp.stBeispielProfile
                    ObjektBereich = rm.getMeldung("MBeispielprofile", True, Nothing)
                    BO = sm.AnforderungenListe.Liste
                Case SuchTyp.stFaehigkeit
                    ObjektBereich = rm.getMeldung("MFaehigkeitsprofile", True, Nothing)
                    BO = sm.FaehigkeitenListe.Liste
                Case SuchTyp.stFirma
                    ObjektBereich = rm.getMeldung("MFirmen", True, Nothing)
                    BO = sm.FirmenListe.Liste
                Case SuchTyp.stKlient
                    ObjektBereich = rm.getMeldung("MKlienten", True, Nothing)
                    BO = sm.KlientenListe.Liste
                Case SuchTyp.stVergleich
                    ObjektBereich = rm.getMeldung("MVergleiche", True, Nothing)
                    BO = sm.VergleichListe.Liste
            End Select
            ' BO stays Nothing for a type not listed above. The flag is reset after the message is
            ' set, so the limit message appears only once.
            If BO.Ueberfuellt Then
                ' The message is filled with the delivery limit of the user's database and the
                ' name of the searched area.
                lblMeldung.Text = rm.getMeldung("MUeberfuellt", sm.Benutzer.DB.LieferungGrenze.ToString, ObjektBereich, True)
                lblMeldung.Visible = True
                BO.Ueberfuellt = False
            End If
        End If

        'Der Zugriff auf die Request-Felder muss ans Ende der Suche verlagert werden

        If Request("btnLeereKriterien") = "" And
                Request("btnRemoveKriterium") = "" And
                Request("btnKriterienLaden") = "" And
                Request("btnSuchen") = "" And
                Request("btnAddKriterium") = "" And
                Request("b_tnErweiterteSuche") = "" And
                Request("btnSuchErgebnisseLoeschen") = "" Then

            'anzeigen der Suchergebnisse
            seiteAnzeigen(IsPostBack)
        ElseIf sm.SucheMan.LaufendeSuche.ErweiterteSuche And IsPostBack Then
            'anzeigen der SuchKriterien
            seiteAnzeigen(True)
        End If
    End Sub

#Region "Suchkriterien"

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:    -
        '
        ' Eingabe:     -
        ' Ausgabe      -
        '
        ' Voraussetzung: - 
        '
        ' Technical Review:
        '*****************************************************************************
        'Die Ergebnisse wurden noch nicht in sm.Bereich-Variable übertragen
        'die Ergebnisliste wird gelöscht 
        sm.SucheMan.TemporaereErgebnisse.Clear()
        sm.SucheMan.zumSuchReferrer(Me, True)
    End Sub

    Private Sub btnAddKriterium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddKriterium.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '*****************************************************************************
        If KriterienFehler Then
            ' On a criteria error the page is drawn again with the message and the entered values.
            ' Otherwise the redirect makes a fresh request that shows the added criterion at the
            ' input anchor.
            seiteAnzeigen(True)
        Else
            Response.Redirect(Me.myName & "?#eingabe")
        End If
    End Sub
    Private Sub btnRemoveKriterium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveKriterium.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '*****************************************************************************
        'Die Anzeige wird im zweiten Request ermittelt

        'fehlerhafte Eingaben werden hierbei ignoriert, Merkmal wird aus Liste entfernt

        'Zugriff auf Kriterium
        If Not KriterienFehler Then
            ' Skipped when parsing the posted criteria failed in Page_Load. The list then stays
            ' unchanged and the error message stays visible.
            sm.SucheMan.LaufendeSuche.removeKriterium()
        End If

        'Akt. MerkmalBogen anzeigen
        seiteAnzeigen(True)
    End Sub

    Private Sub btnLeereKriterien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeereKriterien.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:      -
        '
        '   
        ' Technical Review:
        '*****************************************************************************
        If Not KriterienFehler Then
            ' Toggles whether empty criteria are shown. It is left unchanged when parsing failed,
            ' so the message and the entered values stay as they are.
            sm.SucheMan.LaufendeSuche.LeereKriterienAnzeigen = Not sm.SucheMan.LaufendeSuche.LeereKriterienAnzeigen
        End If
        'Akt. MerkmalBogen anzeigen
        seiteAnzeigen(True)
    End Sub

    Private Sub btnKriterienSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKriterienSpeichern.Click
        kriterienSpeichern()
    End Sub

    ''' <summary>
    ''' Called from btnKriterienSpeichern_Click and btnAuswahlUebergeben_Click. On a criteria error
    ''' it returns without saving and gives the caller no sign of it.
    ''' </summary>
    Private Sub kriterienSpeichern()
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     Speichert die Suchkriterien in der Datenbank
        ' Aufrufkontext: btnKriterienSpeichern_Click, btnAuswahlUebergeben_Click
        '
        ' Eingabe:      DB und BO
        ' Ausgabe :     -
        '   
        ' Voraussetzung:DB wurde geoeffnet
        '
        ' Technical Review:
        '*****************************************************************************
        If KriterienFehler Then
            seiteAnzeigen(True)
            Exit Sub
        End If

        Try
            lblMeldung.Visible = True
            ' The running search is saved as a whole, with its type, criteria and profile.
            sm.Benutzer.DB.save(sm.SucheMan.LaufendeSuche)
            lblMeldung.Text = "Kriterien wurden gespeichert"
        Catch ex As clsMeltenorException
            SpeichernFehler = True
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            SpeichernFehler = True
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        Finally
            lblMeldung.Visible = True
        End Try
    End Sub

    Private Sub btnSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchen.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     Sucht die BO in der Datenbank, bei Erfolg werden die
        '               gefundenen BOs im globalen Gedaechtnis gespeichert
        ' Aufrufkontext: btnSuchen_Click
        '
        ' Eingabe:      DB und BO
        ' Ausgabe :     -
        '   
        ' Voraussetzung:DB wurde geoeffnet
        '
        ' Technical Review:
        '*****************************************************************************
        If KriterienFehler Then
            seiteAnzeigen(True)
            Exit Sub
        End If

        Try
            ' suchen returns the hit count. Zero or less is turned into the FMNichtsGefunden
            ' message, and the page stays on the criteria.
            If sm.SucheMan.suchen < 1 Then
                Throw New clsMeltenorException("FMNichtsGefunden")
            End If
            ' On success the browser is sent to the result anchor. Redirect ends the request by
            ' raising ThreadAbortException, and the Finally block below still runs before that.
            Me.Response.Redirect(Me.myName & "?#ergebnisse")
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
            lblMeldung.Visible = True
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
            lblMeldung.Visible = True
        Finally
            'Label mit Kriterien anzeigen
            seiteAnzeigen(True)
        End Try
    End Sub

    ' 3. Temporaere Ergebnisse anzeigen
    Private Sub temporaereErgebnisseAnzeigen()
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:  Zeigt die Sucherergebnisse in einer Datagrid an
        '
        ' Eingabe:  -
        ' Ausgabe:  DB  
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '
        ' Historie:
        ' Wann      Wer Was
        '
        ' Variablendeklaration
        Dim ob As Control
        '******************************************************************************
        Select Case sm.SucheMan.LaufendeSuche.Typ
            Case SuchTyp.stFirma
                ob = LoadControl("../allgemein/ucFirmenListe.ascx")
                CType(ob, ucFirmenListe).go(sm.SucheMan.TemporaereErgebnisse)
            Case SuchTyp.stAnforderung, SuchTyp.stBeispielProfile
                ob = LoadControl("../allgemein/ucAnforderungenListe.ascx")
                CType(ob, ucAnforderungenListe).go(sm.SucheMan.TemporaereErgebnisse)
            Case SuchTyp.stKlient
                ob = LoadControl("../allgemein/ucKlientenListe.ascx")
                CType(ob, ucKlientenListe).go(sm.SucheMan.TemporaereErgebnisse)
            Case SuchTyp.stFaehigkeit
                ob = LoadControl("../allgemein/ucFaehigkeitenListe.ascx")
                CType(ob, ucFaehigkeitenListe).go(sm.SucheMan.TemporaereErgebnisse)
            Case SuchTyp.stVergleich
                ob = LoadControl("../allgemein/ucVergleichListe.ascx")
                CType(ob, ucVergleichListe).go(sm.SucheMan.TemporaereErgebnisse)
        End Select
        'Den zu kopierenden control einen neuen Namen geben, damit sie spaeter von Page.loadControl geloescht werden koennen
        ob.ID = "Suchergebnisse"
        ' Clearing first means a repeated call leaves exactly one list in the panel. Two controls
        ' with the fixed ID would clash.
        pnlSuchErgebnisse.Controls.Clear()
        pnlSuchErgebnisse.Controls.Add(ob)
    End Sub

    Private Sub btnAuswahlLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuswahlLoeschen.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '*****************************************************************************
        'die Auswahl wird zurückgewiesen(Es muss von neuem gesucht werden)
        'der Benutzer kehrt zur Suchmaske zurück

        'IDArray wird auch gelöscht, da automatisch selektiert wird. TempErgebnisse auch!
        sm.SucheMan.LaufendeSuche.IDs.Clear()
        ' Both the selection and the temporary results are dropped, so the calling page gets no
        ' IDs and a new search starts empty.
        sm.SucheMan.TemporaereErgebnisse.Clear()
        sm.SucheMan.zumSuchReferrer(Me, False)
    End Sub

    Private Sub btnAuswahlUebergeben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuswahlUebergeben.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '*****************************************************************************
        'Liste soll Suchergebnisse einzeln anzeigen und Einzelauswahl ermoeglichen
        'Auswahl wird hier übergeben
        'der Benutzer kehrt zum Suchreferrer zurück
        '
        'Variablendeklaration
        Dim detailID As clsBaseDbObject
        Dim IDListe As New ArrayList()

        'Alte Kriterien abspeichern
        kriterienSpeichern()
        If SpeichernFehler Then Exit Sub

        Try
            'fuer jedes Ergebnis wird der Status aus der DB gelesen
            'und uebertragen
            sm.SucheMan.LaufendeSuche.IDs.Clear()
            For Each detailID In sm.SucheMan.TemporaereErgebnisse.GetValueList
                ' Only hits flagged flSelect in the result list are handed over. Their IDs are
                ' kept as strings.
                If detailID.Flag(DbObjectFlags.flSelect) Then
                    IDListe.Add(detailID.ID.ToString)
                End If
            Next
            If IDListe.Count < 1 Then Throw New clsMeltenorException("FMNichtsAusgewaehlt")
            ' The whole list is replaced by the new ArrayList, not merged into the old one.
            sm.SucheMan.LaufendeSuche.IDs = IDListe
            'IDArray wird vorbereitet
            sm.SucheMan.TemporaereErgebnisse.Clear()
            sm.SucheMan.zumSuchReferrer(Me, False)
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
            lblMeldung.Visible = True
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
            lblMeldung.Visible = True
        End Try
    End Sub

    Private Sub btnKriterienLaden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKriterienLaden.Click
        kriterienLaden()
    End Sub

    Private Sub kriterienLaden()
        '*****************************************************************************
        ' Funktionskopf

        Try
            ' 1.Stufe: alle
            sm.Benutzer.DB.getSuchKriterien(sm.SucheMan.LaufendeSuche)
            'Suchkriterien in sm.LaufendeSuche, Page ist auch Referrer; sm.SucheMan.Referrer "allgemein/merkmalListe.aspx"
            Select Case sm.SucheMan.LaufendeSuche.Typ
                ' Select Case in VB does not fall through. Anforderung, Beispielprofile,
                ' Faehigkeit and Vergleich match empty cases and go on to the second stage. Klient
                ' and every other type, Firma included, leave after the first stage.
                Case SuchTyp.stAnforderung
                Case SuchTyp.stBeispielProfile
                Case SuchTyp.stKlient
                    Exit Sub    'alle gefundenen Profile
                Case SuchTyp.stFaehigkeit
                Case SuchTyp.stVergleich
                Case Else
                    Exit Sub
            End Select

            ' 2.Stufe: je nach Suchtyp
            sm.SucheMan.LaufendeSuche.SuchProfil.MerkmalListe = sm.Benutzer.DB.getLMerkmale(sm.SucheMan.LaufendeSuche.SuchProfil)
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
            lblMeldung.Visible = True
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
            lblMeldung.Visible = True
        Finally
            ' Finally also runs when Exit Sub leaves the Try above, so the page is drawn for every
            ' search type and after an error.
            seiteAnzeigen(False)
        End Try

    End Sub

    Private Sub b_tnErweiterteSuche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_tnErweiterteSuche.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:      -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '
        ' Historie:
        ' Wann      Wer Was
        '
        ' Variablendeklaration
        Dim ee As Boolean

        'Aenderung auch fuer seiteAnzeigen global!!!
        ee = sm.SucheMan.LaufendeSuche.ErweiterteSuche
        sm.SucheMan.LaufendeSuche.ErweiterteSuche = Not ee
        ' Gets the value from before the toggle. Example: ErweiterteSuche was False, it is now
        ' True, and seiteAnzeigen receives False.
        seiteAnzeigen(ee)
    End Sub


    Private Sub btnSuchErgebnisseLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchErgebnisseLoeschen.Click
        '*****************************************************************************
        ' Funktionskopf
        '
        ' Funktion:     -
        '
        ' Eingabe:      -
        ' Ausgabe:      -
        '
        ' Voraussetzung:-
        '
        ' Technical Review:
        '*****************************************************************************
        Select Case sm.SucheMan.LaufendeSuche.Typ
            ' Each search type keeps its own TempIDs list, and only the one for the running search
            ' is emptied. The criteria stay as they are.
            Case SuchTyp.stAnforderung
                sm.SucheMan.SucheAnf.TempIDs.Clear()
            Case SuchTyp.stBeispielProfile
                sm.SucheMan.SucheBeisp.TempIDs.Clear()
            Case SuchTyp.stFaehigkeit
                sm.SucheMan.SucheFae.TempIDs.Clear()
            Case SuchTyp.stFirma
                sm.SucheMan.SucheFirma.TempIDs.Clear()
            Case SuchTyp.stKlient
                sm.SucheMan.SucheKlient.TempIDs.Clear()
            Case SuchTyp.stVergleich
                sm.SucheMan.SucheVer.TempIDs.Clear()
        End Select
        ' The results are cleared after TempIDs, and the page is drawn again instead of returning
        ' to the referrer.
        sm.SucheMan.TemporaereErgebnisse.Clear()
        seiteAnzeigen(True)
    End Sub

#End Region

    ''' <summary>
    ''' Zeichnet die Seite aus sm.SucheMan: Bereich, Kriterien, bei erweiterter Suche den
    ''' Merkmalbogen mit den Suchwerten und die temporaeren Ergebnisse. b: die geposteten
    ''' Eingaben und Befehle des Bogens werden uebernommen (Postback).
    ''' </summary>
    Private Sub seiteAnzeigen(ByVal b As Boolean)
        Dim S As clsSuche = sm.SucheMan.LaufendeSuche
        Dim PTyp As clsProfil.ProfilTyp
        Dim MitProfil As Boolean = True

        Select Case S.Typ
            Case SuchTyp.stFirma
                lblBereich.Text = rm.getMeldung("MBereichFirmen")
                MitProfil = False
            Case SuchTyp.stAnforderung
                lblBereich.Text = rm.getMeldung("MBereichAnforderungen")
                PTyp = clsProfil.ProfilTyp.ptAnforderung
            Case SuchTyp.stBeispielProfile
                lblBereich.Text = rm.getMeldung("MBereichBeispielprofile")
                PTyp = clsProfil.ProfilTyp.ptAnforderung
            Case SuchTyp.stKlient
                lblBereich.Text = rm.getMeldung("MBereichKlienten")
                MitProfil = False
            Case SuchTyp.stFaehigkeit
                lblBereich.Text = rm.getMeldung("MBereichFaehigkeiten")
                PTyp = clsProfil.ProfilTyp.ptFaehigkeit
            Case SuchTyp.stVergleich
                lblBereich.Text = rm.getMeldung("MBereichVergleiche")
                PTyp = clsProfil.ProfilTyp.ptVergleich
        End Select

        'Kriterien
        pnlKriterien.Controls.Clear()
        pnlKriterien.Controls.Add(kv.getKriterienView(S))
        btnRemoveKriterium.Visible = S.Count > 0
        If S.LeereKriterienAnzeigen Then
            btnLeereKriterien.Text = rm.getMeldung("MLeereKriterienAusBlenden")
        Else
            btnLeereKriterien.Text = rm.getMeldung("MLeereKriterienEinBlenden")
        End If

        'erweiterte Suche: Suchwerte auf dem Merkmalbogen
        b_tnErweiterteSuche.Visible = MitProfil
        If S.ErweiterteSuche Then
            b_tnErweiterteSuche.Text = rm.getMeldung("MErweiterteSucheAusblenden")
        Else
            b_tnErweiterteSuche.Text = rm.getMeldung("MErweiterteSucheEinblenden")
        End If
        MerkmalBogen.Visible = MitProfil And S.ErweiterteSuche
        If MerkmalBogen.Visible Then
            MerkmalBogen.go(S.SuchProfil.MerkmalListe, PTyp, Merkmale.clsBogenGenerator.AnzeigeModus.amSuche, b)
        End If

        'temporaere Ergebnisse zur Auswahl
        pnlZusatz.Visible = sm.SucheMan.TemporaereErgebnisse.Count > 0
        pnlSuchErgebnisse.Visible = pnlZusatz.Visible
        If pnlZusatz.Visible Then
            sm.SucheMan.TemporaereErgebnisse.Flag(LBaseDBObjectFlags.flMultiSelection) = True
            temporaereErgebnisseAnzeigen()
        End If
    End Sub
End Class
