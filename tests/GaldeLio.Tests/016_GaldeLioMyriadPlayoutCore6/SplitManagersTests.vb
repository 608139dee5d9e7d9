Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports Xunit

''' <summary>
''' The process-wide registry of split managers, keyed by their external reference. (The managers
''' themselves hold a metrics watcher, which needs WPF, so the test registers a manager that only
''' answers its reference.)
''' </summary>
Public Class SplitManagersTests

    ''' <summary>
    ''' A split manager that answers its external reference and refuses every other member.
    ''' </summary>
    Private Class ReferenceOnlySplitManager
        Inherits RealProxy

        Private ReadOnly _Reference As String

        Private Sub New(reference As String)
            MyBase.New(GetType(ISplitManager))
            _Reference = reference
        End Sub

        Public Shared Function Create(reference As String) As ISplitManager
            Return DirectCast(New ReferenceOnlySplitManager(reference).GetTransparentProxy(), ISplitManager)
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim methodCall = DirectCast(msg, IMethodCallMessage)
            If methodCall.MethodName = "get_ExternalReference" Then Return New ReturnMessage(_Reference, Nothing, 0, methodCall.LogicalCallContext, methodCall)
            Return New ReturnMessage(New NotSupportedException(methodCall.MethodName), methodCall)
        End Function
    End Class

    <Fact>
    Public Sub Managers_AreRegisteredOncePerReference_FoundAndRemoved()
        Dim reference As String = "split-" & Guid.NewGuid.ToString("N")
        Dim manager = ReferenceOnlySplitManager.Create(reference)
        Try
            Assert.True(SplitManagers.AddManager(manager))
            ' The first manager registered under a reference stays.
            Assert.False(SplitManagers.AddManager(ReferenceOnlySplitManager.Create(reference)))

            Assert.Same(manager, SplitManagers.GetManager(reference))
            ' An existing manager is handed back without the database being asked.
            Assert.Same(manager, SplitManagers.GetOrCreateManager(Nothing, reference, 5))
            Dim all = SplitManagers.GetAllSplitManagers()
            Assert.Equal(1, all.Where(Function(m) m Is manager).Count)
            all.Clear()
            Assert.Same(manager, SplitManagers.GetManager(reference))

            Assert.True(SplitManagers.RemoveManager(reference))
            Assert.Null(SplitManagers.GetManager(reference))
            Assert.False(SplitManagers.RemoveManager(reference))
        Finally
            SplitManagers.RemoveManager(reference)
        End Try
    End Sub

    <Fact>
    Public Sub NothingIsRegistered_WithoutAManagerOrStationSettings()
        Dim reference As String = "split-" & Guid.NewGuid.ToString("N")
        Assert.False(SplitManagers.AddManager(Nothing))
        Assert.Null(SplitManagers.GetOrCreateManager(Nothing, reference, 5))
        Assert.Null(SplitManagers.GetManager(reference))
    End Sub

End Class
