Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks

' Stands in for NDde's DdeContext: the one thread a server's callbacks run on, usable as an
' ISynchronizeInvoke (for example as a timer's SynchronizingObject).
Public NotInheritable Class DdeContext
    Implements ISynchronizeInvoke

    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly worker As Thread

    Public Sub New()
        worker = New Thread(Sub()
                                For Each a As Action In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        worker.IsBackground = True
        worker.Name = "DdeContext"
        worker.Start()
    End Sub

    Public ReadOnly Property InvokeRequired As Boolean Implements ISynchronizeInvoke.InvokeRequired
        Get
            Return Thread.CurrentThread IsNot worker
        End Get
    End Property

    Public Function BeginInvoke(ByVal method As [Delegate], ByVal args() As Object) As IAsyncResult Implements ISynchronizeInvoke.BeginInvoke
        Dim done As New TaskCompletionSource(Of Object)
        work.Add(Sub()
                     Try
                         done.SetResult(method.DynamicInvoke(args))
                     Catch ex As TargetInvocationException
                         done.SetException(ex.InnerException)
                     Catch ex As Exception
                         done.SetException(ex)
                     End Try
                 End Sub)
        Return done.Task
    End Function

    Public Function EndInvoke(ByVal result As IAsyncResult) As Object Implements ISynchronizeInvoke.EndInvoke
        Try
            Return DirectCast(result, Task(Of Object)).Result
        Catch ex As AggregateException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Invoke(ByVal method As [Delegate], ByVal args() As Object) As Object Implements ISynchronizeInvoke.Invoke
        If InvokeRequired Then Return EndInvoke(BeginInvoke(method, args))
        Try
            Return method.DynamicInvoke(args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function
End Class
