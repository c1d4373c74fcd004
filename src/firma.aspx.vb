' Shows and edits one company record taken from the session's company list, copying values between
' the record and the form in both directions. Page_Load fetches the selected record into t on
' every request, leaves the page when it is missing or not viewable, and sets button visibility
' from the record's state and rights; only the first, non-postback request fills the form. Saving
' and print preparation copy the form back into t, validate t, then add or save it through the
' user's DB object and refill the form. Most fields bind by convention: a control whose ID starts
' with "txtP" maps to the property named by the rest of the ID.
Imports System.Web.UI.WebControls
Imports nornetia.Profile
Imports nornetia.sm
Imports nornetia.Hilfsklassen
Imports nornetia.Hilfsklassen.clsConverter

Public Class firma
    Inherits clsMeltenorPage '~/template/imbapage.vb

    ''' <summary>
    ''' The company being shown. Page_Load reloads it from sm.FirmenListe.SelectedItem on every
    ''' request, and the click handlers run after Page_Load, so they work on the current selection.
    ''' </summary>
    Public t As clsFirma
#Region " VS.NET Designer-generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form-Designer erforderlich.
        '  Der Code innerhalb dieser Methode darf nicht mit dem Code-Editor bearbeitet werden.
        InitializeComponent()
    End Sub

#End Region

