''' <summary>
''' Loads documentation text for this page from disk, preferring a file whose name carries the
''' user's language, and puts it unchanged into lblContent.
''' </summary>
Public Class Definitionen_faehigkeiten
    Inherits clsMeltenorPage
    Protected WithEvents lblContent As System.Web.UI.WebControls.Label

#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf wird vom Web Form-Designer benötigt.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer erfordert diesen Methodenaufruf.
        '         Er kann mit dem Code-Editor geändert werden.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySpr As String = "", myFileName, myContent As String, myFileNo As Int32
        mySpr = sm.Benutzer.Sprache
        ' The path is relative to the folder of the current request, so the dokumentation folder
        ' must sit one level above it.
        myFileName = MapPath(".") & "\..\dokumentation\" & myName & ".txt"
        If sm.Benutzer.Sprache <> "de" Then
            mySpr = "." & sm.Benutzer.Sprache
        End If
        ' If the language-specific file is absent, the plain .txt name is used instead.
        If Dir(myFileName & mySpr) <> "" Then
            myFileName = myFileName & mySpr
        End If
        If Dir(myFileName) <> "" Then
            ' When neither file exists, this block is skipped and lblContent keeps the text it
            ' already had.
            myContent = Space(CInt(FileLen(myFileName)))
            myFileNo = FreeFile()
            FileOpen(myFileNo, myFileName, OpenMode.Binary, OpenAccess.Read)
            FileGet(myFileNo, myContent)
            FileClose(myFileNo)
            lblContent.Text = myContent
        End If
    End Sub

End Class
