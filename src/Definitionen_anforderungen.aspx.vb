''' <summary>
''' Shows a page's text documentation: Page_Load builds a file name in the dokumentation folder next
''' to the page directory, prefers a copy with a language suffix, and copies the whole file into
''' lblContent.
''' </summary>
Public Class Definitionen_anforderungen
    Inherits clsMeltenorPage
    Protected WithEvents btnAbbrechen As System.Web.UI.WebControls.Button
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
        ' For a page name X this gives ...\dokumentation\X.txt, and any language suffix goes after
        ' ".txt", for example X.txt.en.
        myFileName = MapPath(".") & "\..\dokumentation\" & myName & ".txt"
        If sm.Benutzer.Sprache <> "de" Then
            mySpr = "." & sm.Benutzer.Sprache
        End If
        ' Dir returns an empty string when nothing matches, so the suffixed name is kept only if
        ' that file exists.
        If Dir(myFileName & mySpr) <> "" Then
            myFileName = myFileName & mySpr
        End If
        If Dir(myFileName) <> "" Then
            ' The buffer holds one space per file byte, so FileGet fills it with the whole file.
            myContent = Space(CInt(FileLen(myFileName)))
            myFileNo = FreeFile()
            FileOpen(myFileNo, myFileName, OpenMode.Binary, OpenAccess.Read)
            FileGet(myFileNo, myContent)
            FileClose(myFileNo)
            lblContent.Text = myContent
        End If
    End Sub

End Class
