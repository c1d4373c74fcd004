' Edits one client record on an ASP.NET page: Page_Load takes the selected client from the client
' list into the field v, redirects away when there is none or when viewing is not permitted, and
' sets button and panel visibility from the object's state and rights. On first load the object's
' values are copied onto the controls. On Save, input is validated, copied back, and the object is
' added or saved depending on whether it is new. Both copy directions walk the whole control tree
' and bind every control whose ID starts with txtP to the property named by the rest of the ID.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen

Public Class klient
    Inherits clsMeltenorPage
    Private kid As Integer
    ''' <summary>
    ''' Client being edited. It is set anew on every request in Page_Load and read or written by the
    ''' other methods here, which assume it has been set.
    ''' </summary>
    Private v As Profile.clsKlient


    ''' <summary>
    ''' Each action has two buttons, this set and the _2 set, whose handlers call the same method.
    ''' Page_Load and KlientSpeichern keep the visibility of each pair in step.
    ''' </summary>
    Protected WithEvents btnSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnRechte As System.Web.UI.WebControls.Button
    Protected WithEvents btnNeueFaehigkeit As System.Web.UI.WebControls.Button
    Protected WithEvents btnListeFaehigkeiten As System.Web.UI.WebControls.Button
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label

#Region " WebForm-Designer-generierter Code "

    '''<summary>
    '''Wird zur Unterstützung des Designers benötigt.
    '''Dieser Bereich darf nicht mit dem Code-Editor bearbeitet werden.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Webformdesigner benötigt den folgenden Methodenaufruf
        'Das Entfernen oder Verändern mit dem Code-Editor ist nicht möglich.
        InitializeComponent()

        'Beginnen Sie mit dem Design der Seite durch Einfügen der Steuerelemente und dem Programmieren!
    End Sub

#End Region

    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label

    Protected WithEvents meltenorOptFrauHerr As optFrauHerr
    Protected WithEvents meltenorDrpStatus As drpStatus

    Protected WithEvents pnlBearbeiten As System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' Controls whose IDs begin with txtP are bound by name: the text after the four-character
    ''' prefix is used as the property name on the client, e.g. txtPZuname maps to Zuname. Renaming
    ''' a control changes which property it is bound to.
    ''' </summary>
    Protected WithEvents txtPTitel As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPZuname As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPVorname As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPGeburtstag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPGDB_Behinderung As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPSchwerbehindert As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents txtPStrasse As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPNPLZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPPLZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPOrt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPTelefon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPFamilienstand As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPAnzahlKinder As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPTaetigkeit As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPArbeitsunfaehig As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents txtPArzt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPICD_Diagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPHauptdiagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPDiagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPRehaMassnahme As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBerufsanamnese As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBemerkung As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These Labels are filled from the object but never read back, because the page-to-object pass
    ''' handles only TextBox and checkbox controls.
    ''' </summary>
    Protected WithEvents txtPgeaendertam As System.Web.UI.WebControls.Label
    Protected WithEvents txtPgeaendertvon As System.Web.UI.WebControls.Label
    Protected WithEvents txtPerstelltam As System.Web.UI.WebControls.Label
    Protected WithEvents txtPerstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents txtPAnzFaehigkeiten As System.Web.UI.WebControls.Label
    Protected WithEvents txtPLizenzMELTENOR As System.Web.UI.WebControls.Label
    Protected WithEvents txtPRehaMassnahmen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRechte As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The date parts lack the txtP prefix, so the generic passes skip them and the transfer
    ''' methods fill and read them explicitly.
    ''' </summary>
    Protected WithEvents txtGeburtsdatumTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGeburtsdatumMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandJahr As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGeburtsdatumJahr As System.Web.UI.WebControls.TextBox

    Protected WithEvents Lan__Klient As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Hinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Anrede As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Zuname As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Vorname As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Geburtsdatum As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat1 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__GDB_Behinderung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Schwerbehindert As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Stand As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat2 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Strasse As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__NPLZ As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Telefon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Familienstand As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AnzahlKinder As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LetzteTaetigkeit As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Status As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Arbeitsunfaehig As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Arzt As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__ICD_Diagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Hautpdiagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Diagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__RehaMassnahmen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Berufsanamnese As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Bemerkung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Geaendertam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Geaendertvon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Erstelltam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Erstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Rechte As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AnzFaehigkeiten As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__ZunameStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__VornameStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat_1 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat_2 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__StrasseStern As System.Web.UI.WebControls.Label
    Protected WithEvents LanLan__dPLZOrtStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Titel As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzMELTENOR As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)

        ' Reload the selected client on every request, including postbacks. The redirects come
        ' before any use of v, so no later line sees a missing object or a client the user may not
        ' view.
        v = sm.KlientenListe.SelectedItem
        If IsNothing(v) Then Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        If Not v.RechtSehen Then Response.Redirect("../service/loginWelcome.aspx")

        ' New objects (osNew or osNewModified) have no stored record yet, so deletion, rights and
        ' skill actions are hidden until the first save. Otherwise save and delete follow the
        ' user's write and delete rights.
        Select Case CType(v, Profile.clsProfilBesitzer).State
            Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                pnlBearbeiten.Visible = False
                btnLoeschen.Visible = False
                btnLoeschen_2.Visible = False
                v.NPlz = "D-" 'nicht Nothing lassen damit die textbox erkannt wird....
                btnRechte.Visible = False
                btnListeFaehigkeiten.Visible = False
                btnNeueFaehigkeit.Visible = False

            Case Else
                btnSpeichern.Visible = v.RechtSchreiben
                btnLoeschen.Visible = v.RechtLoeschen
                btnSpeichern_2.Visible = v.RechtSchreiben
                btnLoeschen_2.Visible = v.RechtLoeschen
                pnlBearbeiten.Visible = True
                btnRechte.Visible = True
                btnListeFaehigkeiten.Visible = True
                btnNeueFaehigkeit.Visible = True
        End Select

        ' Fill the controls only on the first request. On a postback they keep the posted values,
        ' which the click handlers, running after Load, then validate and save.
        If Not IsPostBack Then

            transferKlientToSeite()

        End If

        ' Both cancel buttons take their visibility from the same kannAbbrechen check.
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        btnAbbrechen_2.Visible = btnAbbrechen.Visible
    End Sub

    ''' <summary>
    ''' Copies the client onto the page: rights text, salutation, status and the two dates by hand,
    ''' then every txtP control through the recursive overload, and finally disableFelder for users
    ''' without write right.
    ''' </summary>
    Private Sub transferKlientToSeite()


        'Optionbuttons
        txtRechte.Text = rm.getMeldung(clsConverter.getRechtText(CInt(v.Rechte)), True, Nothing)
        meltenorOptFrauHerr.wert = v.Anrede
        meltenorDrpStatus.Wert = v.Status.ToString
        ' A birth date not after 1/1/0002, e.g. an unset DateTime, leaves the three boxes
        ' untouched, while Stand is always written.
        If Not IsNothing(v.Geburtsdatum) And v.Geburtsdatum > #1/1/0002# Then
            txtGeburtsdatumTag.Text = v.Geburtsdatum.Day.ToString
            txtGeburtsdatumMonat.Text = v.Geburtsdatum.Month.ToString
            txtGeburtsdatumJahr.Text = v.Geburtsdatum.Year.ToString
        End If
        txtStandTag.Text = v.Stand.Day.ToString
        txtStandMonat.Text = v.Stand.Month.ToString
        txtStandJahr.Text = v.Stand.Year.ToString
        transferKlientToSeite(Me.Page)
        ' Called only after the values are in place, so read-only users still see them.
        If Not v.RechtSchreiben Then disableFelder(Me.Page)
    End Sub
    ''' <summary>
    ''' Depth-first walk over all descendants of contr, so txtP controls nested in panels are
    ''' reached. The recursive call runs for every child, with or without an ID.
    ''' </summary>
    Private Sub transferKlientToSeite(ByVal contr As System.Web.UI.Control)
        Dim cntr As Control
        For Each cntr In contr.Controls
            If Not IsNothing(cntr.ID) Then
                If cntr.ID.StartsWith("txtP") Then
                    If TypeOf (cntr) Is TextBox Then
                        ' TextBoxes get the plain string. Labels also pass through strToHTMLBR,
                        ' and checkboxes are set from the value converted with CBool.
                        CType(cntr, TextBox).Text = CStr(clsConverter.dataToString(clsConverter.getEigenschaftValue(v, cntr.ID.Substring(4))))
                    ElseIf TypeOf (cntr) Is Label Then
                        CType(cntr, Label).Text = CStr(clsConverter.strToHTMLBR(clsConverter.dataToString(clsConverter.getEigenschaftValue(v, cntr.ID.Substring(4)))))
                    ElseIf TypeOf (cntr) Is System.Web.UI.HtmlControls.HtmlInputCheckBox Then
                        CType(cntr, System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = CBool(clsConverter.getEigenschaftValue(v, cntr.ID.Substring(4)))
                    End If
                End If
            End If
            transferKlientToSeite(cntr)
        Next
    End Sub
    ''' <summary>
    ''' Reverse of transferKlientToSeite. It overwrites v without validating, so both callers run
    ''' eingabePruefen first.
    ''' </summary>
    Private Sub transferSeiteToKlient()
        'optionbuttons:
        v.Anrede = meltenorOptFrauHerr.wert
        v.Status = CInt(meltenorDrpStatus.Wert)

        ' toDate may throw on bad parts. eingabePruefen makes the same two calls beforehand and
        ' turns any exception into FMFehlerDatum.
        v.Geburtsdatum = clsConverter.toDate(txtGeburtsdatumTag.Text, txtGeburtsdatumMonat.Text, txtGeburtsdatumJahr.Text)
        v.Stand = clsConverter.toDate(txtStandTag.Text, txtStandMonat.Text, txtStandJahr.Text)
        transferSeiteToKlient(Me.Page)

    End Sub
    Private Sub transferSeiteToKlient(ByVal Contr As System.Web.UI.Control)
        Dim cntr As Control
        For Each cntr In Contr.Controls
            If Not IsNothing(cntr.ID) Then
                If cntr.ID.StartsWith("txtP") Then
                    If TypeOf (cntr) Is System.Web.UI.WebControls.TextBox Then
                        ' Only TextBox and checkbox controls are written back, so Labels with txtP
                        ' IDs stay display-only.
                        clsConverter.setEigenschaftValue(v, cntr.ID.Substring(4), clsConverter.stringToData(CType(cntr, TextBox).Text))
                    ElseIf TypeOf (cntr) Is System.Web.UI.HtmlControls.HtmlInputCheckBox Then
                        ' A checkbox is stored as 1 or 0, not as a Boolean. transferKlientToSeite
                        ' reads it back with CBool, where 0 gives False and 1 gives True.
                        clsConverter.setEigenschaftValue(v, cntr.ID.Substring(4), IIf(CType(cntr, System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked, 1, 0))
                    End If
                End If
            End If
            transferSeiteToKlient(cntr)
        Next
    End Sub

    ''' <summary>
    ''' Never returns False. It either returns True or throws clsMeltenorException with a message key,
    ''' which callers turn into the text in lblMeldung.
    ''' </summary>
    Private Function eingabePruefen() As Boolean

        Dim gd As DateTime
        Dim sd As DateTime

        ' Both dates are parsed before the blank checks, so any exception from toDate, whatever
        ' its cause, becomes the single FMFehlerDatum message.
        Try
            gd = clsConverter.toDate(txtGeburtsdatumTag.Text, txtGeburtsdatumMonat.Text, txtGeburtsdatumJahr.Text)
            sd = clsConverter.toDate(txtStandTag.Text, txtStandMonat.Text, txtStandJahr.Text)
        Catch
            Throw New clsMeltenorException("FMFehlerDatum")
        End Try

        ' Both dates are required in full: a blank day, month or year in either one is an error,
        ' even if toDate accepted it.
        If Trim(txtStandTag.Text) = "" Or Trim(txtStandMonat.Text) = "" Or Trim(txtStandJahr.Text) = "" Then
            Throw New clsMeltenorException("FMFehlerDatum")
        End If
        If Trim(txtGeburtsdatumTag.Text) = "" Or Trim(txtGeburtsdatumMonat.Text) = "" Or Trim(txtGeburtsdatumJahr.Text) = "" Then
            Throw New clsMeltenorException("FMFehlerDatum")

        End If

        ' An empty GDB field is allowed; otherwise the text must convert to an Integer from 0 to
        ' 100. The Throw below and a failing CInt both land in the Catch. For example, '50'
        ' passes, while '101' and 'abc' both give FMBitteEineZahlZwischen0und100eingeben.
        Try
            If (txtPGDB_Behinderung.Text <> "") Then
                Dim t As Integer = CInt(txtPGDB_Behinderung.Text)
                If t < 0 Or t > 100 Then Throw New Exception()
            End If


        Catch
            Throw New clsMeltenorException("FMBitteEineZahlZwischen0und100eingeben")
        End Try

        ' Required text fields are Zuname, Vorname, Strasse, PLZ and Ort, each non-blank after
        ' Trim. If any is blank, the method falls through to the Throw below.
        If Trim(txtPZuname.Text) <> "" And _
            Trim(txtPVorname.Text) <> "" And _
            Trim(txtPStrasse.Text) <> "" And _
            Trim(txtPPLZ.Text) <> "" And _
            IsDate(gd) And IsDate(sd) And _
            Trim(txtPOrt.Text) <> "" _
            Then Return True

        Throw New clsMeltenorException("FMBittefuellenSiealleFelderaus")

    End Function

    ''' <summary>
    ''' Returns True only when nothing was thrown. Because eingabePruefen throws rather than
    ''' returning False, any validation, database or list error leaves res False with its message in
    ''' lblMeldung, and btnNeueFaehigkeit_Click relies on that to stop before redirecting.
    ''' </summary>
    Private Function KlientSpeichern() As Boolean
        Dim res As Boolean = False
        Try
            If eingabePruefen() Then
                transferSeiteToKlient()
                ' The state is read after transferSeiteToKlient, and the new-or-stored decision
                ' uses only osNew and osNewModified. Any other state goes to save.
                Select Case CType(v, Profile.clsProfilBesitzer).State
                    Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                        sm.Benutzer.DB.add(v)
                        lblMeldung.Text = rm.getMeldung("MKlientWurdeAngelegt", True, Nothing)
                        ' After add, the object is appended to the list and selected by its KID.
                        ' The controls hidden for new records in Page_Load are then shown,
                        ' matching that method's other branch.
                        sm.KlientenListe.Liste.add(v)
                        sm.KlientenListe.SelectedID = v.KID
                        btnSpeichern.Visible = v.RechtSchreiben
                        btnLoeschen.Visible = v.RechtLoeschen
                        btnSpeichern_2.Visible = v.RechtSchreiben
                        btnLoeschen_2.Visible = v.RechtLoeschen
                        pnlBearbeiten.Visible = True
                        btnRechte.Visible = True
                        btnListeFaehigkeiten.Visible = True
                        btnNeueFaehigkeit.Visible = True
                    Case Else
                        sm.Benutzer.DB.save(v)
                        lblMeldung.Text = rm.getMeldung("MKlientWurdeGespeichert", True, Nothing)
                End Select
                ' Refill the page from the object after it has been stored, so the labels and
                ' fields show whatever it now holds.
                transferKlientToSeite()


            End If
            res = True
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            ' Other exceptions show their raw message, passed through strToHTMLBR.
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try
        Return res
    End Function

    Private Sub abbrechen()
        AbbrechenBasis()
    End Sub
    ''' <summary>
    ''' Nothing is removed on this page; the request just moves to klientLoeschen.aspx.
    ''' </summary>
    Private Sub loeschen()
        Response.Redirect("klientLoeschen.aspx")
    End Sub

    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        ' ID and object type must be set before the redirect, because the redirect ends processing
        ' of this request.
        sm.Rechteverwaltung.ID = v.KID
        sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTKlient
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

    Private Sub btnNeueFaehigkeit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeueFaehigkeit.Click
        'zuerst speichern!!!!!
        If v.RechtSchreiben AndAlso Not KlientSpeichern() Then Exit Sub
        ' The new skill is built from the selected client, and the Merkmal list is loaded for that
        ' skill before the skills page opens.
        sm.FaehigkeitenListe.SelectedItem = New Profile.clsFaehigkeit(sm.KlientenListe.SelectedItem)
        'taetigkeitennamen (merkmalsliste) auch besorgen
        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.FaehigkeitenListe.SelectedItem)
        Response.Redirect("../faehigkeiten/faehigkeitDaten.aspx")
    End Sub

    Private Sub btnListeFaehikeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListeFaehigkeiten.Click
        Response.Redirect("../faehigkeiten/faehigkeitenListe.aspx")
    End Sub

    ''' <summary>
    ''' Both cancel buttons share abbrechen, which only delegates to AbbrechenBasis.
    ''' </summary>
    Private Sub bntAbbrechen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' Both save buttons call KlientSpeichern and ignore its result; any message is already in
    ''' lblMeldung.
    ''' </summary>
    Private Sub btnSpeichern2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        KlientSpeichern()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        KlientSpeichern()
    End Sub

    Private Sub btnloeschen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen_2.Click
        loeschen()
    End Sub

    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        loeschen()
    End Sub

    'viewhelper:
    Public Overrides Function druckVorbereiten() As Boolean
        ' Validates and copies the page into v. It returns True without saving when the state is
        ' then osNotModified; otherwise it returns the result of KlientSpeichern, which validates
        ' and copies a second time. A validation or other error returns False with the message in
        ' lblMeldung.
        Dim res As Boolean = False
        Try
            If eingabePruefen() Then
                transferSeiteToKlient()
                Select Case CType(v, Profile.clsProfilBesitzer).State
                    Case clsBaseDbObject.ObjectState.osNotModified
                        res = True
                    Case Else
                        res = KlientSpeichern()
                End Select
            End If

        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try

        Return res
    End Function
End Class
