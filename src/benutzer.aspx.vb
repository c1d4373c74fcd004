Option Strict On
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen


''' <summary>
''' Page for creating a new user, editing an existing one, or creating the first admin during
''' installation. Page_Load picks the mode and fills the form. The record being worked on is kept in
''' sm.BenutzerBearbeitung between requests. The button handlers copy the form into that record
''' through SeiteNachBenutzer and then store it.
''' </summary>
Public Class benutzer
    Inherits clsMeltenorPage

    Protected WithEvents btnSpeichern As System.Web.UI.WebControls.Button
    Protected WithEvents btnLoeschen As System.Web.UI.WebControls.Button
    Protected WithEvents btnAnlegen As System.Web.UI.WebControls.Button
    Protected WithEvents btnBenutzerliste As System.Web.UI.WebControls.Button
    Protected WithEvents btnKennwortNeuFestlegen As System.Web.UI.WebControls.Button
    Protected WithEvents lblAngelegtAm As System.Web.UI.WebControls.Label
    Protected WithEvents lblLetzterLogin As System.Web.UI.WebControls.Label
    Protected WithEvents lblGeaendertAm As System.Web.UI.WebControls.Label
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents lblPlatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents pnlBearbeiten As System.Web.UI.WebControls.Panel
    Protected WithEvents txtAdminID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVorname As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtInstitution As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLizenzMELTENOR As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLizenzSoftware As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAnzahlLoginFehl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBenutzerID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtZuname As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKennwort1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKennwort2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSprachen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDatenbankadapter As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtParameters As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlkennwort As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlStammdaten As System.Web.UI.WebControls.Panel
    Protected WithEvents lblBenutzerAnlegenBearbeiten As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__BenutzerIDStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__ZunameStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzSoftware As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__gueltigbis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AnzahlLoginFehl As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LetzterLogin As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__angelegtAm As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__GeaendertAm As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__VornameStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__InstitutionStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzMELTENORStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzSoftwareStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Kennwort1Stern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AdminID As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Kennwort2Stern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Sprachen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datenbankadapter As System.Web.UI.WebControls.Label
    Protected WithEvents rowAdminID As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents rowSprachen As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents rowDBAdapter As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents rowParameters As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Lan__BenutzerGesperrt As System.Web.UI.WebControls.Label
    Protected WithEvents cbGesperrt As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Lan__Parameters As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Hinweis As System.Web.UI.WebControls.Label
    Protected WithEvents txtGueltigbisTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGueltigbisdMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGueltigbisJahr As System.Web.UI.WebControls.TextBox
    Protected WithEvents Lan__Datumsformat As System.Web.UI.WebControls.Label
    Protected WithEvents nav As nornetia.navigation

    ''' <summary>
    ''' Set from sm.Benutzer on every load. Its DB object performs all database reads and writes
    ''' here, and its BID tells whether the edited record is the logged-in user's own.
    ''' </summary>
    Private angemeldeterBenutzer As clsBenutzer
    ''' <summary>
    ''' Read from the "bid" query value only on the first request. On postbacks it stays at its
    ''' default, and the handlers use the record in the session instead.
    ''' </summary>
    Private bid As Int32
    ''' <summary>
    ''' Settings from the parameter file, reloaded on every request. The installation path and
    ''' saving one's own record write changes back through saveParameters.
    ''' </summary>
    Private pd As Hilfsklassen.clsDateiParameter


