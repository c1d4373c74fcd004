' Keeps a bounded history of visited pages so that a page can send the user back to the page
' before it. clsAbbruchItem turns the current request into a relative path plus an optional query
' string. clsAbbruchStack pushes these items, skips one that repeats the top entry and drops the
' oldest entry when full. kannAbbrechen and seiteAbbrechen look past an entry for the current page
' before redirecting.
Option Explicit On 

Namespace Hilfsklassen
Public Class clsAbbruchItem

    Private _RelPfad As String
    Private Params As String = ""

    Public Property RelPfad() As String
        Get
            Return _RelPfad
        End Get
        Set(ByVal Value As String)
            _RelPfad = Value
        End Set
    End Property


    Public ReadOnly Property AbbruchPfad() As String
        Get
            Dim s As String = _RelPfad
            If Params <> "" Then s &= "?" & Params
            Return s
        End Get
    End Property


    Public Sub New(ByVal S As System.Web.UI.Page, ByVal MitParams As Boolean)
        Dim pfad As String
        Dim a() As String
        Dim len As Integer

        ' SCRIPT_NAME "/app/dir/page.aspx" splits into "", "app", "dir" and "page.aspx", which
        ' gives "../dir/page.aspx": the parent folder and the file.
        pfad = S.Request.ServerVariables("SCRIPT_NAME")
        a = pfad.Split(New Char() {"/"c})
        len = a.GetUpperBound(0)
        _RelPfad = "../" & a(len - 1)
        Dim local As String
        local = a(len)
        a = local.Split(New Char() {"?"c})
        len = a.GetUpperBound(0)
        _RelPfad &= "/" & a(0)

        If MitParams Then Params = S.Request.ServerVariables("QUERY_STRING")
    End Sub


    Public Function Equal(ByVal AbbruchItem As clsAbbruchItem) As Boolean
        Dim r As Boolean = _RelPfad = AbbruchItem.RelPfad
        ' Query strings are compared only when the argument has one, so an argument without params
        ' matches any entry with the same path.
        If AbbruchItem.Params <> "" And r Then
            r = Params = AbbruchItem.Params
        End If
        Return r
    End Function

End Class


Public Class clsAbbruchStack

    Private myStack As ArrayList

    Public Sub New(ByVal aCapacity As Integer)
        If aCapacity < 1 Then aCapacity = 10
        myStack = New ArrayList(aCapacity)
    End Sub


    Private Function peek() As clsAbbruchItem
        Dim r As clsAbbruchItem = Nothing
        If myStack.Count > 0 Then r = myStack(myStack.Count - 1)
        Return r
    End Function


    Public Function pop() As clsAbbruchItem
        Dim r As clsAbbruchItem = Nothing
        If myStack.Count > 0 Then
            r = myStack(myStack.Count - 1)
            myStack.Remove(r)
        End If
        Return r
    End Function


    Public Sub push(ByVal S As System.Web.UI.Page)
        push(S, False)
    End Sub


    Public Sub push(ByVal S As System.Web.UI.Page, _
        ByVal MitParams As Boolean)
        Dim n As New clsAbbruchItem(S, MitParams)
        If myStack.Count > 0 AndAlso peek.Equal(n) Then Exit Sub
        ' When the stack is full, the oldest entry is dropped and Capacity is reset, so the bound
        ' stays at the initial size.
        If myStack.Count = myStack.Capacity Then
            myStack.RemoveAt(0)
            myStack.Capacity = myStack.Count + 1
        End If
        myStack.Add(n)
    End Sub


    Public Function seiteAbbrechen(ByVal S As System.Web.UI.Page) As Boolean
        If kannAbbrechen(S) Then
            Dim n As clsAbbruchItem = pop()
            ' If the top entry is the current page, pop once more; kannAbbrechen guarantees that a
            ' second entry exists in that case.
            If n.Equal(New clsAbbruchItem(S, False)) Then n = pop()
            S.Response.Clear()
            S.Response.Redirect(n.AbbruchPfad)
            Return True
        End If
        Return False
    End Function


    Public Function kannAbbrechen(ByVal S As System.Web.UI.Page) As Boolean
        If myStack.Count < 1 Then Return False
        Return Not peek.Equal(New clsAbbruchItem(S, False)) OrElse _
            myStack.Count > 1
    End Function


    Public Sub clear()
        myStack.Clear()
    End Sub

End Class
End Namespace
