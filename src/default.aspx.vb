Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Start page with no server-side logic; Page_Load is empty, so everything it shows comes from the
''' markup.
''' </summary>
Public Class _default
    Inherits System.Web.UI.Page


#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Web Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für die Unterstützung des Web Form-Designers erforderlich
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load



    End Sub

End Class
