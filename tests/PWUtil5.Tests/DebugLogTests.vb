Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces

''' <summary>
''' With debugging on, PWDebug hands its messages to the kernel's log with the log type of the
''' message kind.
''' </summary>
Public Class DebugLogTests

    <Fact>
    Public Sub MessagesReachTheKernelLogWithTheLogTypeOfTheirKind()
        Dim log As New InterfaceFake(GetType(IQuaneVelLog))
        Dim errors As New InterfaceFake(GetType(IQuaneVelErrorHandler))
        Dim kernel As New InterfaceFake(GetType(IQuaneVelKernel))
        kernel.Returns("Log", log.Instance(Of IQuaneVelLog)()) _
              .Returns("ErrorHandler", errors.Instance(Of IQuaneVelErrorHandler)())

        ' PWDebug keeps its kernel and its active state in shared state; messages reach the log
        ' only while debugging is active.
        PWDebug.Initialize(kernel.Instance(Of IQuaneVelKernel)())
        PWDebug.SetDebugActiveState(True)
        Try
            PWDebug.ShowData(PWDebug.PROT_ERROR, "device lost")
            PWDebug.ShowData(PWDebug.PROT_TRACE, "scan step")
            PWDebug.ShowData(PWDebug.PROT_INFO, "device found")
        Finally
            PWDebug.SetDebugActiveState(False)
            PWDebug.Terminate()
        End Try

        ' In each log call, the fourth argument is the log type and the fifth is the text.
        Dim added = log.CallsTo("BeginAdd").Select(Function(a) New With {.Typ = CType(a(3), QuaneVelEnumLogTyp), .Text = CStr(a(4))}).ToList()
        ' EndsWith, because the logged text may carry more before the message itself.
        Assert.Equal(QuaneVelEnumLogTyp.ID_LOG_ERROR, added.Single(Function(a) a.Text.EndsWith("device lost")).Typ)
        Assert.Equal(QuaneVelEnumLogTyp.ID_LOG_TRACE, added.Single(Function(a) a.Text.EndsWith("scan step")).Typ)
        ' Info messages are logged with the debug log type.
        Assert.Equal(QuaneVelEnumLogTyp.ID_LOG_DEBUG, added.Single(Function(a) a.Text.EndsWith("device found")).Typ)
    End Sub

End Class
