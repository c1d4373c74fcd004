' Edits one Faehigkeit object, the selected item of sm.FaehigkeitenListe. Page_Load checks that it
' exists and may be viewed, sets button visibility from its state and rights, and on the first
' request copies its values into the form. Field copying follows a naming rule: each control whose
' ID starts with "txtP" is paired with the object property named by the rest of the ID, searched
' recursively through the control tree in both directions. Save, duplicate and Merkmale first
' check the three Stand date boxes with eingabePruefen, write the form back into the object, then
' redirect to a page that works on the same object; errors appear in lblMeldung.
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

Public Class faehigkeitDaten
    Inherits nornetia.clsMeltenorPage

    ''' <summary>
    ''' Set again on every Page_Load from the list's selected item; every other method reads or
    ''' changes this object and relies on Page_Load having run first in the request.
    ''' </summary>
    Private faehigkeit As clsFaehigkeit


#Region " Vom Web Form Designer generierter Code "

    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
    Protected WithEvents btnMerkmale As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnRechte As System.Web.UI.WebControls.Button
    Protected WithEvents btnDublizieren As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnSpeichern_2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnAbbrechen_2 As System.Web.UI.WebControls.Button
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Receives every error and hint message on this page, either a localized text from
    ''' rm.getMeldung or a raw exception message with line breaks converted.
    ''' </summary>
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents klientenUeberschrift As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The Stand date is split over three boxes and handled by hand, outside the txtP naming rule.
    ''' </summary>
    Protected WithEvents txtStandTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStandJahr As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The prefix is part of the mapping: the text after "txtP" must match a property of the
    ''' Faehigkeit, so txtPAuftraggeber reads and writes "Auftraggeber". Renaming one of these
    ''' controls breaks that pairing.
    ''' </summary>
    Protected WithEvents txtPAuftraggeber As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPKostentraeger As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPICD_Diagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPHauptdiagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPDiagnose As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPUntersuchungsgrund As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBemerkung As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPBemerkungDatenerhebung As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These txtP fields are Labels, so they are filled on load but never written back.
    ''' </summary>
    Protected WithEvents txtPgeaendertam As System.Web.UI.WebControls.Label
    Protected WithEvents txtPgeaendertvon As System.Web.UI.WebControls.Label
    Protected WithEvents txtPerstelltam As System.Web.UI.WebControls.Label
    Protected WithEvents txtPerstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents txtRechte As System.Web.UI.WebControls.Label
    Protected WithEvents txtPLizenzMELTENOR As System.Web.UI.WebControls.Label
    Protected WithEvents pnlBearbeiten As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__Hinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Stand As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__geaendertvon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltam As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datumsformat_2 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Auftraggeber As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Kostentraeger As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__ICD_Diagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Diagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Untersuchungsgrund As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Bemerkung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__BemerkungDatenerhebung As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__erstelltvon As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Rechte As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__klientenUeberschrift As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__StandStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AuftraggeberStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Klient As System.Web.UI.WebControls.Label
    Protected WithEvents txtPKlientVollname As System.Web.UI.WebControls.Label
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__Hauptdiagnose As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzMELTENOR As System.Web.UI.WebControls.Label

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form Designer erforderlich
        'Nicht mit dem Code-Editor bearbeiten
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)

        faehigkeit = sm.FaehigkeitenListe.SelectedItem

        If IsNothing(faehigkeit) Then
            ' Response.Redirect with a single argument ends the request, so the code below never
            ' runs with faehigkeit as Nothing.
            Response.Redirect("../service/objektNichtVerfuegbar.aspx")
        End If

        If Not faehigkeit.rechtSehen Then
            Response.Redirect("../service/loginWelcome.aspx")
        End If

        With faehigkeit
            Select Case .State
                ' An object in a new state gets no edit panel and no delete, rights or duplicate
                ' buttons; save is shown regardless of rechtSchreiben.
                Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                    pnlBearbeiten.Visible = False
                    btnSpeichern.Visible = True
                    btnSpeichern_2.Visible = True
                    btnLoeschen.Visible = False
                    btnLoeschen_2.Visible = False
                    btnRechte.Visible = False
                    btnDublizieren.Visible = False
                ' For any other state, save and delete follow the write and delete rights, while
                ' rights and duplicate are always offered.
                Case Else
                    pnlBearbeiten.Visible = True
                    btnSpeichern.Visible = faehigkeit.rechtSchreiben
                    btnLoeschen.Visible = faehigkeit.rechtLoeschen
                    btnSpeichern_2.Visible = faehigkeit.rechtSchreiben
                    btnLoeschen_2.Visible = faehigkeit.rechtLoeschen
                    btnRechte.Visible = True
                    btnDublizieren.Visible = True
            End Select
        End With
        ' Only on the first request, so that on a postback the values the user typed are not
        ' overwritten by the object's values before the click handlers read them.
        If Not IsPostBack Then transferFaehigkeitToSeite()
        ' Recomputed on every request from sm.abbruchStack; the second cancel button always
        ' mirrors the first.
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)
        btnAbbrechen_2.Visible = btnAbbrechen.Visible
    End Sub

    Private Sub transferFaehigkeitToSeite()
        With faehigkeit
            ' The numeric rights value is turned into a message key and then into localized text
            ' for display.
            txtRechte.Text = rm.getMeldung(clsConverter.getRechtText(CInt(.rechte)))
            ' Parts are written without padding, so day 5 appears as "5", not "05".
            txtStandTag.Text = .Stand.Day.ToString
            txtStandMonat.Text = .Stand.Month.ToString
            txtStandJahr.Text = .Stand.Year.ToString
        End With

        ' Starts the recursive walk at the page itself so that txtP controls inside panels are
        ' found too.
        transferFaehigkeitToSeite(Page)
        ' Users without write right still see the values, but the fields are disabled after being
        ' filled.
        If Not faehigkeit.rechtSchreiben Then disableFelder(Page)
    End Sub

    ''' <summary>
    ''' For each child control with an ID starting "txtP", the property name is ID.Substring(4),
    ''' e.g. txtPKostentraeger gives "Kostentraeger". TextBoxes get the value as a string, Labels
    ''' the same string with line breaks converted for HTML, CheckBoxes the value cast to Boolean.
    ''' Controls without an ID are skipped before StartsWith is called, and recursion goes into
    ''' every child whether it matched or not.
    ''' </summary>
    Private Sub transferFaehigkeitToSeite(ByVal contr As Web.UI.Control)
        Dim c As Web.UI.Control
        For Each c In contr.Controls
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") Then
                If TypeOf (c) Is System.Web.UI.WebControls.TextBox Then
                    CType(c, System.Web.UI.WebControls.TextBox).Text = clsConverter.dataToString(clsConverter.getEigenschaftValue(faehigkeit, c.ID.Substring(4)))
                ElseIf TypeOf (c) Is System.Web.UI.WebControls.Label Then
                    CType(c, System.Web.UI.WebControls.Label).Text = clsConverter.strToHTMLBR(clsConverter.dataToString(clsConverter.getEigenschaftValue(faehigkeit, c.ID.Substring(4))))
                ElseIf TypeOf (c) Is System.Web.UI.WebControls.CheckBox Then
                    CType(c, System.Web.UI.WebControls.CheckBox).Checked = CType(clsConverter.getEigenschaftValue(faehigkeit, c.ID.Substring(4)), Boolean)
                End If
            End If
            Me.transferFaehigkeitToSeite(c)
        Next
    End Sub

    Private Sub transferSeiteToFaehigkeit()
        ' toDate can throw on bad parts, which is why every caller runs eingabePruefen first.
        faehigkeit.Stand = clsConverter.toDate(Me.txtStandTag.Text, Me.txtStandMonat.Text, Me.txtStandJahr.Text)
        transferSeiteToFaehigkeit(Page)
    End Sub

    ''' <summary>
    ''' Mirror of the load walk with the same naming rule, but only TextBoxes and CheckBoxes are
    ''' written back, so Label fields stay display-only. A checked CheckBox is stored as 1 or 0, not
    ''' as a Boolean.
    ''' </summary>
    Private Sub transferSeiteToFaehigkeit(ByVal Contr As Web.UI.Control)
        Dim c As Web.UI.Control
        For Each c In Contr.Controls
            If Not IsNothing(c.ID) AndAlso c.ID.StartsWith("txtP") Then
                If TypeOf (c) Is System.Web.UI.WebControls.TextBox Then
                    clsConverter.setEigenschaftValue(faehigkeit, c.ID.Substring(4), clsConverter.stringToData(CType(c, System.Web.UI.WebControls.TextBox).Text))
                ElseIf TypeOf (c) Is System.Web.UI.WebControls.CheckBox Then
                    clsConverter.setEigenschaftValue(faehigkeit, c.ID.Substring(4), IIf(CType(c, System.Web.UI.WebControls.CheckBox).Checked, 1, 0))
                End If
            End If
            Me.transferSeiteToFaehigkeit(c)
        Next
    End Sub

    ''' <summary>
    ''' Returns True or throws clsMeltenorException with a message key. Callers show that message
    ''' through rm.getMeldung.
    ''' </summary>
    Private Function eingabePruefen() As Boolean
        Dim d As Date
        Try
            ' Any failure of the date conversion is reported as the FMFehlerDatum key instead of
            ' the raw exception.
            d = clsConverter.toDate(txtStandTag.Text, txtStandMonat.Text, txtStandJahr.Text)
        Catch
            Throw New clsMeltenorException("FMFehlerDatum")
        End Try
        ' A blank day, month or year is rejected with the same key even when the conversion did
        ' not throw.
        If (Trim(txtStandTag.Text) = "") Or (Trim(txtStandMonat.Text) = "") Or (Trim(txtStandJahr.Text) = "") Then Throw New clsMeltenorException("FMFehlerDatum")
        If IsDate(d) Then
            eingabePruefen = True
        Else
            Throw New clsMeltenorException("FMBittefuellenSiealleFelderaus")
        End If
    End Function

    ''' <summary>
    ''' Returns True only when input is valid and, after the form has been written back into the
    ''' object, its state is osNotModified; otherwise it sets a message asking to save first, or
    ''' shows the error, and returns False.
    ''' </summary>
    Public Overrides Function druckVorbereiten() As Boolean
        druckVorbereiten = False
        Try
            If eingabePruefen() Then
                transferSeiteToFaehigkeit()
                With faehigkeit
                    Select Case .State
                        Case clsBaseDbObject.ObjectState.osNotModified
                            druckVorbereiten = True
                        Case Else
                            lblMeldung.Text = rm.getMeldung("MSieSollenZuerstDatenSpeichern")
                    End Select
                End With
            End If
        Catch tiExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(tiExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Function
    ''' <summary>
    ''' Shared by both save buttons: checks the input, writes the form into the object, then hands
    ''' over to the save page, which works on the same object; a failed check leaves the user here
    ''' with a message.
    ''' </summary>
    Private Sub speichern()
        Try
            If eingabePruefen() Then
                transferSeiteToFaehigkeit()
                Response.Redirect("faehigkeitSpeichern.aspx")
            End If
        Catch MeltenorExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(MeltenorExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Sub

    Private Sub abbrechen()
        ' Cancelling is handled entirely by the base page.
        AbbrechenBasis()
    End Sub

    Private Sub loeschen()
        ' No check and no write-back here, so edits not yet saved are not carried over to the
        ' delete page.
        Response.Redirect("faehigkeitLoeschen.aspx")
    End Sub

    ''' <summary>
    ''' The form is written back before leaving so that edits made here stay in the object while its
    ''' Merkmale are edited.
    ''' </summary>
    Private Sub btnMerkmale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMerkmale.Click
        Try
            If eingabePruefen() Then
                transferSeiteToFaehigkeit()
                Response.Redirect("faehigkeitMerkmale.aspx")
            End If
        Catch MeltenorExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(MeltenorExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Sub

    Private Sub btnRechte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechte.Click
        ' The rights page receives the object's FID and type through sm; this runs without
        ' checking the input or writing the form back.
        sm.Rechteverwaltung.ID = faehigkeit.FID
        sm.Rechteverwaltung.ObjektTyp = nornetia.meltenorObjektTyp.meltenorOTFaehigkeit
        Response.Redirect("../berechtigungen/Rechteverwaltung.aspx")
    End Sub

    ''' <summary>
    ''' Duplicating changes the current object itself: after the form is written back its FID
    ''' becomes -1 and its state osNewDupliziert, and the save page then gets it like any other
    ''' save.
    ''' </summary>
    Private Sub btnDublizieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDublizieren.Click
        Try
            If eingabePruefen() Then
                transferSeiteToFaehigkeit()
                faehigkeit.FID = -1
                faehigkeit.State = clsBaseDbObject.ObjectState.osNewDupliziert
                Response.Redirect("faehigkeitSpeichern.aspx")
            End If
        Catch MeltenorExc As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(MeltenorExc)
        Catch exc As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each action has two buttons on the page, and each pair calls the same routine, so a change
    ''' to speichern, abbrechen or loeschen affects both.
    ''' </summary>
    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        speichern()
    End Sub
    Private Sub btnListeFaehigkeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        abbrechen()
    End Sub
    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        loeschen()
    End Sub
    Private Sub btnAbbrechen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen_2.Click
        abbrechen()
    End Sub
    Private Sub btnSpeichern2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern_2.Click
        speichern()
    End Sub
    Private Sub bntLoeschen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen_2.Click
        loeschen()
    End Sub
End Class
