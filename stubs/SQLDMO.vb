' Stand-in for SQL-DMO, SQL Server's COM management library, and the server behind it, which
' can't be had here: nothing runs the T-SQL. It writes each connection and each command to
' standard output, so a run shows what reached the server.
Namespace SQLDMO

    Public Enum SQLDMO_EXEC_TYPE
        SQLDMOExec_ContinueOnError
    End Enum

    Public Class SQLServer
        Public ReadOnly Property Databases As New Databases

        Public Sub Connect(ByVal ServerName As String, ByVal Login As String, ByVal Password As String)
            Console.WriteLine("SQLDMO: connect to server {0} as {1}", ServerName, Login)
        End Sub
    End Class

    Public Class Databases
        Public Function Item(ByVal Name As String) As Database
            Return New Database(Name)
        End Function
    End Class

    Public Class Database
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal sName As String)
            Name = sName
        End Sub

        Public Sub ExecuteImmediate(ByVal Command As String, ByVal ExecutionType As SQLDMO_EXEC_TYPE)
            Console.WriteLine("SQLDMO: on database {0}: {1}", Name, Command)
        End Sub
    End Class

End Namespace
