' Part of the browser engine stand-in (see WebBrowser.vb). Visual Basic cannot declare an event whose
' delegate returns a value, and IWebBrowser has one (CreateNewWindow), so no Visual Basic class can
' implement it. The engine and its DOM are therefore plain classes that the Mono.WebBrowser
' interfaces reach through a transparent proxy: a call goes to the target's public member of the same
' name and parameter types, add_/remove_ of an event combine the handler into the target's field of
' that name, and a member the target does not have does nothing and returns Nothing, 0 or False.
Friend Module Forwarding
    ''' <summary>
    ''' The target as any Mono.WebBrowser interface the caller casts it to.
    ''' </summary>
    Friend Function Expose(oTarget As Object) As Object
        If oTarget Is Nothing Then Return Nothing
        Return New Forwarder(oTarget, GetType(MarshalByRefObject)).GetTransparentProxy()
    End Function
End Module

''' <summary>
''' Makes the New that Mono.WebBrowser's Manager runs return a new Engine behind a proxy.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Friend Class ForwardedAttribute
    Inherits ProxyAttribute

    Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
        Return CType(New Forwarder(New Engine, serverType).GetTransparentProxy(), MarshalByRefObject)
    End Function
End Class

Friend Class Forwarder
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private ReadOnly moTarget As Object

    Public Sub New(oTarget As Object, oProxiedType As Type)
        MyBase.New(oProxiedType)
        moTarget = oTarget
    End Sub

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return True
    End Function

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        If TypeOf msg Is IConstructionCallMessage Then
            Return EnterpriseServicesHelper.CreateConstructionReturnMessage(CType(msg, IConstructionCallMessage), CType(GetTransparentProxy(), MarshalByRefObject))
        End If
        Dim oCall As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim oMethod As MethodInfo = CType(oCall.MethodBase, MethodInfo)
        Dim sName As String = oMethod.Name
        Dim oResult As Object = Nothing
        If oMethod.ReturnType.IsValueType AndAlso oMethod.ReturnType IsNot GetType(Void) Then oResult = Activator.CreateInstance(oMethod.ReturnType)
        Dim oMember As MethodInfo = moTarget.GetType().GetMethod(sName, oMethod.GetParameters().Select(Function(p) p.ParameterType).ToArray())
        Dim oEvent As FieldInfo = moTarget.GetType().GetField(sName.Substring(sName.IndexOf("_") + 1))
        Try
            If oMember IsNot Nothing Then
                oResult = oMember.Invoke(moTarget, oCall.Args)
            ElseIf oEvent IsNot Nothing AndAlso sName.StartsWith("add_") Then
                oEvent.SetValue(moTarget, [Delegate].Combine(CType(oEvent.GetValue(moTarget), [Delegate]), CType(oCall.Args(0), [Delegate])))
            ElseIf oEvent IsNot Nothing AndAlso sName.StartsWith("remove_") Then
                oEvent.SetValue(moTarget, [Delegate].Remove(CType(oEvent.GetValue(moTarget), [Delegate]), CType(oCall.Args(0), [Delegate])))
            End If
        Catch ex As TargetInvocationException
            Return New ReturnMessage(ex.InnerException, oCall)
        End Try
        Return New ReturnMessage(oResult, Nothing, 0, oCall.LogicalCallContext, oCall)
    End Function
End Class