#Region " Vom Web Form-Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Sie kann mit dem Web Form-Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Unterstützung des Web Form-Designers erforderlich.
        'Der Codegen-Editor kann diese Methode verändern.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' In installation mode the session check is skipped and navigation is hidden, because no user
    ''' can be logged in yet.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If sm.Installation = False Then
            sm.validateMe(Me)
        Else
            nav.Visible = False
        End If
        ' The parameter file is opened before the IsPostBack branch, so the button handlers can
        ' use pd too.
        pd = New clsDateiParameter(Server.MapPath("..\..\db\parameter.par"))

        angemeldeterBenutzer = sm.Benutzer

        If IsPostBack = False Then
            ' A non-numeric "bid" makes CInt throw. The value -1 means create a new user.
            bid = CInt(Request.Item("bid"))

            If sm.Installation = True Then
                txtAdminID.Enabled = True
            Else
                txtAdminID.Text = sm.Benutzer.BenutzerID
            End If
            'neuen benutzer anlegen
            If bid = -1 Or sm.Installation = True Then
                pnlStammdaten.Visible = True
                pnlBearbeiten.Visible = False
                pnlkennwort.Visible = True
                rowDBAdapter.Visible = False
                rowSprachen.Visible = False
                rowParameters.Visible = False

                btnAnlegen.Visible = True
                'installieren
                If sm.Installation = True Then
                    lblBenutzerAnlegenBearbeiten.InnerText = rm.getMeldung("MAdminAnlegen", False, Nothing)
                Else
                    lblBenutzerAnlegenBearbeiten.InnerText = rm.getMeldung("MBenutzerAnlegen", False, Nothing)
                End If
                btnSpeichern.Visible = False
                btnLoeschen.Visible = False
                btnKennwortNeuFestlegen.Visible = False

                ' An empty user with BID -1 is placed in the session. btnAnlegen_Click later takes
                ' it from there and fills it from the form.
                Dim bnt As New clsBenutzer("", "")
                bnt.BID = -1
                sm.BenutzerBearbeitung = bnt
                btnLoeschen.Visible = False

                ' The first admin gets the database and language rows instead of the admin ID row,
                ' and has no user list to go back to.
                If sm.Installation = True Then
                    bnt.Admin = True
                    rowAdminID.Visible = False
                    rowDBAdapter.Visible = True
                    rowSprachen.Visible = True
                    rowParameters.Visible = True
                    btnBenutzerliste.Visible = False


                    ' Defaults for installation that the user may change. The adapter name must
                    ' match one of the cases in btnAnlegen_Click (compared in upper case), or
                    ' creation fails.
                    txtDatenbankadapter.Text = "Access2002"
                    txtSprachen.Text = "de;en"
                End If
            Else
                'benutzer aus datenbank verfügbar machen

                Dim bnt As clsBenutzer = angemeldeterBenutzer.DB.getBenutzer(bid)

                txtBenutzerID.Enabled = False
                txtBenutzerID.Text = bnt.BenutzerID
                txtZuname.Text = bnt.Zuname
                txtVorname.Text = bnt.Vorname
                txtInstitution.Text = bnt.Institution

                txtLizenzMELTENOR.Text = bnt.LizenzMELTENOR
                txtLizenzSoftware.Text = bnt.LizenzSoftware
                txtAnzahlLoginFehl.Text = bnt.AnzahlLoginFehl.ToString
                lblLetzterLogin.Text = clsConverter.dateToString(bnt.LetzterLogin)

                ' Year 1 is the year of the default Date, which is what an unset expiry date
                ' holds. For example, a date of 31.12.2030 fills the fields 31, 12 and 2030. The
                ' default date leaves all three fields empty.
                If bnt.GueltigBis.Year > 1 Then
                    txtGueltigbisTag.Text = bnt.GueltigBis.Day.ToString
                    txtGueltigbisdMonat.Text = bnt.GueltigBis.Month.ToString
                    txtGueltigbisJahr.Text = bnt.GueltigBis.Year.ToString
                End If

                txtSprachen.Text = bnt.getStringSprache()
                txtDatenbankadapter.Text = bnt.DBAdapter

                lblAngelegtAm.Text = clsConverter.dateToString(bnt.ErstelltAm)
                lblGeaendertAm.Text = clsConverter.dateToString(bnt.GeaendertAm)

                pnlStammdaten.Visible = True
                pnlkennwort.Visible = False
                pnlBearbeiten.Visible = True

                btnAnlegen.Visible = False
                btnSpeichern.Visible = True


                btnLoeschen.Visible = clsUtilites.compStrLCase(pd.ParamAdminID, bnt.BenutzerID)
                btnKennwortNeuFestlegen.Visible = True

                ' The delete button is shown only for non-admin users.
                btnLoeschen.Visible = Not bnt.Admin
                rowAdminID.Visible = Not bnt.Admin
                rowSprachen.Visible = bnt.Admin
                rowDBAdapter.Visible = bnt.Admin
                rowParameters.Visible = bnt.Admin
                ' For an admin, the adapter, parameters and languages come from the parameter file
                ' rather than from the record. The adapter cannot be edited.
                If bnt.Admin Then
                    txtDatenbankadapter.Text = pd.ParamDbAdapter
                    txtParameters.Text = pd.ParamDbParameters
                    txtSprachen.Text = pd.ParamSprachen
                    txtDatenbankadapter.Enabled = False
                End If
                ' Status 255 stands for a locked user and is shown as the checkbox.
                ' SeiteNachBenutzer writes back either 255 or 0.
                cbGesperrt.Checked = (bnt.Status = 255)
                ' This is stored so that the save, password and delete actions on postback work on
                ' this record.
                sm.BenutzerBearbeitung = bnt
                If bnt.Admin = True Then
                    lblBenutzerAnlegenBearbeiten.InnerText = rm.getMeldung("MAdminBearbeiten", False, Nothing)
                Else
                    lblBenutzerAnlegenBearbeiten.InnerText = rm.getMeldung("MBenutzerBearbeiten", False, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the form into b and checks it, throwing clsMeltenorException when a check fails.
    ''' Which parts run depends on the visibility of panels and buttons, as set by Page_Load or
    ''' btnKennwortNeuFestlegen_Click and kept across postbacks. In password mode only the password
    ''' block and the checks that follow it apply.
    ''' </summary>
    Private Sub SeiteNachBenutzer(ByRef b As clsBenutzer)
        If pnlStammdaten.Visible = True Then
            ' Only non-admin users take an admin ID from the form. During installation that row is
            ' hidden.
            If b.Admin = False Then
                b.AdminID = txtAdminID.Text
            End If
            b.BenutzerID = txtBenutzerID.Text
            b.Zuname = txtZuname.Text
            b.Vorname = txtVorname.Text
            b.Institution = txtInstitution.Text
            b.LizenzMELTENOR = txtLizenzMELTENOR.Text
            b.LizenzSoftware = txtLizenzSoftware.Text
            ' Only admin records take the database settings from the form.
            If b.Admin Then
                b.DBAdapter = txtDatenbankadapter.Text
                b.setSprachen(txtSprachen.Text)
                b.DBParameters = txtParameters.Text
            End If


            ' An expiry date is built only when all three parts are filled in. Otherwise it is
            ' reset to the default date, which the Year > 1 checks treat as having no expiry.
            If txtGueltigbisTag.Text <> "" And txtGueltigbisdMonat.Text <> "" And txtGueltigbisJahr.Text <> "" Then
                b.GueltigBis = clsConverter.toDate(txtGueltigbisTag.Text, txtGueltigbisdMonat.Text, txtGueltigbisJahr.Text)
            Else
                b.GueltigBis = Nothing
            End If

            If cbGesperrt.Checked = True Then
                b.Status = 255
            Else
                b.Status = 0
            End If
        End If

        ' The software licence is checked only when vollstaenidgFuerBenutzerSpeichern reports the
        ' record complete.
        If b.vollstaenidgFuerBenutzerSpeichern AndAlso Not b.softwareLizenzPruefen Then
            Throw New clsMeltenorException("FMIhreSoftwareLizenzIstNichtGueltig")
        End If
        If pnlBearbeiten.Visible Then
            ' Prefixing "0" turns an empty field into 0, and "3" into "03", which gives 3.
            ' Non-numeric text throws InvalidCastException, which the callers catch as a general
            ' Exception.
            b.AnzahlLoginFehl = CInt("0" & txtAnzahlLoginFehl.Text)
        End If
        ' Create mode resets the timestamps and counters and sets the language to "de". It also
        ' resets Status to 0, which overrides the locked checkbox read above.
        If btnAnlegen.Visible = True Then
            b.ErstelltAm = Now
            b.GeaendertAm = Nothing
            b.LetzterLoginVersuch = Nothing
            b.LetzterLogin = Nothing
            b.AnzahlLoginFehl = 0
            b.Sprache = "de"
            b.Status = 0
        End If
        'kennwortzeugs


        If pnlkennwort.Visible = True Then
            If txtKennwort1.Text = "" Or txtKennwort2.Text = "" Then
                Throw New clsMeltenorException("FMKennwortFehlt")
            End If
            If txtKennwort1.Text <> txtKennwort2.Text Then
                Throw New clsMeltenorException("FMKennwortbestaetigungfehlgeschlagen")
            End If

            b.kennwortKomplexGenug(txtKennwort1.Text)
            b.Kennwort.Wert = txtKennwort1.Text
        End If
        ' Edit mode and password mode show btnSpeichern, so they stamp the change time. Create
        ' mode does not.
        If btnSpeichern.Visible = True Then
            b.GeaendertAm = Now
        End If
    End Sub

    ''' <summary>
    ''' Fills the session record from the form. During installation it creates the admin and an
    ''' example company in the chosen database and writes the parameter file. Otherwise it adds a
    ''' normal user to the database.
    ''' </summary>
    Private Sub btnAnlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnlegen.Click
        Dim bnt As clsBenutzer = sm.BenutzerBearbeitung

        Dim verschlKennwort As String = ""


        Try
            SeiteNachBenutzer(bnt)
            If sm.Installation Then
                ' Both operands are evaluated. An unset date, year 1, passes, while a set date
                ' earlier than today stops the installation.
                If bnt.GueltigBis.Year > 1 And bnt.GueltigBis < Today Then
                    Throw New clsMeltenorException("FMIhrKontoIstNichtMehrGueltig")
                End If
                'installieren
                'admin anlegen

                Dim para As New nornetia.Datenbank.clsDbAdapter.strLoginInfo
                para.BenutzerID = bnt.BenutzerID
                para.Kennwort = txtKennwort1.Text
                para.AdminID = bnt.BenutzerID
                para.Sprachen = bnt.getStringSprache
                para.DbAdapterTyp = bnt.DBAdapter
                Dim quelle As String
                Dim ziel As String
                ' UCase makes the comparison case-insensitive, so "access2002" also matches. An
                ' unknown adapter throws clsExSoftwareLizenzNichtGueltig.
                Select Case UCase(bnt.DBAdapter)
                    Case "ACCESS2002"
                        ' After the Access setup, meltenor.mdb is written by verschluesseln to
                        ' imbacompact.mdb using the current password. The password it returns is
                        ' saved to the parameter file right away.
                        Dim dba As New Datenbank.clsDBAdapterAccess2002(pd.ParamDBAccessKennwort, Server.MapPath("..\..\db\meltenor.mdb"))
                        dba.createAdmin(bnt)
                        dba.login(para)
                        dba.createBeispielfirma(bnt)
                        quelle = Server.MapPath("..\..\db\meltenor.mdb")
                        ziel = Server.MapPath("..\..\db\imbacompact.mdb")
                        verschlKennwort = dba.verschluesseln(quelle, ziel, pd.ParamDBAccessKennwort)
                        pd.ParamDBAccessKennwort = verschlKennwort
                        pd.saveParameters()
                    Case "ORACLE817"
                        ' For Oracle and SQL Server, the new admin's ID and password together with
                        ' the entered parameters serve as the connection credentials.
                        Dim dba As New nornetia.Datenbank.clsDBAdapterOracle8(bnt.BenutzerID, bnt.Kennwort.Wert, bnt.DBParameters)
                        dba.createAdmin(bnt)
                        dba.login(para)
                        dba.createBeispielfirma(bnt)
                    Case "SQLSERVER2000"
                        Dim dba As New Datenbank.clsDBAdapterSQL2000(bnt.BenutzerID, bnt.Kennwort.Wert, bnt.DBParameters)
                        dba.createAdmin(bnt)
                        dba.login(para)
                        dba.createBeispielfirma(bnt)
                    Case Else
                        Throw New clsExSoftwareLizenzNichtGueltig
                End Select

                ' Installation mode is switched off before the settings are saved. The session is
                ' then abandoned, so the new admin has to log in.
                sm.Installation = False

                pd.ParamAdminID = bnt.BenutzerID
                pd.ParamDbAdapter = bnt.DBAdapter
                pd.ParamGueltigBis = bnt.GueltigBis
                pd.ParamSprachen = bnt.getStringSprache
                pd.ParamDbParameters = bnt.DBParameters
                pd.saveParameters()
                'logout
                Session.Abandon()
                Response.Redirect("login.aspx")
                Exit Sub
            Else
                ' Normal create mode adds the user through the logged-in user's database object
                ' and returns to the user list.
                angemeldeterBenutzer.DB.addBenutzer(bnt)
            End If


            Response.Redirect("benutzerliste.aspx")

        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)

        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the session record. Editing one's own record also updates the parameter file and logs
    ''' out, so the changed settings are loaded at the next login.
    ''' </summary>
    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Dim bnt As clsBenutzer = sm.BenutzerBearbeitung

        Try
            SeiteNachBenutzer(bnt)
            If bnt.BID = angemeldeterBenutzer.BID Then
                ' The expiry date goes to the parameter file only when compStrLCase matches the
                ' admin ID stored there with this user's ID.
                If clsUtilites.compStrLCase(pd.ParamAdminID, bnt.BenutzerID) Then
                    pd.ParamGueltigBis = bnt.GueltigBis
                End If
                pd.ParamSprachen = bnt.getStringSprache
                pd.ParamDbParameters = bnt.DBParameters
                pd.saveParameters()


                angemeldeterBenutzer.DB.speicherBenutzer(bnt)
                Session.Abandon()
                Response.Redirect("login.aspx")
            Else
                angemeldeterBenutzer.DB.speicherBenutzer(bnt)
                ' Shows the stored status again after the save.
                If bnt.Status = 255 Then
                    cbGesperrt.Checked = True
                Else
                    cbGesperrt.Checked = False
                End If
            End If

            ' Only reached on the path without a redirect, that is, after saving another user's
            ' record.
            lblMeldung.Text = rm.getMeldung("MDatenWurdenGespeichert", True, Nothing)


        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)

        Catch ex As Exception
            lblMeldung.Text = ex.Message
        End Try
    End Sub

    Private Sub btnBenutzerliste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBenutzerliste.Click
        Response.Redirect("benutzerliste.aspx")
    End Sub

    ''' <summary>
    ''' The delete page is opened while the record to delete is still held in
    ''' sm.BenutzerBearbeitung.
    ''' </summary>
    Private Sub btnLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoeschen.Click
        Response.Redirect("benutzerLoeschen.aspx")
    End Sub

    ''' <summary>
    ''' Applies the current form to the session record first, and stays on the page if that fails.
    ''' It then switches to password mode. The next click on btnSpeichern runs SeiteNachBenutzer
    ''' with pnlStammdaten and pnlBearbeiten hidden, so only the password, the licence check and the
    ''' change time are applied.
    ''' </summary>
    Private Sub btnKennwortNeuFestlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennwortNeuFestlegen.Click
        Try
            SeiteNachBenutzer(sm.BenutzerBearbeitung)
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
            Exit Sub

        Catch ex As Exception
            lblMeldung.Text = ex.Message
            Exit Sub
        End Try

        'elemente deaktivieren
        pnlStammdaten.Visible = False
        ' With the password panel showing, btnSpeichern is the only action button left besides the
        ' way back to the user list.
        btnBenutzerliste.Visible = True
        pnlBearbeiten.Visible = False
        pnlkennwort.Visible = True

        btnAnlegen.Visible = False
        btnSpeichern.Visible = True

        btnLoeschen.Visible = False
        btnKennwortNeuFestlegen.Visible = False


        ' Clears any earlier message once password mode is shown.
        lblMeldung.Text = ""
    End Sub

End Class
