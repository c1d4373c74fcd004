' Represents a leaf entry of the folder tree. It renders as one HTML row and writes one row into a
' DataTable. The inherited tree operations (search, selection, move, copy) check only the item
' itself, because a leaf has no children to recurse into. The containing clsTreeNode walks its
' child list and calls these methods on each child. The parent node also passes in the sibling
' position and the indentation prefix, so it controls how the row is drawn.
Imports nornetia.Hilfsklassen.clsConverter
Public Class clsTreeItem
    Inherits clsTreeElement

#Region " Properties "
    ''' <summary>
    ''' Longest label shown as link text. TextAbschneiden shortens longer labels, and the full label
    ''' stays in the title attribute.
    ''' </summary>
    Private _maxTextLaenge As Integer = 75
    Public Property maxTextLaenge() As Integer
        Get
            Return _maxTextLaenge
        End Get
        Set(ByVal value As Integer)
            _maxTextLaenge = value
        End Set
    End Property

#End Region

#Region " Konstruktoren & Destruktoren "
    Public Sub New(ByVal aOSID As Integer)
        MyBase.New()
        OSID = aOSID
    End Sub
#End Region

#Region " MustOverride Methoden "

#Region "Methoden zur Verwaltung"
    ' Ändert den Flag HasChanged aller TreeElemente auf False.
    Public Overrides Sub resetChangedStatus()
        hasChanged = False
    End Sub

#Region "Tree.Find / Tree.GetSelectedElement"
    ' Sucht rekursiv in allen Kindelementen nach einem Element für das die Identifikation stimmt und gibt das Element
    ' (wenn vorhanden) zurück. Wird nur bei kleineren Operationen (select, highlight,...) im Baum verwendet.
    Public Overrides Function GetElement(ByVal aOSID As Integer) As clsTreeElement
        ' Matches only on itself. When the OSID differs, the function ends without Return and
        ' yields Nothing, which lets the calling node continue with its other children.
        If OSID = aOSID Then Return Me
    End Function

    Public Overrides Function GetElement(ByVal ID As Integer, ByVal aVaterOSID As Integer) As clsTreeElement
        ' Both the object ID and the parent's OSID must match; otherwise Nothing is returned.
        If ObjektID = ID And VaterOSID = aVaterOSID Then Return Me
    End Function

    Public Overrides Function GetElement(ByVal aBezeichnung As String, ByVal aVaterOSID As Integer) As clsTreeElement
        If Bezeichnung = aBezeichnung And VaterOSID = aVaterOSID Then Return Me
    End Function

    Public Overrides Function GetSelectedElement() As clsTreeElement
        If Selected = True Then Return Me
        Return CType(Nothing, clsTreeElement)
    End Function
#End Region

#Region "Selektion"
    ' Selektiert / Deselektiert das Element mit der OSID und alle Kindelemente.
    Public Overrides Sub SelectElement(ByVal aOSID As Integer)
        ' Non-matching items are cleared, so a call passed down from the root leaves only elements
        ' with that OSID selected.
        If OSID = aOSID Then
            _Selected = True
        Else
            _Selected = False
        End If
    End Sub
#End Region

#Region "Verschieben / Duplizieren"
    ' Verschieben
    Public Overrides Function MoveElement(ByVal aOSID As Integer, ByRef newParent As clsTreeNode) As Boolean
        ' Detaches from the current parent, then AddNode on the new parent resets _Parent and
        ' VaterOSID. This requires _Parent to be set, which AddNode does when the item is added.
        If OSID = aOSID Then
            _Parent.DeleteNode(OSID)
            newParent.AddNode(Me)
            Return True
        End If
        Return False
    End Function

    ' Kopieren
    Public Overrides Function CopyElement(ByVal aOSID As Integer, ByVal OrdnerVerwaltung As clsOrdnerstruktur) As clsTreeElement
        If OSID = aOSID Then
            ' The copy gets a fresh OSID and keeps label, type and object ID. Selection is not
            ' carried over, and the copy has no parent until the caller adds it.
            Dim NewNode As New clsTreeItem(OrdnerVerwaltung.getNewOSID)
            NewNode.Bezeichnung = Bezeichnung
            NewNode.Typ = Typ
            NewNode.ObjektID = ObjektID

            Return NewNode
        End If
        Return CType(Nothing, clsTreeElement)
    End Function
