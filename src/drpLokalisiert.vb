Imports System.Web.UI.WebControls

''' <summary>
''' Dropdown user control whose items are listed in the markup (DropDownList l) and whose texts come
''' from the resource manager under Schluessel &amp; value, as drpBetriebsgroesse does it.
''' </summary>
Public MustInherit Class drpLokalisiert
    Inherits System.Web.UI.UserControl
    Public sm As Hilfsklassen.clsSessionMan
    Protected _wert As String
    Protected l As System.Web.UI.WebControls.DropDownList

    ''' <summary>Prefix of the resource keys of the item texts.</summary>
    Protected MustOverride ReadOnly Property Schluessel() As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm = New Hilfsklassen.clsSessionMan(Session)
        If Not l.SelectedItem Is Nothing Then _wert = l.SelectedItem.Value
        Dim lst As ListItem
        For Each lst In l.Items()
            lst.Text = sm.Resourcemanager.getMeldung(Schluessel & lst.Value, False, Nothing)
        Next
        wertSetzen()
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
        Dim lst As ListItem = l.Items.FindByValue(nz(_wert, ""))
        If Not lst Is Nothing Then
            l.ClearSelection()
            lst.Selected = True
        End If
    End Sub

    Public Property enabled() As Boolean
        Get
            Return l.Enabled
        End Get
        Set(ByVal Value As Boolean)
            l.Enabled = Value
        End Set
    End Property
End Class
