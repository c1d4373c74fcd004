' Represents a folder of the tree, holding an ordered list of child nodes and items. Every tree
' operation is forwarded down that list depth-first, and searches return the first hit. AddNode
' links each child to its parent by setting _Parent and VaterOSID, which MoveElement and OpenTree
' use to walk upward. The expand state decides whether printHTML renders the children and which
' open or close link getConnector emits. Those links, like the select links, send CMDOpenTree,
' CMDCloseTree or CMDSelectElement back to the page, and FillDataTable writes the subtree
' parent-first.
Imports System.Web.UI.WebControls
Imports nornetia.Hilfsklassen.clsConverter
Public Class clsTreeNode
    Inherits clsTreeElement

#Region " Properties "

#Region " Projektdaten "
    ''' <summary>
    ''' Marks the top node. A root node starts expanded, draws no connector, gives its children no
    ''' prefix, wraps the output in an outer div and ends the upward climb in OpenTree.
    ''' </summary>
    Private Root As Boolean = False
    Friend _Expanded As Boolean = False

    Public ReadOnly Property Expanded() As Boolean
        Get
            Return _Expanded
        End Get
    End Property
#End Region

#Region " Pointers "
    ''' <summary>
    ''' Created on the first AddNode. Nothing means the node never had children, which getConnector
    ''' and CloseTree treat differently from an empty list.
    ''' </summary>
    Private _Nodes As System.Collections.ArrayList
    Public ReadOnly Property Nodes() As System.Collections.ArrayList
        Get
            Return _Nodes
        End Get
    End Property
#End Region

#End Region

#Region " Konstruktoren & Destruktoren "
    ' Neues Node mit gegebener ID als Top Node anlegen
    Public Sub New(ByVal aOSID As Integer)
        MyBase.New()
        OSID = aOSID
    End Sub

    Public Sub New(ByVal aOSID As Integer, ByVal isRoot As Boolean)
        MyBase.New()
        OSID = aOSID
        _Expanded = isRoot
        Root = isRoot
    End Sub
#End Region

#Region " MustOverride Methoden "

#Region "Methoden zur Verwaltung"
    ' Sortiert den Baum
    Public Sub Sort()
        If IsNothing(Nodes) Then Exit Sub
        ' ArrayList.Sort without a comparer uses the elements' IComparable ordering. Each sub-node
        ' then sorts its own list, so every level is sorted separately.
        Nodes.Sort()
        Dim TreeElement As Object
        For Each TreeElement In Nodes
            If TypeOf (TreeElement) Is clsTreeNode Then CType(TreeElement, clsTreeNode).Sort()
        Next
    End Sub

    ' Ändert den Flag HasChanged aller TreeElemente auf False.
    Public Overrides Sub resetChangedStatus()
        hasChanged = False
        Dim Item As clsTreeElement
        If Not _Nodes Is Nothing Then
            For Each Item In _Nodes
                Item.resetChangedStatus()
            Next
        End If
    End Sub

#Region "Tree.Find / Tree.GetSelectedElement"
    ' Sucht rekursiv in allen Kindelementen nach einem Element für das die Identifikation stimmt und gibt das Element
    ' (wenn vorhanden) zurück. Wird nur bei kleineren Operationen (select, highlight,...) im Baum verwendet.
    Public Overrides Function GetElement(ByVal id As Integer, ByVal aVaterOSID As Integer) As clsTreeElement
        ' Checks itself first, then each child in list order, and returns the first non-Nothing
        ' result. With no match the function ends without Return and yields Nothing.
        If ObjektID = id And VaterOSID = aVaterOSID Then Return Me
        If Not _Nodes Is Nothing Then
            Dim objElement As clsTreeElement
            For Each objElement In _Nodes
                Dim res As clsTreeElement = objElement.GetElement(id, aVaterOSID)
                If res IsNot Nothing Then Return res
            Next
        End If
    End Function

    Public Overrides Function GetElement(ByVal aBezeichnung As String, ByVal aVaterOSID As Integer) As clsTreeElement
        If Bezeichnung = aBezeichnung And VaterOSID = aVaterOSID Then Return Me
        If Not _Nodes Is Nothing Then
            Dim objElement As clsTreeElement
            For Each objElement In _Nodes
                Dim res As clsTreeElement = objElement.GetElement(aBezeichnung, aVaterOSID)
                If res IsNot Nothing Then Return res
            Next
        End If
    End Function

    Public Overrides Function GetElement(ByVal aOSID As Integer) As clsTreeElement
        If OSID = aOSID Then Return Me
        If Not _Nodes Is Nothing Then
            Dim objElement As clsTreeElement
            For Each objElement In _Nodes
                Dim res As clsTreeElement = objElement.GetElement(aOSID)
                If res IsNot Nothing Then Return res
            Next
        End If
    End Function

    Public Overrides Function GetSelectedElement() As clsTreeElement
        If Selected = True Then Return Me
        If Not _Nodes Is Nothing Then
            Dim objElement As clsTreeElement
            For Each objElement In _Nodes
                Dim res As clsTreeElement = objElement.GetSelectedElement
                If res IsNot Nothing Then Return res
            Next
        End If
    End Function