#End Region
#End Region

#Region "HTML Darstellung"
    ' Liefert das Element als HTML zurück. Wird nur bei kleineren Operationen verwendet wenn das Element neu aufgebaut
    ' werden muß.
    Public Overrides Function printHTML() As String
        ' Renders as the only child (index 1 of 1, no prefix), which picks the end connector.
        Return printHTML(1, 1, "")
    End Function

    Public Overrides Function printHTML(ByVal index As Integer, ByVal count As Integer, ByVal prevImages As String) As String
        Dim HTML As String = "<div class=""" & CSSClassRow & """>"
        HTML &= prevImages
        HTML &= getConnector(index, count)
        ' The icon link selects the item by OSID, while the label link below goes to the linked
        ' object by ObjektID and Typ.
        HTML &= "<a href=""" & Page & "?CMDSelectElement=" & OSID.ToString & """"
        HTML &= " target=""_self"">"

        HTML &= getObjectImage()
        HTML &= "</a>"


        HTML &= "&nbsp;<a href=""" & Page & "?CMDGoToElement=" & ObjektID.ToString & "&Typ=" & Typ & """"
        If Selected Then
            HTML &= " class=""" & CSSClassSelectedElement & """"
        End If
        HTML &= " title=""" & strToHTML(Bezeichnung) & """ "
        HTML &= " target=""_self"">"
        HTML &= strToHTML(TextAbschneiden(Bezeichnung))
        HTML &= "</a>"

        HTML &= "</div>"

        Return HTML
    End Function
#End Region

#Region "Image Methoden"
    Public Overrides Function getObjectImage() As String
        ' Typ is trimmed before matching, and any unknown code falls back to imgItem.
        Select Case Trim(Typ)
            Case "Fi" : Return imgFirma
            Case "A" : Return imgAnforderung
            Case "K" : Return imgKlient
            Case "F" : Return imgFaehigkeit
            Case "V" : Return imgVergleich
            Case Else
                Return imgItem
        End Select
    End Function
#End Region

#Region " Interne Hilfsfunktionen "
    Private Function TextAbschneiden(ByVal Text As String) As String
        ' Example with the default 75: an 80-character label becomes its first 72 characters plus
        ' three dots, 75 in total. A label of exactly 75 is kept.
        If Text.Length <= _maxTextLaenge Then Return Text
        Return Left(Text, _maxTextLaenge - 3) & "..."
    End Function

    ' Liefert das Baum Verbindungs-Element (Ecke, Kreuzung,T, I, ...)
    Private Function getConnector(ByVal kindex As Integer, ByVal kcount As Integer) As String
        ' The last sibling (index equal to count) gets imgCon, and every earlier one gets imgConT.
        If kindex = kcount Then
            Return imgCon
        End If
        Return imgConT
    End Function
#End Region

#Region " Datenbank Interaktion "
    Public Overrides Sub FillDataTable(ByRef aDataTable As System.Data.DataTable)
        Dim DataRow As Data.DataRow = aDataTable.NewRow
        DataRow("OSID") = OSID
        DataRow("Bezeichnung") = Bezeichnung
        DataRow("Typ") = Typ
        DataRow("VaterOSID") = VaterOSID
        DataRow("ObjektID") = ObjektID
        ' Items have no expand state, so Status is always 0. Unlike nodes, the full label is
        ' stored.
        DataRow("Status") = 0

        aDataTable.Rows.Add(DataRow)
    End Sub

#End Region

#End Region

End Class