#Region "Eigenschaften"
    'WebControls



    Protected WithEvents btnSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' The _2 buttons duplicate the first set and use the same handlers, so every visibility change
    ''' has to be made for both copies.
    ''' </summary>
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern_2 As System.Web.UI.WebControls.Button

    Protected WithEvents btnLoeschen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnNeueAnforderung As System.Web.UI.WebControls.Button

    Protected WithEvents btnAlleAnforderungen As System.Web.UI.WebControls.Button
    Protected WithEvents btnRechte As System.Web.UI.WebControls.Button
    Protected WithEvents cformularFirma As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imbadrpbetriebsgroesse As nornetia.drpBetriebsgroesse
    Protected WithEvents imbadrpbranche As nornetia.drpBranchen
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label
    Protected WithEvents pnlBearbeiten As System.Web.UI.WebControls.Panel
    Protected WithEvents txtBrancheDetail As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandJahr As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRechte As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Controls whose IDs begin with txtP bind by name in the recursive transfer methods:
    ''' txtPStrasse reads and writes the property Strasse. Renaming such a control changes the
    ''' property it binds to. Labels among them are only filled, never read back.
    ''' </summary>
    Protected WithEvents txtPAnzAnforderungen As System.Web.UI.WebControls.Label
    Protected WithEvents txtPLizenzMELTENOR As System.Web.UI.WebControls.Label
    Protected WithEvents txtPErstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents txtPStrasse As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPPLZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPTelefon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBemerkung As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBrancheDetail As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPGeaendertAm As System.Web.UI.WebControls.Label
    Protected WithEvents txtPGeaendertVon As System.Web.UI.WebControls.Label
    Protected WithEvents txtPErstelltAm As System.Web.UI.WebControls.Label
    Protected WithEvents txtPLand As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPOrt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPFirmaAbteilung As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPNPLZ As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandMonat As System.Web.UI.WebControls.TextBox

    'Labels
    Protected WithEvents Lan__Firma As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Hinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__FirmaAbteilung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Stand As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Branche As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__BrancheDetail As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Betriebsgroesse As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Strasse As System.Web.UI.WebControls.Label
    Protected WithEvents LanLan__d As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Telefon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Bemerkung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertamBes As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertvonBes As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltamBes As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltvonBes As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Rechte As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AnzAnforderungen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__FirmaStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__StandStern As System.Web.UI.WebControls.Label
    Protected WithEvents LanLan__dPLZOrtStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertvon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__PLZOrtStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzMELTENOR As System.Web.UI.WebControls.Label

#End Region

    ''' <summary>
    ''' Runs before any click handler, so visibility set here reflects the record's state before a
    ''' save in the same request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        t = sm.FirmenListe.SelectedItem
        If IsNothing(t) Then
            ' Response.Redirect with a single argument ends the response, so the code below never
            ' runs with t set to Nothing.
            Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        End If
        If Not t.RechtSehen Then
            Response.Redirect("../service/loginWelcome.aspx")
        End If

        ' A record that is not yet stored gets no delete, rights or request buttons. The save
        ' buttons are left untouched in this branch.
        Select Case t.State
            Case clsBaseDbObject.ObjectState.osNew, _
                 clsBaseDbObject.ObjectState.osNewModified
                pnlBearbeiten.Visible = False
                Me.btnLoeschen.Visible = False
                Me.btnLoeschen_2.Visible = False
                btnRechte.Visible = False
                btnNeueAnforderung.Visible = False
                btnAlleAnforderungen.Visible = False

            Case Else
                Me.btnSpeichern.Visible = t.RechtSchreiben
                Me.btnLoeschen.Visible = t.RechtLoeschen
                Me.btnSpeichern_2.Visible = t.RechtSchreiben
                Me.btnLoeschen_2.Visible = t.RechtLoeschen
                btnRechte.Visible = True
                pnlBearbeiten.Visible = True
                btnNeueAnforderung.Visible = True
                btnAlleAnforderungen.Visible = True


        End Select

        ' Only the first request copies t into the form. On postback the posted control values
        ' must survive so that speichern can read the user's input back.
        If IsPostBack Then
        Else
            transferFirmaToSeite()
        End If
        ' Cancel is offered only when the cancel stack reports a page to return to.
        Me.btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        Me.btnAbbrechen_2.Visible = btnAbbrechen.Visible
    End Sub

    ''' <summary>
    ''' Fills the controls outside the txtP convention (the two dropdowns, the three date parts and
    ''' the rights text), then the txtP controls, and finally locks input when the user lacks write
    ''' rights.
    ''' </summary>
    Private Sub transferFirmaToSeite()
        With t
            imbadrpbranche.Wert = .Branche
            txtBrancheDetail.Text = .BrancheDetail
            imbadrpbetriebsgroesse.Wert = .Betriebsgroesse
            ' Stand is split into separate boxes without leading zeros; for example, day 5 becomes
            ' "5", not "05".
            txtStandTag.Text = .Stand.Day.ToString
            txtStandMonat.Text = .Stand.Month.ToString
            txtStandJahr.Text = .Stand.Year.ToString
            txtRechte.Text = rm.getMeldung( _
            clsConverter.getRechtText(.Rechte), True, Nothing)

            transferFirmaToSeite(Me.Page)

            If Not .RechtSchreiben Then
                disableFelder(Me.Page)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first and recurses into every child, matched or not. A txtP
    ''' TextBox gets the property as text. A txtP Label gets the same text passed through
    ''' strToHTMLBR. A txtP CheckBox gets CBool of the value. A txtP control of any other type is
    ''' ignored.
    ''' </summary>
    Private Sub transferFirmaToSeite(ByVal contr As System.Web.UI.Control)
        Dim c As System.Web.UI.Control
        For Each c In contr.Controls
            If Not IsNothing(c.ID) Then
                If c.ID.StartsWith("txtP") Then
                    If TypeOf c Is TextBox Then
                        CType(c, System.Web.UI.WebControls.TextBox).Text = _
                                clsConverter.dataToString(getEigenschaftValue(t, c.ID.Substring(4)))
                    ElseIf TypeOf c Is Label Then
                        CType(c, System.Web.UI.WebControls.Label).Text = _
                                strToHTMLBR(clsConverter.dataToString(getEigenschaftValue(t, c.ID.Substring(4))))
                    ElseIf TypeOf c Is CheckBox Then
                        CType(c, System.Web.UI.WebControls.CheckBox).Checked = _
                                CBool(getEigenschaftValue(t, c.ID.Substring(4)))
                    End If

                End If
            End If
            transferFirmaToSeite(c)
        Next
    End Sub

    ''' <summary>
    ''' Reverse of transferFirmaToSeite. An unparsable date is turned into clsMeltenorException
    ''' "FMFehlerDatum", which the callers show as a message instead of the raw parse error.
    ''' </summary>
    Private Sub transferSeiteToFirma()
        With t
            Try
                .Stand = toDate(txtStandTag.Text, txtStandMonat.Text, _
                                             txtStandJahr.Text)
            Catch ex As Exception
                Throw New clsMeltenorException("FMFehlerDatum")
            End Try
            .Branche = imbadrpbranche.Wert
            ' BrancheDetail is kept only when "Sonstige" is chosen; any other choice clears it to
            ' Nothing, so detail text typed earlier is not stored with another branch.
            If imbadrpbranche.Wert = "Sonstige" Then
                t.BrancheDetail = txtBrancheDetail.Text
            Else
                t.BrancheDetail = Nothing
            End If
            .Betriebsgroesse = imbadrpbetriebsgroesse.Wert

            transferSeiteToFirma(Me.Page)
        End With
    End Sub

    ''' <summary>
    ''' Reads back only txtP TextBoxes and CheckBoxes; txtP Labels are display-only. Text passes
    ''' through stringToData before it is set on the property.
    ''' </summary>
    Private Sub transferSeiteToFirma(ByVal Contr As System.Web.UI.Control)
        Dim c As System.Web.UI.Control
        For Each c In Contr.Controls
            If Not IsNothing(c.ID) Then
                If c.ID.StartsWith("txtP") Then
                    If TypeOf c Is TextBox Then
                        setEigenschaftValue(t, c.ID.Substring(4), _
                        stringToData(CType(c, TextBox).Text))
                    ElseIf TypeOf c Is CheckBox Then
                        ' A checkbox is stored as the integer 1 or 0, not as a Boolean.
                        setEigenschaftValue(t, c.ID.Substring(4), IIf(CType(c, CheckBox).Checked, 1, 0))
                    End If
                End If
            End If
            transferSeiteToFirma(c)
        Next
    End Sub

    ''' <summary>
    ''' Returns True or throws clsMeltenorException; it never returns False. The required fields are
    ''' read from t, not from the text boxes, so the page values must be copied into t first.
    ''' </summary>
    Private Function eingabePruefen() As Boolean
        Dim ok As Boolean = False

        Dim dtmStand As DateTime
        Try
            dtmStand = toDate(txtStandTag.Text, txtStandMonat.Text, _
                                         txtStandJahr.Text)
        Catch
            Throw New clsMeltenorException("FMFehlerDatum")
        End Try
        ' This blank test runs only after toDate has succeeded. Both failures raise the same
        ' FMFehlerDatum message.
        If Trim(txtStandTag.Text) = "" Or Trim(txtStandMonat.Text) = "" Or _
            Trim(txtStandJahr.Text) = "" Then
            Throw New clsMeltenorException("FMFehlerDatum")
        End If

        ' And and Or do not short-circuit, so every operand is evaluated. VB's = and Trim treat a
        ' Nothing string as empty, so a Nothing field fails here just like a blank one.
        If Not t.FirmaAbteilung = "" And IsDate(dtmStand) And Not Trim(t.Strasse) = "" _
                And Not Trim(t.PLZ) = "" And Not Trim(t.Ort) = "" Then
            ok = True
        Else
            Throw New clsMeltenorException("FMBittefuellenSiealleFelderaus")
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Returns True only when transfer, validation and storing all finish without an exception.
    ''' Every failure ends up as text in lblMeldung with False returned, and nothing is rethrown to
    ''' the click handler.
    ''' </summary>
    Private Function speichern() As Boolean
        Dim ok As Boolean = False

        Try
            ' t is changed before validation, so when validation fails the selected item still
            ' holds the rejected values.
            transferSeiteToFirma()
            If eingabePruefen() Then
                Select Case t.State
                    Case clsBaseDbObject.ObjectState.osNew, _
                         clsBaseDbObject.ObjectState.osNewModified
                        ' Page_Load ran while the record was still new and hid the delete, rights
                        ' and request buttons. After the add they are shown here, mirroring
                        ' Page_Load's branch for stored records. Adding the record to the list and
                        ' selecting it by FIID lets later requests find it again.
                        sm.Benutzer.DB.add(t)
                        lblMeldung.Text = rm.getMeldung("MFirmaWurdeAngelegt", True, Nothing)
                        sm.FirmenListe.Liste.add(t)
                        sm.FirmenListe.SelectedID = t.FIID
                        Me.btnSpeichern.Visible = t.RechtSchreiben
                        Me.btnLoeschen.Visible = t.RechtLoeschen
                        Me.btnSpeichern_2.Visible = t.RechtSchreiben
                        Me.btnLoeschen_2.Visible = t.RechtLoeschen
                        btnRechte.Visible = True
                        pnlBearbeiten.Visible = True
                        btnNeueAnforderung.Visible = True
                        btnAlleAnforderungen.Visible = True


                    Case Else
                        sm.Benutzer.DB.save(t)
                        lblMeldung.Text = rm.getMeldung("MFirmaWurdeGespeichert", True, Nothing)
                End Select

                ' Refills the form from t after storing and locks the fields again if write rights
                ' are missing.
                transferFirmaToSeite()
            End If

            ok = True
        Catch ex As clsMeltenorException
            ' Application exceptions carry a message key that rm resolves to text. Any other
            ' exception shows its raw message, with line breaks converted by strToHTMLBR.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex2 As Exception
            lblMeldung.Text = strToHTMLBR(ex2.Message)
        End Try


        Return ok
    End Function

    ''' <summary>
    ''' Deletion happens on firmaloeschen.aspx. This page only navigates there, and the company
    ''' stays selected in sm.FirmenListe.
    ''' </summary>
    Private Sub loeschen()
        'loeschen
        Response.Redirect("firmaloeschen.aspx")
    End Sub
    Private Sub abbrechen()
        AbbrechenBasis()
    End Sub

    ''' <summary>
    ''' Hands the company ID and object type to the rights page through sm.Rechteverwaltung before
    ''' leaving. Page_Load hides this button while the record is new.
    ''' </summary>
    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        sm.Rechteverwaltung.ID = t.FIID
        sm.Rechteverwaltung.ObjektTyp = meltenorObjektTyp.meltenorOTFirma
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

    ''' <summary>
    ''' Creates a new request tied to the selected company, makes it the selected request, and loads
    ''' its feature list from the database before the request page opens.
    ''' </summary>
    Private Sub btnNeueAnforderung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNeueAnforderung.Click
        Dim a As clsAnforderung
        a = New clsAnforderung(sm.FirmenListe.SelectedItem)
        sm.AnforderungenListe.SelectedItem = a
        sm.MerkmalListe.Liste = sm.Benutzer.DB.getLMerkmale(sm.AnforderungenListe.SelectedItem)
        Response.Redirect("../anforderungen/anforderungDaten.aspx")
    End Sub

    ''' <summary>
    ''' Navigates only; the request list page works from the session state, which already holds this
    ''' company as selected.
    ''' </summary>
    Private Sub btnAlleAnforderungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlleAnforderungen.Click
        Response.Redirect("../anforderungen/anforderungenListe.aspx")
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub
    Private Sub btnAbbrechen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        speichern()
    End Sub

    Private Sub btnSpeichern2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        speichern()
    End Sub
    Private Sub btnloeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        loeschen()
    End Sub

    Private Sub btnLoeschen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen_2.Click
        loeschen()
    End Sub
    ''' <summary>
    ''' Overrides the base page's print hook and returns True when the record can be printed as
    ''' stored. A valid, unmodified record is accepted without saving. Otherwise speichern stores it
    ''' and its result decides. In that case the transfer and validation run twice, because
    ''' speichern repeats them.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        Dim ok As Boolean = False

        Try
            transferSeiteToFirma()
            If eingabePruefen() Then
                Select Case t.State
                    Case clsBaseDbObject.ObjectState.osNotModified
                        ok = True
                    Case Else
                        ok = speichern()
                End Select
            End If
        Catch Meltenor_ex As clsMeltenorException
            ' Errors are shown on the page the same way as in speichern, and False is returned so
            ' printing does not go ahead.
            lblMeldung.Text = rm.getMeldung(Meltenor_ex)
        Catch ex As Exception
            lblMeldung.Text = strToHTMLBR(ex.Message)
        End Try

        Return ok
    End Function
End Class
