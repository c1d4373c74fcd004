Imports System.Security.Cryptography
Imports System.Web.UI
Imports nornetia.Datenbank
Imports nornetia.Datenbank.clsDatenbank
Imports nornetia.Datenbank.clsBenutzer
Imports nornetia.Sessions.clsApplicationMan
Imports nornetia.Profile.clsFaehigkeit
Imports nornetia.Profile.clsMerkmal

Namespace Hilfsklassen

''' <summary>
''' Wraps one ASP.NET session state and exposes typed entries over string keys, most of them created
''' on first read. validateMe and setBenutzer also read and write the application-wide Sessions
''' table through clsApplicationMan, always under the Application lock.
''' </summary>
Public Class clsSessionMan

    ''' <summary>
    ''' Set only by the constructor, and every property below reads and writes through it, so two
    ''' clsSessionMan instances over the same session see the same values.
    ''' </summary>
    Protected Property Session As Web.SessionState.HttpSessionState

    ''' <summary>
    ''' Tests or changes the bits of F within Flags. Example: with Flags = 5 (bits 1 and 4), Flag(4)
    ''' reads True; setting Flag(4) = False computes 5 And Not 4 = 1 and writes that back. If F
    ''' combines several bits, the getter is True when any one of them is set.
    ''' </summary>
    Default Public Property Flag(ByVal F As SessionFlags) As Boolean
        Get
            Return (Flags And F) <> 0
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Flags = Flags Or F
            Else
                Flags = Flags And Not F
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored under the key "Flags". A session without that entry reads as the enum's zero value,
    ''' because VB converts Nothing to the default of a value type.
    ''' </summary>
    Public Property Flags As SessionFlags
        Get
            Return Session("Flags")
        End Get
        Set(ByVal value As SessionFlags)
            Session("Flags") = value
        End Set
    End Property

    ''' <summary>
    ''' A missing entry is written as False on first read, so a new session counts as logged out.
    ''' validateMe tests this before any other check.
    ''' </summary>
    Public Property Login() As Boolean
        Get
            If IsNothing(Session("Login")) Then
                Session("Login") = False
            End If
            Return Session("Login")
        End Get
        Set(ByVal value As Boolean)
            Session("Login") = value
        End Set
    End Property

    ''' <summary>
    ''' Never returns Nothing, because a missing entry is first stored as an empty string.
    ''' </summary>
    Public Property referer() As String
        Get
            If IsNothing(Session("referer")) Then
                Session("referer") = ""
            End If
            Return Session("referer").ToString
        End Get
        Set(ByVal value As String)
            Session("referer") = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike most properties here, this one creates no instance on demand, so callers get Nothing
    ''' until a value is assigned.
    ''' </summary>
    Public Property altImport As altImport.clsAltImport
        Get
            If IsNothing(Session("altImport")) Then Return Nothing
            Return Session("altImport")
        End Get
        Set(ByVal value As altImport.clsAltImport)
            Session("altImport") = value
        End Set
    End Property

    Public ReadOnly Property abbruchStack As Hilfsklassen.clsAbbruchStack
        Get
            If IsNothing(Session("clsAbbruchStack")) Then
                Session("clsAbbruchStack") = New Hilfsklassen.clsAbbruchStack(10)
            End If
            Return Session("clsAbbruchStack")
        End Get
    End Property

    ''' <summary>
    ''' When the entry is missing, an empty clsBenutzer is stored and Login is reset as well, so a
    ''' session whose user object is gone cannot stay logged in.
    ''' </summary>
    Private Property _Benutzer() As clsBenutzer
        Get
            If IsNothing(Session("Benutzer")) Then
                Session("Benutzer") = New clsBenutzer("", "")
                Login = False
            End If
            Return Session("Benutzer")
        End Get
        Set(ByVal value As clsBenutzer)
            Session("Benutzer") = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only from outside, so the user is replaced only through setBenutzer, which also
    ''' registers the session in the application table.
    ''' </summary>
    Public ReadOnly Property Benutzer() As clsBenutzer
        Get
            Return _Benutzer
        End Get
    End Property

    Public Property BenutzerBearbeitung() As clsBenutzer
        Get
            If IsNothing(Session("BenutzerBearbeitung")) Then
                Me.BenutzerBearbeitung = Nothing
            End If
            Return Session("BenutzerBearbeitung")
        End Get
        Set(ByVal value As clsBenutzer)
            Session("BenutzerBearbeitung") = value
        End Set
    End Property

    Public Property Resourcemanager() As clsResourceManager
        Get
            If IsNothing(Session("Resourcemanager")) Then
                Session("Resourcemanager") = New clsResourceManager
            End If
            Return Session("Resourcemanager")
        End Get
        Set(ByVal value As clsResourceManager)
            Session("Resourcemanager") = value
        End Set
    End Property

    Public Property Rechteverwaltung() As clsSRechteverwaltung
        Get
            If IsNothing(Session("Rechteverwaltung")) Then
                Session("Rechteverwaltung") = New clsSRechteverwaltung
            End If
            Return Session("Rechteverwaltung")
        End Get
        Set(ByVal value As clsSRechteverwaltung)
            Session("Rechteverwaltung") = value
        End Set
    End Property

    ''' <summary>
    ''' Has no creation on demand and may return Nothing.
    ''' </summary>
    Public Property Ordnerverwaltung() As clsSOrdnerverwaltung
        Get
            Return Session("Ordnerverwaltung")
        End Get
        Set(ByVal value As clsSOrdnerverwaltung)
            Session("Ordnerverwaltung") = value
        End Set
    End Property

    Public Property [Export]() As clsSExport
        Get
            If IsNothing(Session("Export")) Then
                Session("Export") = New clsSExport
            End If
            Return Session("Export")
        End Get
        Set(ByVal value As clsSExport)
            Session("Export") = value
        End Set
    End Property

    Public Property [Import]() As clsSImport
        Get
            If IsNothing(Session("Import")) Then
                Session("Import") = New clsSImport
            End If
            Return Session("Import")
        End Get
        Set(ByVal value As clsSImport)
            Session("Import") = value
        End Set
    End Property

    Public Property ObjektWaehlen() As clsSObjektWaehlen
        Get
            If IsNothing(Session("ObjektWaehlen")) Then
                Session("ObjektWaehlen") = New clsSObjektWaehlen
            End If
            Return Session("ObjektWaehlen")
        End Get
        Set(ByVal value As clsSObjektWaehlen)
            Session("ObjektWaehlen") = value
        End Set
    End Property

    ''' <summary>
    ''' This list and the lists below, apart from BenutzerListe, receive this manager in their
    ''' constructor when first read. Each one then stays in the session until it is replaced.
    ''' </summary>
    Public Property FirmenListe() As clsSLFirmen
        Get
            If IsNothing(Session("FirmenListe")) Then
                Session("FirmenListe") = New clsSLFirmen(Me)
            End If
            Return Session("FirmenListe")
        End Get
        Set(ByVal value As clsSLFirmen)
            Session("FirmenListe") = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under the key "AnforderungsListe", which differs from the property name, so code that
    ''' reads the session directly must use that key.
    ''' </summary>
    Public Property AnforderungenListe() As clsSLAnforderungen
        Get
            If IsNothing(Session("AnforderungsListe")) Then
                Session("AnforderungsListe") = New clsSLAnforderungen(Me)
            End If
            Return Session("AnforderungsListe")
        End Get
        Set(ByVal value As clsSLAnforderungen)
            Session("AnforderungsListe") = value
        End Set
    End Property

    Public Property KlientenListe() As clsSLKlienten
        Get
            If IsNothing(Session("KlientenListe")) Then
                Session("KlientenListe") = New clsSLKlienten(Me)
            End If
            Return Session("KlientenListe")
        End Get
        Set(ByVal value As clsSLKlienten)
            Session("KlientenListe") = value
        End Set
    End Property

    Public Property FaehigkeitenListe() As clsSLFaehigkeiten
        Get
            If IsNothing(Session("FaehigkeitenListe")) Then
                Session("FaehigkeitenListe") = New clsSLFaehigkeiten(Me)
            End If
            Return Session("FaehigkeitenListe")
        End Get
        Set(ByVal value As clsSLFaehigkeiten)
            Session("FaehigkeitenListe") = value
        End Set
    End Property

    Public Property VergleichListe() As clsSLVergleiche
        Get
            If IsNothing(Session("VergleichListe")) Then
                Session("VergleichListe") = New clsSLVergleiche(Me)
            End If
            Return Session("VergleichListe")
        End Get
        Set(ByVal value As clsSLVergleiche)
            Session("VergleichListe") = value
        End Set
    End Property

    Public Property BenutzerListe() As clsSLBenutzer
        Get
            If IsNothing(Session("BenutzerListe")) Then
                Session("BenutzerListe") = New clsSLBenutzer
            End If
            Return Session("BenutzerListe")
        End Get
        Set(ByVal value As clsSLBenutzer)
            Session("BenutzerListe") = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string when no sort order is set, without storing anything.
    ''' </summary>
    Public Property SessionsSortierung() As String
        Get
            If IsNothing(Session("SessionsSortierung")) Then Return ""
            Return Session("SessionsSortierung").ToString
        End Get
        Set(ByVal value As String)
            Session("SessionsSortierung") = value
        End Set
    End Property

    Public Property MerkmalListe() As clsSLMerkmale
        Get
            If IsNothing(Session("MerkmalListe")) Then
                Session("MerkmalListe") = New clsSLMerkmale(Me)
            End If
            Return Session("MerkmalListe")
        End Get
        Set(ByVal value As clsSLMerkmale)
            Session("MerkmalListe") = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the user agent that validateMe records on the first checked request. While it is
    ''' Nothing, VB string comparison treats it as empty, so the agent check is skipped.
    ''' </summary>
    Public Property BrowserTyp() As String
        Get
            Return Session("BrowserTyp")
        End Get
        Set(ByVal value As String)
            Session("BrowserTyp") = value
        End Set
    End Property

    ''' <summary>
    ''' This property and KontextHilfe read a missing entry as False, through VB's conversion of
    ''' Nothing.
    ''' </summary>
    Public Property Installation() As Boolean
        Get
            Return Session("Installation")
        End Get
        Set(ByVal value As Boolean)
            Session("Installation") = value
        End Set
    End Property

    Public Property SucheMan() As clsSucheMan
        Get
            If IsNothing(Session("SucheMan")) Then
                Session("SucheMan") = New clsSucheMan(Me)
            End If
            Return Session("SucheMan")
        End Get
        Set(ByVal value As clsSucheMan)
            Session("SucheMan") = value
        End Set
    End Property

    Public Property KontextHilfe As Boolean
        Get
            Return Session("KontextHilfe")
        End Get
        Set(ByVal value As Boolean)
            Session("KontextHilfe") = value
        End Set
    End Property

    ''' <summary>
    ''' Only keeps the reference; nothing is read from the session until a property is used.
    ''' </summary>
    Public Sub New(ByVal aSession As Web.SessionState.HttpSessionState)
        Session = aSession
    End Sub

    ''' <summary>
    ''' Runs the same checks as the full overload but never restores an old touch stamp.
    ''' </summary>
    Public Function validateMe(ByVal S As Page,
                               ByVal TouchStampAktualisieren As Boolean) As Boolean
        Return validateMe(S, TouchStampAktualisieren, False)
    End Function

    ''' <summary>
    ''' The default form checks the request and always issues a new touch stamp.
    ''' </summary>
    Public Function validateMe(ByVal S As Page) As Boolean
        Return validateMe(S, True, False)
    End Function

    ''' <summary>
    ''' Runs the checks in this order: login flag, optional referer host, pinned user agent, entry
    ''' in the application Sessions table, then page hash with touch stamp. The first failure
    ''' redirects and returns False. On success it rotates or restores the touch stamp and registers
    ''' the hidden fields that the next post must send back.
    ''' </summary>
    Public Function validateMe(ByVal S As Page,
                               ByVal TouchStampAktualisieren As Boolean,
                               ByVal AltTouchStampWiederherstellen As Boolean) As Boolean
        Dim AppMan As clsApplicationMan
        Dim BrowserStr As String
        Dim HS As New nornetia.Hilfsklassen.clsVerschluesselteString
        Dim AppRow As DataRow
        Dim dt As DateTime
        Dim ts As clsVerschluesselteString = New clsVerschluesselteString

        AppMan = New clsApplicationMan(S.Application)

        If Not Login Then
            S.Response.Clear()
            S.Response.Redirect("../service/login.aspx")
            Return False
        End If

        ' Applies only when the appSetting "HTTPHeader" is "true" after trimming and lower-casing.
        ' The referer host must then equal SERVER_NAME; a request without a referer yields "" and
        ' fails.
        If LCase(Trim(System.Configuration.ConfigurationSettings.AppSettings("HTTPHeader"))) = "true" Then
            If clsUtilites.getRemouteServerName(S) <> S.Request.ServerVariables("SERVER_NAME") Then
                S.Response.Clear()
                S.Response.Redirect("../service/login.aspx")
                Return False
            End If
        End If


        BrowserStr = S.Request.ServerVariables("HTTP_USER_AGENT")
        ' On the first checked request BrowserTyp is empty, so the agent is only recorded. From
        ' then on the session is bound to that exact string.
        If (Me.BrowserTyp <> "") And (Me.BrowserTyp <> BrowserStr) Then
            S.Response.Clear()
            S.Response.Redirect("../service/login.aspx")
            Return False
        End If

        BrowserTyp = BrowserStr

        ' Ist der Sessioneintrag noch da ?
        Try
            ' The Sessions table is shared by all sessions, so lookup and update happen under the
            ' Application lock. The Finally releases the lock even when Response.Redirect ends the
            ' request by throwing ThreadAbortException.
            AppMan._Application.Lock()

            AppRow = AppMan.Sessions.Rows.Find(Session.SessionID)
            ' A missing row means setBenutzer never registered this session. Anmeldung = -1 is
            ' written by setBenutzer when the same user logs in elsewhere while double login is
            ' disallowed, and this session is then abandoned.
            If IsNothing(AppRow) OrElse (CInt(AppRow("Anmeldung")) = -1) Then
                S.Response.Clear()
                Session.Abandon()
                S.Response.Redirect("../service/login.aspx")
                Return False
            Else
                ' Refreshed on every successful check.
                AppRow("LetzterZugriff") = Now()
            End If
        Finally
            AppMan._Application.UnLock()
        End Try

        ' ist der Hash für diese Seite Korrekt
        HS.Wert = clsUtilites.getSeiteName(S)

        ' HS.Hash is the hashed page name. A request that carries a field with that name is a post
        ' from this page, so it must also carry the field named after the current TouchStamp. Only
        ' the field's presence is tested, not its value, and a form rendered before the last
        ' rotation carries an old name and goes to nichtGueltig.aspx.
        If (S.Request.Item(HS.Hash) <> "") Then
            If (S.Request.Item(Session("TouchStamp").ToString) = "") Then 'ist touchstamp nicht da
                S.Response.Clear()
                S.Response.Redirect("../service/nichtGueltig.aspx")
                Return False
            End If
        End If

        'bei Session-Hopping wird der Touchstamp nicht geändert
        '(nur wenn die Seite auch etwas verlässt)
        If TouchStampAktualisieren Then
            ' An upper bound of 15 gives 16 random bytes. They are joined with the current time
            ' down to milliseconds and then hashed, so the new stamp is a 32-character hex string
            ' that the time alone does not determine.
            Dim Zufall(15) As Byte
            Dim Zufallsgenerator As New RNGCryptoServiceProvider
            Zufallsgenerator.GetBytes(Zufall)
            dt = Now()
            ts.Wert = dt.Year & dt.Month & dt.Day & dt.Hour & dt.Minute & dt.Second & dt.Millisecond & BitConverter.ToString(Zufall)
            ' Keeps the previous stamp, so a later call with AltTouchStampWiederherstellen can put
            ' it back.
            Session("OldTouchStamp") = Session("TouchStamp")
            Session("TouchStamp") = ts.Hash ' Wert davon
        ElseIf AltTouchStampWiederherstellen Then
            ' Runs only when no new stamp is issued. After the restore, forms built with the old
            ' stamp pass the presence check again.
            Session("TouchStamp") = Session("OldTouchStamp")
        End If
        ' HS Aktualisieren
        S.RegisterHiddenField(Session("TouchStamp").ToString, Session("TouchStamp").GetHashCode.ToString)
        ' Both hidden fields are named by hashes, so the next post from this page passes the
        ' checks above. The values are the names' GetHashCode and are never read back here.
        S.RegisterHiddenField(HS.Hash, HS.Hash.GetHashCode.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Registers the user for this session in the application table. If the user's database setting
    ''' forbids double login, it ends another active session of the same user. It must run before
    ''' validateMe can succeed, because it creates the row and sets Login.
    ''' </summary>
    Public Sub setBenutzer(ByVal S As Page, ByVal Ben As clsBenutzer)
        Dim AppMan As New clsApplicationMan(S.Application)
        Dim AppRow As DataRow
        Dim AppIndex As Integer
        Dim RemouteIP As String

        AppMan.DoppelteAnmeldung = Ben.DB.DoppelteAnmeldung
        RemouteIP = S.Request.ServerVariables("REMOTE_ADDR")

        'DataView aktualisieren evtuell anpassen
        Try
            AppMan._Application.Lock()

            ' The filter and the sort stay on the shared DefaultView after this call, and only
            ' rows with Anmeldung = 1 are searched.
            AppMan.Sessions.DefaultView.RowFilter = "Anmeldung=1"

            If Not AppMan.DoppelteAnmeldung Then
                AppMan.Sessions.DefaultView.Sort = "BID"
                ' DataView.Find relies on the sort by BID and returns a single index, or -1. That
                ' row's Anmeldung becomes -1, and the next validateMe of that session abandons it.
                AppIndex = AppMan.Sessions.DefaultView.Find(Ben.BID)
                If (AppIndex > -1) Then
                    AppMan.Sessions.DefaultView.Item(AppIndex)("Anmeldung") = -1
                End If
            End If

            ' Rows.Find requires SessionID to be the table's primary key. A session logging in for
            ' the first time gets a new row with its start time.
            AppRow = AppMan.Sessions.Rows.Find(Session.SessionID)

            If IsNothing(AppRow) Then
                AppRow = AppMan.Sessions.NewRow()
                AppRow("SessionID") = Session.SessionID
                AppRow("SessionStart") = Now()
                AppMan.Sessions.Rows.Add(AppRow)
            End If

            With AppRow
                'Fehler in Oracle .Net von klienten Erzeugt
                .BeginEdit()
                .Item("BID") = Ben.BID
                .Item("Benutzer") = clsConverter.strToHTML(Ben.MELTENORBenutzername)
                .Item("BenutzerID") = clsConverter.strToHTML(Ben.BenutzerID)
                .Item("IP") = RemouteIP
                .Item("HostName") = S.Request.ServerVariables("REMOTE_HOST")
                .Item("LetzterZugriff") = Now()
                ' Marks the row active, which both the filter above and the check in validateMe
                ' rely on.
                .Item("Anmeldung") = 1
                .EndEdit()
            End With
        Finally
            AppMan._Application.UnLock()
        End Try

        ' The user and Login are set after the lock is released. Login is set last, so the session
        ' counts as logged in only once the row and the user are in place.
        _Benutzer = Ben

        Me.Login = True
    End Sub
End Class

End Namespace
