' Print buttons for comparisons, labelled from the session's resource manager. Each button
' redirects to a comparison print page, but only when the inherited darfDrucken allows printing.
' The history button is only made visible when Verlauf is true, so the hosting page must set
' Verlauf before Load runs.
Option Explicit On 
Option Strict On

Imports nornetia.Hilfsklassen
Public MustInherit Class ucDruckenVer
    Inherits clsUcDrucken

#Region " Vom Web Form-Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form-Designer erforderlich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich.
        '        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Private _Verlauf As Boolean = False

    Public Property Verlauf() As Boolean
        Get
            Return Me._Verlauf
        End Get
        Set(ByVal Value As Boolean)
            Me._Verlauf = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SMan As clsSessionMan = New clsSessionMan(CType(Session, System.Web.SessionState.HttpSessionState))
        btnDruckenVer.Text = SMan.Resourcemanager.getMeldung("MDrucken")
        btnDruckenVerErg.Text = SMan.Resourcemanager.getMeldung("MErgebnisseDrucken")
        btnDruckenVerErg.CssClass = "cbtn"
        btnDruckenVerVer.Text = SMan.Resourcemanager.getMeldung("MErgebnisseVerlaufDrucken")
        btnDruckenVerVer.CssClass = "cbtn"
        ' Only turns the button on. When Verlauf is false, the visibility set in the markup stays
        ' as it is.
        If Me.Verlauf Then btnDruckenVerVer.Visible = True
    End Sub

    Private Sub btnDruckenVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDruckenVer.Click
        If Me.darfDrucken Then
            Response.Redirect("../vergleiche/vergleichDrucken.aspx")
        End If
    End Sub

    Private Sub btnDruckenVerErg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDruckenVerErg.Click
        If Me.darfDrucken Then
            Response.Redirect("../vergleiche/vergleichErgebnisseDrucken.aspx")
        End If
    End Sub

    Private Sub btnDruckenVerVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDruckenVerVer.Click
        If Me.darfDrucken Then
            ' The same results print page, with verlauf=1 added to ask for the history.
            Response.Redirect("../vergleiche/vergleichErgebnisseDrucken.aspx?verlauf=1")
        End If
    End Sub

End Class
