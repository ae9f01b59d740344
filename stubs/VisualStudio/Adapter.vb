' Visual Studio stand-in: exposes a plain class as one of the large EnvDTE interfaces. Each call is
' forwarded by name to the plain class, which holds only the members the add-in calls.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

Public Class Adapter
    Inherits RealProxy
    Public ReadOnly Target As Object

    Private Sub New(ByVal type As Type, ByVal target As Object)
        MyBase.New(type)
        Me.Target = target
    End Sub

    Public Shared Function Wrap(Of T)(ByVal target As Object) As T
        Return CType(Wrap(GetType(T), target), T)
    End Function

    ''' <summary>target as the interface type; other types and Nothing pass through.</summary>
    Public Shared Function Wrap(ByVal type As Type, ByVal target As Object) As Object
        If target Is Nothing OrElse Not type.IsInterface OrElse type.IsInstanceOfType(target) Then Return target
        Return New Adapter(type, target).GetTransparentProxy()
    End Function

    ''' <summary>The plain object behind an adapted interface, or the value itself.</summary>
    Public Shared Function Unwrap(ByVal value As Object) As Object
        If value IsNot Nothing AndAlso RemotingServices.IsTransparentProxy(value) Then
            Dim proxy As Adapter = TryCast(RemotingServices.GetRealProxy(value), Adapter)
            If proxy IsNot Nothing Then Return proxy.Target
        End If
        Return value
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim message As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim method As MethodInfo = CType(message.MethodBase, MethodInfo)
        Dim args As Object() = message.Args
        Dim found As MethodInfo = Target.GetType().GetMethods().FirstOrDefault(Function(m) m.Name = method.Name AndAlso m.GetParameters().Length = args.Length)
        ' A get_ or set_ call with no such method reads or writes the field of that name.
        Dim field As FieldInfo = If(found Is Nothing AndAlso method.Name.Length > 4, Target.GetType().GetField(method.Name.Substring(4)), Nothing)
        If field IsNot Nothing AndAlso method.Name.StartsWith("get_") AndAlso args.Length = 0 Then
            Return New ReturnMessage(Wrap(method.ReturnType, field.GetValue(Target)), args, 0, message.LogicalCallContext, message)
        ElseIf field IsNot Nothing AndAlso method.Name.StartsWith("set_") AndAlso args.Length = 1 Then
            field.SetValue(Target, args(0))
            Return New ReturnMessage(Nothing, args, 1, message.LogicalCallContext, message)
        ElseIf found Is Nothing Then
            Return New ReturnMessage(New NotImplementedException(Target.GetType().Name & " does not stand in for " & method.DeclaringType.Name & "." & method.Name), message)
        End If
        Try
            Dim result As Object = found.Invoke(Target, args)
            Return New ReturnMessage(Wrap(method.ReturnType, result), args, args.Length, message.LogicalCallContext, message)
        Catch ex As TargetInvocationException
            Return New ReturnMessage(ex.InnerException, message)
        End Try
    End Function
End Class
