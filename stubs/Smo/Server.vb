' Plain stand-in for SQL Server Management Objects (assembly Microsoft.SqlServer.Smo). The served
' package does not run under Mono, so this holds only what SQLJobClass touches: a Server made from
' a name, and its JobServer. It connects to nothing; SQLJobClass starts and checks jobs through
' System.Data.SqlClient.
Namespace Microsoft.SqlServer.Management.Smo

    Public Class Server

        Private ReadOnly _JobServer As Agent.JobServer

        Public Sub New(ByVal name As String)
            _JobServer = New Agent.JobServer()
        End Sub

        Public ReadOnly Property JobServer() As Agent.JobServer
            Get
                Return _JobServer
            End Get
        End Property

    End Class

    Namespace Agent

        Public Class JobServer
        End Class

    End Namespace

End Namespace
