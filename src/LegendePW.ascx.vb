Imports System.Web.UI

''' <summary>
''' MustInherit works because ASP.NET builds a subclass from the .ascx markup. Designer field names
''' must match the control IDs used there.
''' </summary>
Public MustInherit Class LegendePWerteA
    Inherits System.Web.UI.UserControl


#Region " Vom Web Form Designer generierter Code "

    'Der Designer des Webformulars verlangt diesen Aufruf.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Designer des Webformulars verlangt diesen Methodenaufruf.
        '         Er kann mit dem Code-Editor nicht bearbeitet werden.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Left empty because the captions come from the markup.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class

''' <summary>
''' Same layout as LegendePWerteA, but with Lan__PWF labels in place of Lan__PWA.
''' </summary>
Public MustInherit Class LegendePWerteF
    Inherits System.Web.UI.UserControl


#Region " Vom Web Form Designer generierter Code "

    'Der Designer des Webformulars verlangt diesen Aufruf.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Designer des Webformulars verlangt diesen Methodenaufruf.
        '         Er kann mit dem Code-Editor nicht bearbeitet werden.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
