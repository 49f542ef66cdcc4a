Imports System.Reflection

''' <summary>
''' Calls a method of a form or control by name on the thread that owns it, so worker threads can
''' reach the forms. A target that is Nothing or disposed is skipped, and so is every target of a
''' thread being aborted (the host closing): no form answers it any more.
''' </summary>
Public Class clsSafeInvokeHandler
    Private Delegate Function Caller(ByVal Target As Control, ByVal MethodName As String, ByVal Args() As Object) As Object

    Public Shared Function Invoke(ByVal Target As Control, ByVal MethodName As String, ByVal ParamArray Args() As Object) As Object
        If Target Is Nothing OrElse Target.IsDisposed OrElse (Threading.Thread.CurrentThread.ThreadState And Threading.ThreadState.AbortRequested) <> 0 Then Return Nothing
        If Target.InvokeRequired Then Return Target.Invoke(New Caller(AddressOf CallMethod), Target, MethodName, Args)
        Return CallMethod(Target, MethodName, Args)
    End Function

    Private Shared Function CallMethod(ByVal Target As Control, ByVal MethodName As String, ByVal Args() As Object) As Object
        Return Target.GetType.InvokeMember(MethodName, BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Target, Args)
    End Function
End Class
