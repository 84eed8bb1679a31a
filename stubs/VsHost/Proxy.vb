' Stand-in for Visual Studio: hands out the IDE's automation interfaces. Each call is forwarded by
' its method name (get_X for a property, get_Item for an indexer) to a plain class of this folder.
Public Class Proxy
    Inherits DispatchProxy

    Public Target As Object

    Public Shared Function Wrap(Of T)(target As Object) As T
        Dim result As T = DispatchProxy.Create(Of T, Proxy)()
        CType(CObj(result), Proxy).Target = target
        Return result
    End Function

    Public Shared Function Unwrap(handle As Object) As Object
        Return CType(handle, Proxy).Target
    End Function

    Protected Overrides Function Invoke(targetMethod As MethodInfo, args As Object()) As Object
        For Each method In Target.GetType().GetMethods()
            If method.Name = targetMethod.Name AndAlso method.GetParameters().Length = args.Length Then
                Try
                    Return method.Invoke(Target, args)
                Catch ex As TargetInvocationException
                    ' The caller sees the exception the member threw, e.g. an ArgumentException.
                    Throw ex.InnerException
                End Try
            End If
        Next
        Throw New NotImplementedException(Target.GetType().Name & "." & targetMethod.Name)
    End Function
End Class
