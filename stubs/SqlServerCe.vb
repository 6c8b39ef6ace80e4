' Stand-in for SQL Server Compact 3.5's ADO.NET provider, as LINQ to SQL and the host use it:
' a proxy hands every call of a connection, command or reader on to SQLite (Mono.Data.Sqlite).
Imports System.Data.Common
Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions

Namespace System.Data.SqlServerCe
    Public NotInheritable Class SqlCeProviderFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New SqlCeProviderFactory

        Public Overrides Function CreateConnection() As DbConnection
            Return CType(New SqlCeProxy(DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection(), GetType(SqlCeConnection)).GetTransparentProxy(), DbConnection)
        End Function
    End Class

    ''' <summary>
    ''' This is abstract here, only a type for the proxy to pose as, so unlike the SQL Server
    ''' Compact class it cannot be created with New.
    ''' </summary>
    Public MustInherit Class SqlCeConnection
        Inherits DbConnection
    End Class

    Public MustInherit Class SqlCeDataReader
        Inherits DbDataReader
    End Class

    Friend Class SqlCeProxy
        Inherits RealProxy

        Private ReadOnly target As Object

        Public Sub New(ByVal target As Object, ByVal type As Type)
            MyBase.New(type)
            Me.target = target
        End Sub

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim call_ As IMethodCallMessage = CType(msg, IMethodCallMessage)
            Dim args As Object() = call_.Args
            If call_.MethodName = "set_CommandText" Then
                ' SQLite has no TOP: SELECT TOP (n) … becomes SELECT … LIMIT n.
                args(0) = Regex.Replace(CStr(args(0)), "^SELECT TOP \((\d+)\) (.*)$", "SELECT $2 LIMIT $1", RegexOptions.Singleline)
            End If
            Try
                Dim result As Object = call_.MethodBase.Invoke(target, args)
                If TypeOf result Is DbDataReader Then
                    result = New SqlCeProxy(result, GetType(SqlCeDataReader)).GetTransparentProxy()
                ElseIf TypeOf result Is DbCommand Then
                    result = New SqlCeProxy(result, GetType(DbCommand)).GetTransparentProxy()
                End If
                Return New ReturnMessage(result, Nothing, 0, call_.LogicalCallContext, call_)
            Catch ex As TargetInvocationException
                ' Errors reach callers as SQLite's own exceptions, not as SqlCeException.
                Return New ReturnMessage(ex.InnerException, call_)
            End Try
        End Function
    End Class
End Namespace
