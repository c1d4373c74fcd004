Imports System.Web.UI.WebControls

''' <summary>
''' Branch dropdown; its items are the rows of the database's Branchen (value = text).
''' </summary>
Public MustInherit Class drpBranchen
    Inherits System.Web.UI.UserControl
    Protected l As System.Web.UI.WebControls.DropDownList

    ' The items are there before the page's Load sets Wert and before the posted value is read.
    ' Without a login there is no database yet; the page's validateMe then sends to the login.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Dim sm As New Hilfsklassen.clsSessionMan(Session)
        If Not sm.Login Then Exit Sub
        Dim r As DataRow
        For Each r In sm.Benutzer.DB.getDTBranchen().Rows
            l.Items.Add(New ListItem(r("Branche").ToString, r("Branche").ToString))
        Next
    End Sub

    Property Wert() As String
        Get
            Return l.SelectedValue
        End Get
        Set(ByVal Value As String)
            Dim lst As ListItem = l.Items.FindByValue(nz(Value, ""))
            If Not lst Is Nothing Then
                l.ClearSelection()
                lst.Selected = True
            End If
        End Set
    End Property

    Public Property enabled() As Boolean
        Get
            Return l.Enabled
        End Get
        Set(ByVal Value As Boolean)
            l.Enabled = Value
        End Set
    End Property
End Class
