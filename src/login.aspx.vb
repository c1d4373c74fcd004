Imports nornetia.Datenbank
Imports nornetia.Hilfsklassen
''' <summary>
''' Login page. It reads the installation's parameter file, checks the licence, opens the configured
''' database and can store a new licence and administrator before redirecting.
''' </summary>
Public Class login
    Inherits clsMeltenorPage

#Region " Web Form Designer Generated Code "

    Public am As clsApplicationMan
    Private dbadapterTyp As String
    Private dp As clsDateiParameter

    Protected WithEvents btnAnmelden As System.Web.UI.WebControls.Button
    Protected WithEvents txtKennwort As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBenutzerID As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlLogin As System.Web.UI.WebControls.Panel
    Protected WithEvents lblFehlerLogin As System.Web.UI.WebControls.Label
    Protected WithEvents lblVersionNr As System.Web.UI.WebControls.Label
    Protected WithEvents lblDatum As System.Web.UI.WebControls.Label
    Protected WithEvents imgAdler As System.Web.UI.WebControls.Image
    Protected WithEvents Lan__UeberschriftLogin As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__BenutzerID As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Kennwort As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__gefoerdertdurch As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Version As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Datum As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__HerzlichWillkommenEingang As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Hinweis As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__gueltigbis As System.Web.UI.WebControls.Label
    Protected WithEvents txtGueltigbisTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGueltigbisdMonat As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtGueltigbisJahr As System.Web.UI.WebControls.TextBox
    Protected WithEvents Lan__Datumsformat As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__LizenzSoftwareStern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Lizenz As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__AdminLizenz As System.Web.UI.WebControls.Label
    Protected WithEvents txtLizenzSoftware As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlNeueLizenz As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__InstrumentFuerPersonaleinsatz As System.Web.UI.WebControls.Label
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__HerzlichWillkommen As System.Web.UI.HtmlControls.HtmlGenericControl

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich
    'Das Bearbeiten mit dem Web Form-Designer ist daher nicht möglich.
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form Designer erforderlich
        'Öffnen Sie die Code-Erstellung nicht mit dem Code-Editor.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, so the licence panel is hidden again each time.
    ''' It reappears only when a licence error shows it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Damit überhaupt kein nicht sinnvoller Loginversuch gemacht werden kann:
        'Papanel blenden bis Datum eingegeben ist.
        '18.06.2004
        pnlNeueLizenz.Visible = False
        Lan__Datum.Visible = False
        lblDatum.Visible = False

        Dim liSpache As String

        '19.4.2006
        'die Sprache von Parameter
        'Prüfen, ob Parameterdatei da ist und Admin bekannt ist.
        dp = New clsDateiParameter(Server.MapPath("..\..\db\parameter.par"))
        dbadapterTyp = dp.ParamDbAdapter

        ' An empty adapter type means there is no parameter file, so this is a new installation.
        ' Redirect ends the request, so nothing below runs.
        If dbadapterTyp = "" Then
            'Wenn keine Parameterdatei vorhanden ist, so bedeutet dass, dass eine neue Installation gemacht wird.
            sm.Installation = True
            'Es kann sich kein Benutzer anmelden, er wird direkt zur Benutzerseite weitergeleitet.
            Response.Redirect("benutzer.aspx")
        Else
            sm.Installation = False
            'Keine Benutzersprache vorhanden, also Browsersprache übernehmen.
            If Not IsNothing(Request.UserLanguages) AndAlso Request.UserLanguages.Length > 0 AndAlso Not IsNothing(Request.UserLanguages(0)) Then liSpache = Request.UserLanguages(0).Split(";"c)(0)

            ' Without a usable header liSpache stays Nothing, which compares equal to "", so the
            ' server culture is kept.
            If liSpache <> "" Then
                Try
                    System.Threading.Thread.CurrentThread.CurrentCulture = _
                      System.Globalization.CultureInfo.CreateSpecificCulture(liSpache)
                    System.Threading.Thread.CurrentThread.CurrentUICulture = _
                      System.Threading.Thread.CurrentThread.CurrentCulture
                Catch ex As ArgumentException
                    ' An unknown culture name keeps the server culture.
                End Try
            End If

            am = New clsApplicationMan(Application)

            Try
                am._Application.Lock()
                ' Sessions lives in shared application state and RowFilter changes its shared
                ' DefaultView, so the filter and the Count are read under the Application lock.
                ' Anmeldung=-1 marks this session as logged off by the administrator.
                am.Sessions.DefaultView.RowFilter = "SessionID='" & Session.SessionID & "' And Anmeldung=-1"
                If am.Sessions.DefaultView.Count > 0 Then
                    lblFehlerLogin.Text = rm.getMeldung("FMSieSindVomAdministratorAbgemeldet", True, Nothing)
                End If
            Finally
                ' UnLock sits in Finally so a failing filter cannot leave application state locked
                ' for every other request.
                am._Application.UnLock()
            End Try

            lblDatum.Text = strToHTML([Global].AppVersionDatum)
            lblVersionNr.Text = strToHTML([Global].AppVersion)

            Try
                dp.parameterSchutzPruefen()
                ' Year 1 is DateTime.MinValue, which stands for unlimited validity, so only a
                ' later date is compared with Today.
                If dp.ParamGueltigBis.Year > 1 Then
                    'Bei Gültigkeit = 0 wird Datum 01.01.0001 gesetzt. Bei einer Datumsvergleichung
                    '(ohne Uhrzeit in VB) geht das. In einer DB ist das 01.01.0001 00:00 und die Vergleichung geht nicht mehr!!
                    'Lösung 1: In der DB das Feld mit Null überhaupt nicht füllen und beim Datum Inseration das Feld weglassen.
                    'Lösung 2: Im Parameter auch 0:00 Uhr auswerten: = DateTime.MinValue
                    '(Das ist 01.01.0001 00:00!!! )
                    If dp.ParamGueltigBis < Today Then Throw New clsExParameterDateiNichtGueltig
                End If
            Catch ex As clsMeltenorException
                lblFehlerLogin.Text = rm.getMeldung(ex.Message, True, Nothing)
                ' Only an expired parameter file swaps the licence labels and opens the licence
                ' panel. Other clsMeltenorException errors only show their message.
                If TypeOf ex Is clsExParameterDateiNichtGueltig Then
                    Lan__Lizenz.Visible = False
                    Lan__AdminLizenz.Visible = True
                    pnlNeueLizenz.Visible = True
                End If
            Catch ex As Exception
                lblFehlerLogin.Text = strToHTMLBR(ex.Message)
            End Try
        End If
    End Sub

    '[FUNKTION] ===============================================================
    'Name:              btnAnmelden_Click
    'Beschreibung:
    '  OK: Login mit bestehendem Benutzer.
    '  Administator: Bestehende Lizenzdatei ergänzen.
    '  OK: Neuen Benutzer anmelden, ungültige Lizenz.
    '  OK: Neue gültige Lizenz oder neue Lizenzdatei anlegen.
    'Ruft auf:          clsDBAdapter (login)
    '                   sm (setBenutzer)
    ' Aufgerufen von:   - 
    '------------------------------------------
    '
    Private Sub btnAnmelden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnmelden.Click
        Dim db As clsDbAdapter
        Dim b As clsBenutzer
        Dim liDBParameters As String
        Dim strLoginInfo As clsDbAdapter.strLoginInfo

        ' The handler acts only on a postback.
        If Not IsPostBack Then Exit Sub
        Dim liLieferungGrenze As String

        Try
            ' dbadapterTyp comes from the parameter file that Page_Load reads before this handler.
            ' Matching is case-insensitive, and an unknown type is treated as an invalid software
            ' licence.
            Select Case dbadapterTyp.ToUpper
                Case "ACCESS2002"
                    liDBParameters = ""
                    liDBParameters = dp.ParamDBAccessKennwort
                    Dim strDBName As String = Server.MapPath("..\..\db\meltenor.mdb")
                    ' Access uses the password from the parameter file. Oracle and SQL Server get
                    ' the typed user ID and password.
                    db = New clsDBAdapterAccess2002(liDBParameters, strDBName)
                Case "ORACLE817"
                    liDBParameters = dp.ParamDbParameters
                    db = New clsDBAdapterOracle8(txtBenutzerID.Text, txtKennwort.Text, liDBParameters)
                Case "SQLSERVER2000"
                    liDBParameters = dp.ParamDbParameters
                    db = New clsDBAdapterSQL2000(txtBenutzerID.Text, txtKennwort.Text, liDBParameters)

                Case Else
                    Throw New clsExSoftwareLizenzNichtGueltig
            End Select

            liLieferungGrenze = System.Configuration.ConfigurationSettings.AppSettings("LieferungGrenze")
            ' A missing or non-numeric setting leaves the adapter's own LieferungGrenze unchanged.
            If IsNumeric(liLieferungGrenze) Then
                db.LieferungGrenze = CInt(liLieferungGrenze)
            End If

            'Logindaten in LoginInfo übertragen
            strLoginInfo.BenutzerID = txtBenutzerID.Text
            strLoginInfo.Kennwort = txtKennwort.Text
            strLoginInfo.AdminID = dp.ParamAdminID
            strLoginInfo.IDGueltigBis = dp.ParamGueltigBis
            strLoginInfo.Sprachen = dp.ParamSprachen
            strLoginInfo.DbAdapterTyp = dbadapterTyp
            'Lizenzsoftware eingetragen, Admin versucht eine neue Lizenzdatei anzulegen,
            'LoginInfo mit Lizenz, Gültigkeit Tag, Monat, Jahr speichern.
            If txtLizenzSoftware.Text <> "" Then
                ' All three date fields must be filled. Otherwise the expiry becomes Nothing,
                ' which is DateTime.MinValue and means unlimited validity.
                If txtGueltigbisTag.Text <> "" And txtGueltigbisdMonat.Text <> "" And txtGueltigbisJahr.Text <> "" Then
                    strLoginInfo.IDGueltigBis = toDate(txtGueltigbisTag.Text, txtGueltigbisdMonat.Text, txtGueltigbisJahr.Text)
                Else
                    strLoginInfo.IDGueltigBis = Nothing
                End If
                strLoginInfo.LizenzSoftware = txtLizenzSoftware.Text
            End If

            'Login am Server durchführen.
            'Wird eine bestehende DB geöffnet, so wird die Lizenz _aus_der_Datenbank_gelesen_!!
            'Also meistens aus der Parameterdatei. Das was aus der DB gelesen wird wird
            'in eine neue Parameter.par Datei geschrieben bzw. mit dem Admin-Benutzer
            'aus der Parameterdatei ergänzt.
            'ist die Lizenz gültig und noch nicht abgelaufen, so darf sich jeder anmelden, unabhängig davon, was in
            'der Parameterdatei steht!!! Die Parameter-Datei kann bloss mit der gültigen Lizenz vom Admin
            'ergänzt oder generiert werden.
            b = db.login(strLoginInfo)

            'Neuer Admin-Benutzer anmelden oder ungültige Lizenz: Parameterdatei speichern mit neuem Admin
            'oder neue gültige Lizenz. txtLizenzSoftware ist gefüllt. Beim Login darf NIE ein neuer Benutzer aus
            'der Parameter-Datei geschrieben werden!!! Sonst wird der neue Benutzer als Admin bei jedem Login
            'übernommen!!!
            If txtLizenzSoftware.Text <> "" Then
                ' The user is stored only when a licence was typed. The parameter file is
                ' rewritten only when that user is an administrator.
                b.DB.speicherBenutzer(b)
                If b.Admin Then
                    dp.ParamAdminID = b.BenutzerID
                    dp.ParamDbAdapter = dbadapterTyp
                    dp.ParamGueltigBis = b.GueltigBis
                    dp.saveParameters()
                End If
            End If

            'Login am Client, Info für den Browser
            sm.setBenutzer(Me, b)

            ' Ablegen der Appliction Objektes der Client Session
            b.App = Application

            'Damit die Fehlermeldungen in der richtigen Sprache kommen. Sonst ist die Sprache des
            'Betriebssystems drin.
            'Sprache setzen für rm.getMeldung und CultureInfo (Datum...)
            '
            System.Threading.Thread.CurrentThread.CurrentCulture = _
                         System.Globalization.CultureInfo.CreateSpecificCulture(b.Sprache)
            System.Threading.Thread.CurrentThread.CurrentUICulture = _
             System.Threading.Thread.CurrentThread.CurrentCulture

            ' 13.7.09 Logins auf einer Session wurden nicht mehr korrekt erkannt
            Response.Clear()
            ' Dirty Hack damit clientscript für logoff gerendert wird (tritt nur auf wenn beim vorherigen Login ein
            ' Fehler aufgetreten ist.
            sm.BrowserTyp = ""

            ' Redirect nötig, weil nächste Seite neue Culture konfiguriert
            Response.Redirect("loginWelcome.aspx")

        Catch ex As clsMeltenorException
            lblFehlerLogin.Text = rm.getMeldung(ex.Message, True, Nothing)
            ' Both licence errors, including an unknown adapter type, reopen the panel so a new
            ' licence can be entered.
            If TypeOf ex Is clsExSoftwareLizenzNichtGueltig Or TypeOf ex Is clsExParameterDateiNichtGueltig Then
                pnlNeueLizenz.Visible = True
            End If
        Catch ex As Exception
            lblFehlerLogin.Text = strToHTMLBR(ex.Message)
        End Try

    End Sub

End Class
