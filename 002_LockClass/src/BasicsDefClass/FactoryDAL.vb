Imports System.Reflection

Namespace BasicsDefClass
    ''' <summary>
    ''' Makes the lock objects by type name and calls their members by name, so that LockDAL can ask
    ''' each lock kind in turn. Written from its callers (BaseBLL, LockDAL); the first commit lacks it.
    ''' </summary>
    Friend NotInheritable Class FactoryDAL
        ''' <summary>an object of the named type of this assembly, made with the given constructor arguments</summary>
        Public Shared Function CreateDAL(Of T As Class)(ByVal typeName As String, ByVal args As Object()) As Object
            Dim type As Type = GetType(FactoryDAL).Assembly.GetType(typeName, True)
            Return Activator.CreateInstance(type, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, args, Nothing)
        End Function

        ''' <summary>
        ''' Calls the member of T (the lock's interface) with that name on obj and gives back its
        ''' result; an error inside the member comes out as the member's own exception.
        ''' </summary>
        Public Shared Function ExecuteFunction(Of T)(ByVal obj As T, ByVal funName As String, ByVal args As Object()) As Object
            Dim method As MethodInfo = GetType(T).GetMethod(funName)
            Try
                Return method.Invoke(obj, args)
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Throw
            End Try
        End Function
    End Class
End Namespace
