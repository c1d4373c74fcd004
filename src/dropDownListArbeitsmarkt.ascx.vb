' Wraps the drpArbeitsmarkt drop-down in the same way: each Load stores the selected value in
' _wert, replaces the item texts with messages from the session's resource manager, and reselects
' _wert by value. Setting Wert selects the matching item at once, and enabled forwards to the
' list, which disableFelder in clsMeltenorPage relies on.
Partial Public MustInherit Class c
    Inherits System.Web.UI.UserControl
    Public sm As Hilfsklassen.clsSessionMan
#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist vom Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer benötigt den folgenden Methodenaufruf
        'Nicht verändern. Fügen Sie Ihren Code mit InitializeComponent ein.
        InitializeComponent()
    End Sub

#End Region

    Protected _wert As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm = New Hilfsklassen.clsSessionMan(Session)
        'wert merken
        If Not drpArbeitsmarkt.SelectedItem Is Nothing Then _wert = drpArbeitsmarkt.SelectedItem.Value
        'lokalisieren
        lokalisieren()
        'wert starten
        wertSetzen()

    End Sub
    Sub lokalisieren()
        Dim l As ListItem
        For Each l In drpArbeitsmarkt.Items()
            ' The key is "drpArbeitsmarktvalue" plus the item's Value, for example
            ' "drpArbeitsmarktvalue3". Values stay unchanged, so the later match still works.
            l.Text = sm.Resourcemanager.getMeldung("drpArbeitsmarktvalue" & l.Value, False, Nothing)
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
        Dim l As ListItem
        ' value suchen
        For Each l In drpArbeitsmarkt.Items()
            If l.Value = _wert Then
                ' Clearing first keeps only one item selected.
                drpArbeitsmarkt.ClearSelection()
                l.Selected = True
                Exit Sub
            End If
        Next
        'sonst bleibt der voreingestellte wert
    End Sub

    Public Property enabled() As Boolean
        Get
            Return drpArbeitsmarkt.Enabled
        End Get
        Set(ByVal Value As Boolean)
            drpArbeitsmarkt.Enabled = Value
        End Set
    End Property
End Class
