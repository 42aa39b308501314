Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

''' <summary>
''' Test double for the frame's interfaces: answers a call from a handler registered under the
''' member's name (property getters as "get_Name"), records every call and returns the type's
''' default for members without a handler; events are accepted and ignored.
''' </summary>
Public Class InterfaceFake
    Inherits RealProxy
    Implements IRemotingTypeInfo

    ''' <summary>
    ''' The first type is the one the proxy stands for; CanCastTo accepts casts to any of the listed
    ''' types.
    ''' </summary>
    Private ReadOnly m_Types As Type()
    ''' <summary>
    ''' Keyed by the exact method name; registering a name again replaces the earlier handler.
    ''' </summary>
    Private ReadOnly m_Handlers As New Dictionary(Of String, Func(Of Object(), Object))
    ''' <summary>
    ''' Every call with its arguments, in order. The list is locked because calls can arrive from
    ''' other threads.
    ''' </summary>
    Public ReadOnly Calls As New List(Of KeyValuePair(Of String, Object()))

    Public Sub New(ParamArray types As Type())
        MyBase.New(types(0))
        m_Types = types
    End Sub

    Public Function [On](name As String, handler As Func(Of Object(), Object)) As InterfaceFake
        m_Handlers(name) = handler
        Return Me
    End Function

    Public Function Returns(name As String, value As Object) As InterfaceFake
        ' The value is captured once, so every read returns the same object.
        Return [On]("get_" & name, Function(args) value)
    End Function

    Public Function Instance(Of T)() As T
        Return CType(GetTransparentProxy(), T)
    End Function

    ''' <summary>
    ''' Returns a copy made under the lock, which later calls leave unchanged.
    ''' </summary>
    Public Function CallsTo(name As String) As List(Of Object())
        SyncLock Calls
            Return Calls.Where(Function(c) c.Key = name).Select(Function(c) c.Value).ToList()
        End SyncLock
    End Function

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim mcall As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim result As Object = Nothing
        Dim handler As Func(Of Object(), Object) = Nothing
        SyncLock Calls
            Calls.Add(New KeyValuePair(Of String, Object())(mcall.MethodName, mcall.Args))
        End SyncLock
        ' A registered handler comes first, even for Equals and GetHashCode.
        If m_Handlers.TryGetValue(mcall.MethodName, handler) Then
            result = handler(mcall.Args)
        ElseIf mcall.MethodName = "Equals" Then
            ' Equality is identity of the proxy, so a fake put into a list or dictionary is found
            ' again.
            result = Object.ReferenceEquals(GetTransparentProxy(), mcall.Args(0))
        ElseIf mcall.MethodName = "GetHashCode" Then
            result = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Me)
        Else
            Dim rt As Type = CType(mcall.MethodBase, MethodInfo).ReturnType
            ' Value types get their default (False, 0, the first enum value of 0); reference types
            ' and Sub calls, including event add_ and remove_, get Nothing.
            If rt.IsValueType AndAlso rt IsNot GetType(Void) Then result = Activator.CreateInstance(rt)
        End If
        Return New ReturnMessage(result, Nothing, 0, mcall.LogicalCallContext, mcall)
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        ' A cast works when the requested type is assignable from any listed type, e.g.
        ' IQuaneVelAction on the kernel fake.
        Return m_Types.Any(Function(t) fromType.IsAssignableFrom(t))
    End Function

End Class