#End Region

#Region "Manipulation von Nodes und Items"
    ' Fügt eine Klasse der Liste hinzu
    Public Function AddNode(ByVal Element As clsTreeElement) As Boolean
        ' Children are appended at the end. Setting _Parent and VaterOSID here lets MoveElement
        ' detach the element later and OpenTree climb to the root.
        If _Nodes Is Nothing Then _Nodes = New ArrayList
        Element._Parent = Me
        Element.VaterOSID = OSID
        _Nodes.Add(Element)
    End Function

    ' Löscht aus der Liste
    Public Function DeleteNode(ByVal aOSID As Integer) As Boolean
        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            For Each Item In _Nodes
                ' Direct children are checked before recursing. The removal is followed at once by
                ' Return, so the For Each never continues over the changed list.
                If Item.OSID = aOSID Then
                    _Nodes.RemoveAt(_Nodes.IndexOf(Item))
                    hasChanged = True
                    Return True
                End If
                ' Recursion descends only into children whose runtime type is exactly this node's
                ' type, so items are never searched.
                If Item.GetType Is Me.GetType Then
                    Dim objTreeNode As clsTreeNode = CType(Item, clsTreeNode)
                    If objTreeNode.DeleteNode(aOSID) = True Then Return True
                End If
            Next
        End If
    End Function

    ' Löscht anhand der ObjektID
    Public Sub DeleteObjekt(ByVal ID As Integer)
        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            Dim Gefunden As Boolean = False
            ' Removes every element with this object ID from the subtree, not just the first one.
            For Each Item In _Nodes
                If Item.ObjektID = ID Then
                    _Nodes.RemoveAt(_Nodes.IndexOf(Item))
                    hasChanged = True
                    Gefunden = True
                    ' The list was just modified, so the loop stops here. Sub-nodes after the
                    ' removed element have not been visited yet.
                    Exit For
                End If
                If Item.GetType Is Me.GetType Then
                    Dim objTreeNode As clsTreeNode = CType(Item, clsTreeNode)
                    objTreeNode.DeleteObjekt(ID)
                End If
            Next
            ' After a removal the scan of this level restarts and repeats until a pass finds no
            ' direct match. Example: children A(ID 5), N, B(ID 5) take three passes: remove A,
            ' then descend into N and remove B, then a clean pass.
            If Gefunden Then
                ' Nach Schleife, um unendlich zu vermeiden
                DeleteObjekt(ID)
            End If
        End If
    End Sub

    ' Verschieben
    Public Overrides Function MoveElement(ByVal aOSID As Integer, ByRef newParent As clsTreeNode) As Boolean
        If OSID = aOSID Then
            ' A matching node moves together with its whole subtree, because its child list stays
            ' attached to it.
            _Parent.DeleteNode(OSID)
            newParent.AddNode(Me)
            Return True
        End If
        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            For Each Item In _Nodes
                ' Returns as soon as a child reports the move, before enumeration resumes over a
                ' list that may have just lost that child.
                If Item.MoveElement(aOSID, newParent) = True Then Return True
            Next
        End If
        Return False
    End Function

    ' Kopieren
    Public Overrides Function CopyElement(ByVal aOSID As Integer, ByVal OrdnerVerwaltung As clsOrdnerstruktur) As clsTreeElement
        If OSID = aOSID Then
            ' Deep copy: every element of the subtree gets a new OSID from getNewOSID and keeps
            ' label, type and object ID. The copy is collapsed, unselected and has no parent.
            Dim NewNode As New clsTreeNode(OrdnerVerwaltung.getNewOSID)
            NewNode.Bezeichnung = Bezeichnung
            NewNode.Typ = Typ
            NewNode.ObjektID = ObjektID
            If Not _Nodes Is Nothing Then
                ' Kinder hinzufügen
                Dim KindElement As clsTreeElement
                For Each KindElement In _Nodes
                    ' Each child is copied by its own OSID so it matches at once. AddNode then
                    ' sets the child copy's VaterOSID to the new node's OSID.
                    Dim newItem As clsTreeElement = KindElement.CopyElement(KindElement.OSID, OrdnerVerwaltung)
                    NewNode.AddNode(newItem)
                Next
            End If
            Return NewNode

        Else
            ' Otherwise the target is searched depth-first and the first copy made is returned.
            ' The result is Nothing when no element has that OSID.
            If Not _Nodes Is Nothing Then
                Dim KindElement As clsTreeElement
                For Each KindElement In _Nodes
                    Dim res As clsTreeElement = KindElement.CopyElement(aOSID, OrdnerVerwaltung)
                    If res IsNot Nothing Then Return res
                Next
            End If
        End If
    End Function
