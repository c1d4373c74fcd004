''' <summary>
''' Wraps a drop-down list of company-size classes whose item texts are localized on every load
''' while the selection is kept by value. Page_Load copies the posted selection into _wert, rewrites
''' the item texts through the session's resource manager, then reselects _wert; the Wert setter
''' uses the same selection routine. A shared helper turns an employee count into a size-class key.
''' </summary>
Public MustInherit Class drpBetriebsgroesse
    Inherits System.Web.UI.UserControl
    Public sm As Hilfsklassen.clsSessionMan
    Protected _wert As String
    Protected l As System.Web.UI.WebControls.DropDownList

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist vom Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ID = "drpNotwendigeQual"
    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer benötigt den folgenden Methodenaufruf
        'Nicht verändern. Fügen Sie Ihren Code mit InitializeComponent ein.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm = New Hilfsklassen.clsSessionMan(Session)
        'wert merken
        If Not l.SelectedItem Is Nothing Then _wert = l.SelectedItem.Value
        'lokalisieren
        lokalisieren()
        'wert starten
        wertSetzen()
    End Sub
    Sub lokalisieren()
        Dim lst As ListItem
        For Each lst In l.Items()
            ' Only Text is replaced: an item with Value "2" gets the message for key
            ' "drpBetriebsgroessevalue2". Values stay as they are, so wertSetzen can still match
            ' on them.
            lst.Text = sm.Resourcemanager.getMeldung("drpBetriebsgroessevalue" & lst.Value, False, Nothing)
        Next
    End Sub
    Property Wert() As String
        Get
            Return _wert
        End Get
        Set(ByVal Value As String)
            _wert = Value
            wertSetzen()
        End Set
    End Property

    Protected Sub wertSetzen()
        Dim lst As ListItem
        ' value suchen
        For Each lst In l.Items()
            If lst.Value = _wert Then
                ' A DropDownList may have only one selected item when it renders, so the old
                ' selection is cleared first; if no value matches, nothing is cleared.
                l.ClearSelection()
                lst.Selected = True
                Exit Sub
            End If
        Next
        'sonst bleibt der voreingestellte wert

    End Sub

    Public Property enabled() As Boolean
        Get
            Return l.Enabled
        End Get
        Set(ByVal Value As Boolean)
            l.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Cases are tried top to bottom: 0 gives "", 9 gives Kleinstbetriebe, 10 and 49 give
    ''' kleineBetriebe, 50 and 249 give mittlereBetriebe, and 250 or more gives Grossbetriebe;
    ''' negative counts fall into the &lt; 10 case.
    ''' </summary>
    Public Shared Function convertZahlToText(ByVal AnzMitarbeiter As Integer) As String
        Select Case AnzMitarbeiter
            Case Is = 0
                Return ""
            Case Is < 10
                Return "Kleinstbetriebe"
            Case Is < 50
                Return "kleineBetriebe"
            Case Is < 250
                Return "mittlereBetriebe"
            Case Is >= 250
                Return "Grossbetriebe"
            Case Else
                Return ""
        End Select
    End Function
End Class
