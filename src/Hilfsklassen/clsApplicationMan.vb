' Wraps the application state to share two application-wide values across all sessions: a
' DataTable called Sessions and the DoppelteAnmeldung flag, which is kept under the key
' SessionVerwaltung. Each getter stores a default on first read, so later reads see the same
' object or value.
Imports System.Web

Namespace Hilfsklassen

    Public Class clsApplicationMan

        Public _Application As HttpApplicationState
        Protected Property Application() As System.Web.HttpApplicationState
            Get
                Return _Application
            End Get
            Set(ByVal Value As System.Web.HttpApplicationState)
                _Application = Value
            End Set
        End Property


        Public ReadOnly Property Sessions() As DataTable
            Get
                If IsNothing(Application("Sessions")) Then Application("Sessions") = New DataTable
                Return Application("Sessions")
            End Get
        End Property

        Public Property DoppelteAnmeldung() As Boolean
            Get
                ' Before any set, reads store and return False.
                If IsNothing(Application("SessionVerwaltung")) Then Application("SessionVerwaltung") = False
                Return Application("SessionVerwaltung")
            End Get
            Set(ByVal Value As Boolean)
                Application("SessionVerwaltung") = Value
            End Set
        End Property

        Public Sub New(ByVal aApplication As HttpApplicationState)
            Application = aApplication
        End Sub
    End Class

End Namespace
