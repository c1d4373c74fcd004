' Stand-in for the Jet and Replication Objects COM library (msjro.dll), which does not exist off
' Windows. CompactDatabase works on the SQLite files of the OleDb stand-in (stubs/OleDb.vb): it opens
' the source with its password, writes it compacted (VACUUM INTO) to the target file and gives the
' target the password of the target connection string.
Namespace Global.JRO
    Public Interface JetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
    End Interface

    Public Class JetEngineClass
        Implements JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String) Implements JetEngine.CompactDatabase
            Dim Quelle As New System.Data.OleDb.OleDbConnection
            Quelle.ConnectionString = SourceConnection
            Quelle.Open()
            Try
                Quelle.KomprimierenNach(DestConnection)
            Finally
                Quelle.Dispose()
            End Try
        End Sub
    End Class
End Namespace