#End Region

#Region "Selektion"
    ' Selektiert / Deselektiert das Element mit der OSID und alle Kindelemente.
    Public Overrides Sub SelectElement(ByVal aOSID As Integer)
        ' Every element of the subtree is visited: the match is selected and all others are
        ' cleared, including ancestors and siblings when called from the root.
        If OSID = aOSID Then
            _Selected = True
        Else
            _Selected = False
        End If

        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            For Each Item In _Nodes
                Item.SelectElement(aOSID)
            Next
        End If
    End Sub
#End Region

#End Region

#Region "HTML Darstellung"
    ' Liefert das Element als HTML zurück. Wird nur bei kleineren Operationen verwendet wenn das Element neu aufgebaut
    ' werden muß.
    Public Overrides Function printHTML() As String
        Return printHTML(1, 1, "")
    End Function

    Public Overrides Function printHTML(ByVal index As Integer, ByVal count As Integer, ByVal prevImages As String) As String
        ' index is reused below as the child counter, so this node's own position is kept in ind
        ' and co.
        Dim ind As Integer = index
        Dim co As Integer = count
        Dim HTML As String = "<div class=""" & CSSClassRow & """>"
        ' Named anchor that the open and close links from getConnector jump back to via #OSID.
        HTML &= "<a name=" & OSID.ToString & "></a>"
        HTML &= prevImages
        HTML &= getConnector(index, count)
        HTML &= "<a href=""" & Page & "?CMDSelectElement=" & OSID.ToString & """" & " target=""_self"">"
        HTML &= getObjectImage()
        HTML &= "</a>"

        ' A node's label link selects the node rather than going to an object, and the label is
        ' not shortened.
        If _Selected Then
            HTML &= "&nbsp;<a href=""" & Page & "?CMDSelectElement=" & OSID.ToString & """" & " target=""_self"""
            HTML &= "class=""" & CSSClassSelectedElement & """>"
            HTML &= strToHTML(Bezeichnung)
            HTML &= "</a>"
        Else
            HTML &= "&nbsp;<a href=""" & Page & "?CMDSelectElement=" & OSID.ToString & """" & " target=""_self"">"
            HTML &= strToHTML(Bezeichnung)
            HTML &= "</a>"
        End If

        HTML &= "</div>"

        ' A collapsed node renders only its own row.
        If Expanded = False Then
            Return HTML
        End If

        ' Alle Kindelemente anzeigen
        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            index = 1
            For Each Item In Nodes

                ' Children inherit the prefix: the root passes none, a last sibling adds
                ' imgSpacer, and any other node adds imgLine. Example: a node at position 2 of 3
                ' passes prevImages & imgLine, while at 3 of 3 it passes prevImages & imgSpacer.
                If Root Then
                    HTML &= Item.printHTML(index, _Nodes.Count, "")
                ElseIf ind = co Then
                    HTML &= Item.printHTML(index, _Nodes.Count, prevImages & imgSpacer)
                Else
                    HTML &= Item.printHTML(index, _Nodes.Count, prevImages & imgLine)
                End If

                index += 1
            Next
        End If

        If Root = True Then
            ' Only the root wraps the complete output in one container div with the tree's CSS
            ' class.
            HTML = "<div class=""" & _CSSClass & """>" & HTML & "</div>"
        End If

        Return HTML
    End Function

    ' Liefert das Baum Verbindungs-Element (Ecke, Kreuzung,T, I, ...)
    Private Function getConnector(ByVal kindex As Integer, ByVal kcount As Integer) As String
        Dim Retval As String

        ' The root draws nothing, and a node with no child list draws the plain connector like an
        ' item. A node with a list draws minus when expanded and plus when collapsed, in end form
        ' for the last sibling and T form otherwise.
        If Root Then
            Retval = ""
        ElseIf _Nodes Is Nothing Then
            ' Kindelemente
            If kindex = kcount Then
                Retval = imgCon
            Else
                Retval = imgConT
            End If
        Else
            ' Kindknoten
            If _Expanded Then
                'Offen
                If kindex = kcount Then
                    Retval = imgMinus
                Else
                    Retval = imgMinusT
                End If
            Else
                'geschlossen
                If kindex = kcount Then
                    Retval = imgPlus
                Else
                    Retval = imgPlusT
                End If
            End If
        End If

        ' Any node with a child list, even an empty one, wraps its connector in a toggle link.
        ' Expanded nodes link to CMDCloseTree and collapsed ones to CMDOpenTree, both ending in
        ' #OSID.
        If Not _Nodes Is Nothing Then
            ' Kindknoten
            If _Expanded Then
                'Offen, mit steuerelementen
                Retval = "<a href=""" & Page & "?CMDCloseTree=" & OSID.ToString & "#" & OSID.ToString & """>" & _
                                            Retval & _
                                            "</a>"
            Else
                'geschlossen, mit steuerelementen
                Retval = "<a href=""" & Page & "?CMDOpenTree=" & OSID.ToString & "#" & OSID.ToString & """>" & _
                                     Retval & _
                                     "</a>"
            End If
        End If
        Return Retval
    End Function
#End Region

#Region "Image Methoden"
    Public Overrides Function getObjectImage() As String
        If Expanded Then
            Return imgNodeOpen
        Else
            Return imgNode
        End If
    End Function
#End Region

#Region " Hilfsfunktionen "
    ' Gibt Elemente über Rekursion als Listenelemente zurück
    Public Sub getListElements( _
                    ByVal prevImages As String, _
                    ByRef List As ListItemCollection)
        Dim objElement As clsTreeElement
        ' Lists nodes only and skips items, adding one dash per level. Example: called with an
        ' empty prefix, the root appears as -Root, a child folder as --Child and a grandchild as
        ' ---Sub. Each entry's value is the OSID as text.
        Dim ListItem As New ListItem(prevImages & "-" & Bezeichnung, OSID.ToString)
        List.Add(ListItem)

        If Not Nodes Is Nothing Then
            For Each objElement In _Nodes
                If objElement.GetType Is Me.GetType Then
                    Dim objNode As clsTreeNode = CType(objElement, clsTreeNode)
                    objNode.getListElements(prevImages & "-", List)
                End If
            Next
        End If
    End Sub

    Public Sub CloseTree(ByVal aOSID As Integer)
        Dim objElement As clsTreeElement
        ' Only a node with a child list can be closed. It is collapsed and deselected, and each
        ' sub-node is closed with its own OSID, so the whole branch ends up collapsed.
        If OSID = aOSID And Not _Nodes Is Nothing Then
            ' Schließe die Elemente
            _Expanded = False
            _Selected = False
            hasChanged = True
            For Each objElement In Nodes
                If objElement.GetType Is Me.GetType Then
                    Dim objNode As clsTreeNode = CType(objElement, clsTreeNode)
                    objNode.CloseTree(objElement.OSID)
                End If
            Next
        ElseIf Not _Nodes Is Nothing Then
            For Each objElement In Nodes
                If objElement.GetType Is Me.GetType Then
                    Dim objNode As clsTreeNode = CType(objElement, clsTreeNode)
                    objNode.CloseTree(aOSID)
                End If
            Next
        End If
    End Sub

    Public Sub OpenTree(ByVal aOSID As Integer)
        Dim objElement As clsTreeElement
        ' Opening also expands each ancestor by calling the parent with the parent's own OSID, so
        ' the node becomes visible. The climb stops at the node flagged Root, and every non-root
        ' node on the way needs a _Parent.
        If OSID = aOSID Then
            ' Öffne das Element und seine Vaterelemente
            _Expanded = True
            hasChanged = True
            If Root = False Then
                _Parent.OpenTree(_Parent.OSID)
            End If
        ElseIf Not _Nodes Is Nothing Then
            For Each objElement In _Nodes
                If objElement.GetType Is Me.GetType Then
                    Dim objNode As clsTreeNode = CType(objElement, clsTreeNode)
                    objNode.OpenTree(aOSID)
                End If
            Next
        End If
    End Sub
#End Region

#Region " Datenbank Interaktion "
    Public Overrides Sub FillDataTable(ByRef aDataTable As System.Data.DataTable)
        Dim DataRow As Data.DataRow = aDataTable.NewRow
        DataRow("OSID") = OSID
        ' Only nodes of type O keep their label, cut to 250 characters. Other node types store an
        ' empty label.
        If Typ = "O" Then
            DataRow("Bezeichnung") = Left(Bezeichnung, 250)
        Else
            DataRow("Bezeichnung") = ""
        End If
        DataRow("Typ") = Typ
        DataRow("VaterOSID") = VaterOSID
        DataRow("ObjektID") = ObjektID
        ' Status stores the expand state, 1 for expanded and 0 for collapsed, which the
        ' constructor does not read back.
        If Expanded Then
            DataRow("Status") = 1
        Else
            DataRow("Status") = 0
        End If

        aDataTable.Rows.Add(DataRow)

        ' Children are written after their parent, so the rows follow the tree depth-first.
        If Not _Nodes Is Nothing Then
            Dim Item As clsTreeElement
            For Each Item In _Nodes
                Item.FillDataTable(aDataTable)
            Next
        End If
    End Sub
#End Region

#End Region

End Class
