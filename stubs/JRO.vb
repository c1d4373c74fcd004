' Stand-in for the Jet and Replication Objects COM library (msjro.dll), which does not exist off
' Windows. CompactDatabase is written by the Jet stand-in work (see README); until then it throws.
Namespace Global.JRO
    Public Interface JetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
    End Interface

    Public Class JetEngineClass
        Implements JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String) Implements JetEngine.CompactDatabase
            Throw New NotImplementedException()
        End Sub
    End Class
End Namespace
