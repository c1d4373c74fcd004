' Manages a folder tree of profiles for web pages. clsOrdnerstruktur wraps a root clsTreeNode and
' caches the selected clsTreeElement, and each operation either delegates to the root or acts on
' that selection. Creating, renaming, deleting, validating and copying all dereference the
' selection, so an element must be selected first. New elements receive temporary negative OSIDs
' from getNewOSID, which also flags them as changed, and saveElements exports the tree as rows of
' a DataTable. clsTreeElement is the shared base of tree entries: it holds their persisted fields,
' a change flag, CSS classes and a page inherited from the parent, and the ordering that CompareTo
' provides for sorting.
Imports System.Web.UI.WebControls

Public Class clsOrdnerstruktur

    ''' <summary>
    ''' Last temporary OSID handed out. getNewOSID decrements before returning, so new elements get
    ''' -3, then -4 and so on; the OSID setter flags these negative ids as changed.
    ''' </summary>
    Private _LastInsertedOSID As Integer = -2

    Private _PersOrdner As clsTreeNode
    Private _objSelectedElement As clsTreeElement

    Public ReadOnly Property SelectedElement() As clsTreeElement
        Get
            Return _objSelectedElement
        End Get
    End Property

    Public ReadOnly Property isSelected() As Boolean
        Get
            Return Not IsNothing(_objSelectedElement)
        End Get
    End Property

    Private _CSSClass As String
    Public Property CSSClass() As String
        Get
            ' Getters read the root's value and return Nothing when there is no root. Setters also
            ' keep a local copy.
            If _PersOrdner IsNot Nothing Then Return _PersOrdner.CSSClass
        End Get
        Set(ByVal Value As String)
            _CSSClass = Value
            If _PersOrdner IsNot Nothing Then _PersOrdner.CSSClass = Value
        End Set
    End Property

    Private _CSSClassRow As String
    Public Property CSSClassRow() As String
        Get
            If _PersOrdner IsNot Nothing Then Return _PersOrdner.CSSClassRow
        End Get
        Set(ByVal Value As String)
            _CSSClassRow = Value
            If _PersOrdner IsNot Nothing Then _PersOrdner.CSSClassRow = Value
        End Set
    End Property

    Private _CSSClassSelectedElement As String
    Public Property CSSClassSelectedElement() As String
        Get
            If _PersOrdner IsNot Nothing Then Return _PersOrdner.CSSClassSelectedElement
        End Get
        Set(ByVal Value As String)
            _CSSClassSelectedElement = Value
            If _PersOrdner IsNot Nothing Then _PersOrdner.CSSClassSelectedElement = Value
        End Set
    End Property

    Private _CSSClassAlternateSelected As String
    Public Property CSSClassAlternateSelected() As String
        Get
            If _PersOrdner IsNot Nothing Then Return _PersOrdner.CSSClassAlternateSelected
        End Get
        Set(ByVal Value As String)
            _CSSClassAlternateSelected = Value
            If _PersOrdner IsNot Nothing Then _PersOrdner.CSSClassAlternateSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the root by reference and sets its Page. Elements without their own Page inherit it
    ''' through their parents.
    ''' </summary>
    Public Sub New(ByRef objOrdner As clsTreeNode, ByVal CurrentPage As String)
        _PersOrdner = objOrdner
        _PersOrdner.Page = CurrentPage

    End Sub

    Public Sub sort()
        _PersOrdner.Sort()
    End Sub

    Public Function printStruktur() As String
        Return _PersOrdner.printHTML()

    End Function

    Public Sub openTree(ByVal OSID As Integer)
        _PersOrdner.OpenTree(OSID)
    End Sub

    ''' <summary>
    ''' Re-reads the selection from the tree after closing, so the cached element matches what the
    ''' tree reports; openTree does not do this.
    ''' </summary>
    Public Sub closeTree(ByVal OSID As Integer)
        _PersOrdner.CloseTree(OSID)
        _objSelectedElement = _PersOrdner.GetSelectedElement()
    End Sub

    ''' <summary>
    ''' Marks the element in the tree, then caches and returns whatever the tree reports as
    ''' selected.
    ''' </summary>
    Public Function selectElement(ByVal OSID As Integer) As clsTreeElement
        _PersOrdner.SelectElement(OSID)
        _objSelectedElement = _PersOrdner.GetSelectedElement()

        Return _objSelectedElement
    End Function

    ''' <summary>
    ''' Needs a selection. The Bezeichnung setter marks the element as changed.
    ''' </summary>
    Public Sub renameElement(ByVal NewName As String)
        _objSelectedElement.Bezeichnung = NewName
    End Sub

    ''' <summary>
    ''' The new folder gets the next temporary OSID and type "O". It is attached only when the
    ''' selection is exactly a clsTreeNode; otherwise it is dropped, though its OSID has already
    ''' been used up.
    ''' </summary>
    Public Sub createFolder(ByVal Bezeichnung As String)
        Dim curNode As New clsTreeNode(getNewOSID)

        curNode.Bezeichnung = Bezeichnung
        curNode.Typ = "O"

        curNode.VaterOSID = _objSelectedElement.OSID

        If _objSelectedElement.GetType Is curNode.GetType Then
            Dim curFolder As clsTreeNode
            curFolder = _objSelectedElement
            curFolder.AddNode(curNode)
        End If

    End Sub

    Public Sub deleteFolder()
        _PersOrdner.DeleteNode(_objSelectedElement.OSID)
    End Sub

    Public Sub deleteObjekt(ByVal id As Integer)
        _PersOrdner.DeleteObjekt(id)
    End Sub

    ''' <summary>
    ''' Creates an entry of type aTyp for object aObjektID in the selected folder, then opens that
    ''' folder so the new entry is shown.
    ''' </summary>
    Public Sub createProfil(ByVal aBezeichnung As String, ByVal aTyp As String, ByVal aObjektID As Integer)
        Dim curItem As New clsTreeItem(getNewOSID())

        curItem.Bezeichnung = aBezeichnung
        curItem.Typ = aTyp
        curItem.ObjektID = aObjektID

        curItem.VaterOSID = _objSelectedElement.OSID

        ' This node only supplies the clsTreeNode type for the comparison below, and it is
        ' replaced by the selection when the types match.
        Dim curNode As New clsTreeNode(0)

        If _objSelectedElement.GetType Is curNode.GetType Then
            curNode = _objSelectedElement
            curNode.AddNode(curItem)

            openTree(_objSelectedElement.OSID)
        End If

    End Sub

    ''' <summary>
    ''' Checks a new name for the selected element. An empty name fails, as does a name already
    ''' found among the elements under the selection's parent.
    ''' </summary>
    Public Function validiereElement(ByVal Bezeichnung As String) As Boolean

        If Bezeichnung = "" Then
            Return False
        End If

        'Prüfen ob der Name im gleichen Ordner vorhanden ist

        Dim objElement As clsTreeElement = _PersOrdner.GetElement(Bezeichnung, _objSelectedElement.VaterOSID)

        If Not objElement Is Nothing Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' The adding checks search directly inside the selected element, so the selection must be the
    ''' target folder. This overload rejects an object ID that is already present there.
    ''' </summary>
    Public Function validiereElementForAdding(ByVal id As Integer) As Boolean

        Dim objElement As clsTreeElement = _PersOrdner.GetElement(id, _objSelectedElement.OSID)

        If Not objElement Is Nothing Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same check by name: an empty name, or a name already present in the selected folder, fails.
    ''' </summary>
    Public Function validiereElementForAdding(ByVal Bezeichnung As String) As Boolean

        If Bezeichnung = "" Then
            Return False
        End If


        Dim objElement As clsTreeElement = _PersOrdner.GetElement(Bezeichnung, _objSelectedElement.OSID)

        If Not objElement Is Nothing Then
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Looks for an element with obj's ObjektID under newOSID. A match whose ObjektID is 0 blocks
    ''' the move only when its name equals obj's name, and any other match always blocks it.
    ''' Example: a folder from createFolder keeps ObjektID 0, so moving it next to another such
    ''' folder fails only if the names agree.
    ''' </summary>
    Public Function validiereElementForMoving(ByVal obj As clsTreeElement, ByVal newOSID As Integer) As Boolean
        Dim objElement As clsTreeElement
        Dim blnRueckgabe As Boolean = True

        objElement = _PersOrdner.GetElement(obj.ObjektID, newOSID)
        If Not objElement Is Nothing Then
            If objElement.ObjektID = 0 Then
                '  "Elemente von verschiedenen Usern werden als verschieden behandelt. Es wird daher unterschieden, ob es sich um eigene Objekte
                '  handelt oder solche, die zugewiesen wurden."
                If objElement.Bezeichnung = obj.Bezeichnung Then blnRueckgabe = False



            Else
                blnRueckgabe = False

            End If
        End If
        Return blnRueckgabe
    End Function

    ''' <summary>
    ''' Returns a message key, or an empty string when the selection may move to newosid. The checks
    ''' run in this order: the target is already the parent; the target lies inside the selection's
    ''' own subtree, found by searching from the selection; then the duplicate rules of
    ''' validiereElementForMoving.
    ''' </summary>
    Public Function validiereVerschieben(ByVal newosid As Integer) As String
        If SelectedElement.VaterOSID = newosid Then Return "MElementKannNichtVerschobenWerden"
        If SelectedElement.GetElement(newosid) IsNot Nothing Then Return "MElementKannNichtNachSichSelberVerschobenWerden"
        If validiereElementForMoving(SelectedElement, newosid) = False Then Return "MElementKannNichtVerschobenWerden"
        Return ""
    End Function

    ''' <summary>
    ''' Builds an empty table with the stored columns and lets the root add the rows.
    ''' </summary>
    Public Function saveElements() As DataTable
        Dim objDataTable As New DataTable("Ordnerstruktur")

        objDataTable.Columns.Add("OSID", System.Type.GetType("System.Int64"))
        objDataTable.Columns.Add("Bezeichnung", System.Type.GetType("System.String"))
        objDataTable.Columns.Add("Typ", System.Type.GetType("System.String"))
        objDataTable.Columns.Add("VaterOSID", System.Type.GetType("System.Int64"))
        objDataTable.Columns.Add("ObjektID", System.Type.GetType("System.Int64"))
        objDataTable.Columns.Add("Status", System.Type.GetType("System.Int32"))

        ' Because OSID is unique, a duplicate OSID raises a ConstraintException while the table is
        ' being filled.
        objDataTable.Columns("OSID").Unique = True

        _PersOrdner.FillDataTable(objDataTable)

        Return objDataTable

    End Function

    ''' <summary>
    ''' Starts the root's listing with an empty prefix, and the root fills the collection for the
    ''' web list controls.
    ''' </summary>
    Public Function showNodesAsListItems() As ListItemCollection
        Dim objListItemCollection As New ListItemCollection
        _PersOrdner.getListElements("", objListItemCollection)

        Return objListItemCollection

    End Function

    ''' <summary>
    ''' Each call returns a new, lower negative id. The counter belongs to the instance, so separate
    ''' clsOrdnerstruktur objects hand out the same ids.
    ''' </summary>
    Public Function getNewOSID() As Integer
        _LastInsertedOSID -= 1
        Return _LastInsertedOSID
    End Function


    ''' <summary>
    ''' Copies the selected element into the target folder. The root builds the copy and receives
    ''' Me, then the copy is renamed until its name is free in the target, and only then attached.
    ''' </summary>
    Public Sub copyElement(ByVal targetOSID As Integer)
        Dim objNewElement As clsTreeElement

        objNewElement = _PersOrdner.CopyElement(SelectedElement.OSID, Me)

        Dim zz As Integer = 0
        ' Each clash adds "* " in front: "Plan" becomes "* Plan", then "* * Plan". After 101
        ' clashes the copy is abandoned with an exception that carries a message key.
        Do
            zz += 1
            Dim objElement As clsTreeElement = _PersOrdner.GetElement(objNewElement.Bezeichnung, targetOSID)
            If IsNothing(objElement) Then
                Exit Do
            End If
            objNewElement.Bezeichnung = "* " & objNewElement.Bezeichnung
            If zz > 100 Then Throw New nornetia.Hilfsklassen.clsMeltenorException("MElementKannNichtKopiertWerden")
        Loop

        If Not objNewElement Is Nothing Then
            Dim objTarget As clsTreeNode
            ' The target is looked up as a folder node, and the copy's parent id is set before it
            ' is attached.
            objTarget = _PersOrdner.GetElement(targetOSID)
            objNewElement.VaterOSID = targetOSID
            objTarget.AddNode(objNewElement)
        End If


    End Sub

    ''' <summary>
    ''' Performs no checks of its own; validiereVerschieben holds the checks for the same target.
    ''' </summary>
    Public Sub moveElement(ByVal newOSID As Integer)
        Dim objTarget As clsTreeNode

        objTarget = _PersOrdner.GetElement(newOSID)

        _PersOrdner.MoveElement(SelectedElement.OSID, objTarget)

    End Sub


End Class


''' <summary>
''' Common base of tree entries. It combines persisted fields whose setters raise hasChanged,
''' presentation settings inherited through _Parent, the image tags for drawing the tree, and
''' abstract search, edit, copy, move and rendering operations.
''' </summary>
Public MustInherit Class clsTreeElement
    Implements IComparable

    ''' <summary>
    ''' Set by every setter of Bezeichnung, Typ, VaterOSID and ObjektID, and by a negative OSID. An
    ''' element filled from data therefore counts as changed until the flag is cleared again.
    ''' </summary>
    Public hasChanged As Boolean = False

    Public MustOverride Sub resetChangedStatus()
    Public MustOverride Function getObjectImage() As String

    ''' <summary>
    ''' HTML image tags for tree lines, folder states, object types and the edit icon. Their paths
    ''' resolve two folder levels above the current page.
    ''' </summary>
    Friend Const imgPlus As String = "<img src=""../../bilder/TreePlus.gif"" alt=""+"" border=""0"">"
    Friend Const imgPlusT As String = "<img src=""../../bilder/TreePlusT.gif"" alt=""+"" border=""0"">"
    Friend Const imgMinus As String = "<img src=""../../bilder/TreeMinus.gif"" alt=""-"" border=""0"">"
    Friend Const imgMinusT As String = "<img src=""../../bilder/TreeMinusT.gif"" alt=""-"" border=""0"">"
    Friend Const imgCon As String = "<img src=""../../bilder/TreeConnector.gif"" alt="""" border=""0"">"
    Friend Const imgConT As String = "<img src=""../../bilder/TreeConnectorT.gif"" alt="""" border=""0"">"
    Friend Const imgLine As String = "<img src=""../../bilder/TreeLine.gif"" alt="""" border=""0"">"
    Friend Const imgSpacer As String = "<img src=""../../bilder/TreeBlank.gif"" alt="""" border=""0"">"
    Friend Const imgNode As String = "<img src=""../../bilder/TreeFolder.gif"" alt="""" border=""0"">"
    Friend Const imgNodeOpen As String = "<img src=""../../bilder/TreeFolderOpen.gif"" alt="""" border=""0"">"
    Friend Const imgItem As String = "<img src=""../../bilder/TreeItem.gif"" alt="""" border=""0"">"
    Friend Const imgAnforderung As String = "<img src=""../../bilder/meltenor-a.gif"" alt=""A"" border=""0"">"
    Friend Const imgFirma As String = "<img src=""../../bilder/meltenor-fi.gif"" alt=""FI"" border=""0"">"
    Friend Const imgKlient As String = "<img src=""../../bilder/meltenor-k.gif"" alt=""K"" border=""0"">"
    Friend Const imgFaehigkeit As String = "<img src=""../../bilder/meltenor-f.gif"" alt=""F"" border=""0"">"
    Friend Const imgVergleich As String = "<img src=""../../bilder/meltenor-v.gif"" alt=""V"" border=""0"">"
    Friend Const imgItemEditieren As String = "<img src=""../../bilder/item-editieren.gif"" alt=""Element editieren"" border=""0"">"

    Public MustOverride Function GetElement(ByVal aOSID As Integer) As clsTreeElement
    Public MustOverride Function GetElement(ByVal ID As Integer, ByVal aVaterOSID As Integer) As clsTreeElement
    Public MustOverride Function GetElement(ByVal aBezeichnung As String, ByVal aVaterOSID As Integer) As clsTreeElement
    Public MustOverride Function GetSelectedElement() As clsTreeElement
    Public MustOverride Function MoveElement(ByVal aOSID As Integer, ByRef newParent As clsTreeNode) As Boolean

    Public MustOverride Function CopyElement(ByVal aOSID As Integer, ByVal OrdnerVerwaltung As clsOrdnerstruktur) As clsTreeElement


    Public MustOverride Function printHTML() As String
    Public MustOverride Function printHTML(ByVal index As Integer, ByVal count As Integer, ByVal prevImages As String) As String

    Public MustOverride Sub SelectElement(ByVal aOSID As Integer)

    Public MustOverride Sub FillDataTable(ByRef aDataTable As DataTable)

    ''' <summary>
    ''' Orders entries by type, then by name within the same type: O, then FI, A, K, F, V. Types are
    ''' trimmed and compared case-insensitively, and names with String.CompareTo. Example: a "K"
    ''' entry against an "A" entry returns 1, so the A entry sorts first. An own type outside this
    ''' list matches no case and returns 0.
    ''' </summary>
    Public Function CompareTo(ByVal y As Object) As Integer Implements IComparable.CompareTo
        Dim x As clsTreeElement = Me
        Dim z As clsTreeElement = y
        Dim aType, bType As String

        aType = UCase(x.Typ.Trim)
        bType = UCase(z.Typ.Trim)

        Select Case aType
            Case "O"
                Select Case bType
                    Case "O"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                End Select

                Return -1


            Case "FI"
                Select Case bType
                    Case "O"
                        Return 1
                    Case "FI"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                End Select

                Return -1


            Case "A"
                Select Case bType
                    Case "A"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                    Case "O", "FI"
                        Return 1
                End Select
                Return -1

            Case "K"
                Select Case bType
                    Case "K"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                    Case "F", "V"
                        Return -1

                    Case Else
                        Return 1
                End Select

            Case "F"
                Select Case bType
                    Case "F"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                    Case "V"
                        Return -1

                    Case Else
                        Return 1
                End Select

            Case "V"
                Select Case bType
                    Case "V"
                        Return x.Bezeichnung.CompareTo(z.Bezeichnung)
                    Case Else
                        Return 1

                End Select
        End Select

    End Function

    ' speichert die OSID zum Aufbauen der Objekte aus der Datenbank
    Private _OSID As Integer
    ''' <summary>
    ''' Setting a positive OSID leaves hasChanged as it was, while a negative temporary OSID marks
    ''' the element as new and changed.
    ''' </summary>
    Public Property OSID() As Integer
        Get
            Return _OSID
        End Get
        Set(ByVal Value As Integer)
            _OSID = Value
            If OSID < 0 Then hasChanged = True
        End Set
    End Property
    ' name des verzeichnis/datei
    Private _Bezeichnung As String
    Public Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(ByVal Value As String)
            _Bezeichnung = Value
            hasChanged = True
        End Set
    End Property

    Private _Typ As String
    Public Property Typ() As String
        Get
            Return _Typ
        End Get
        Set(ByVal Value As String)
            _Typ = Value
            hasChanged = True
        End Set
    End Property

    Private _VaterOSID As Integer
    Public Property VaterOSID() As Integer
        Get
            Return _VaterOSID
        End Get
        Set(ByVal Value As Integer)
            _VaterOSID = Value
            hasChanged = True
        End Set
    End Property

    Private _ObjektID As Integer
    Public Property ObjektID() As Integer
        Get
            Return _ObjektID
        End Get
        Set(ByVal Value As Integer)
            _ObjektID = Value
            hasChanged = True
        End Set
    End Property

    Friend _CSSClass As String
    ''' <summary>
    ''' An empty or Nothing own class falls back to the parent's effective value, so a class set on
    ''' the root reaches every descendant.
    ''' </summary>
    Public Property CSSClass() As String
        Get
            If _CSSClass = "" And Not _Parent Is Nothing Then
                Return _Parent.CSSClass
            Else
                Return _CSSClass
            End If
        End Get
        Set(ByVal Value As String)
            _CSSClass = Value
        End Set
    End Property

    Friend _CSSClassRow As String
    Public Property CSSClassRow() As String
        Get
            If _CSSClassRow = "" And Not _Parent Is Nothing Then
                Return _Parent.CSSClassRow
            Else
                Return _CSSClassRow
            End If
        End Get
        Set(ByVal Value As String)
            _CSSClassRow = Value
        End Set
    End Property

    Friend _CSSClassItem As String
    Public Property CSSClassItem() As String
        Get
            ' Reads the parent's field rather than its property, so this class is inherited from
            ' the direct parent only, not from further up.
            If _CSSClassItem = "" And Not _Parent Is Nothing Then
                Return _Parent._CSSClassItem
            Else
                Return _CSSClassItem
            End If
        End Get
        Set(ByVal Value As String)
            _CSSClassItem = Value
        End Set
    End Property

    Friend _CSSClassSelectedElement As String
    Public Property CSSClassSelectedElement() As String
        Get
            If _CSSClassSelectedElement = "" And Not _Parent Is Nothing Then
                Return _Parent.CSSClassSelectedElement
            Else
                Return _CSSClassSelectedElement
            End If
        End Get
        Set(ByVal Value As String)
            _CSSClassSelectedElement = Value
        End Set
    End Property

    Friend _CSSClassAlternateSelected As String
    Public Property CSSClassAlternateSelected() As String
        Get
            ' Unlike the other classes, this one is never taken from the parent.
            Return _CSSClassAlternateSelected
        End Get
        Set(ByVal Value As String)
            _CSSClassAlternateSelected = Value
        End Set
    End Property

    Friend _Selected As Boolean
    Public ReadOnly Property Selected() As Boolean
        Get
            Return _Selected
        End Get
    End Property

    Private _Page As String
    ''' <summary>
    ''' Returns the element's own page, else the parent's effective page. An element with neither a
    ''' page nor a parent returns Nothing.
    ''' </summary>
    Public Property Page() As String
        Get
            If _Page = "" Then
                If Not _Parent Is Nothing Then
                    Return _Parent.Page
                End If
            Else
                Return _Page
            End If
        End Get
        Set(ByVal Value As String)
            _Page = Value
        End Set
    End Property

    ''' <summary>
    ''' Parent node used for every inherited setting; Nothing ends the inheritance chain.
    ''' </summary>
    Friend _Parent As clsTreeNode

End Class
