Imports QuaneVel
<Collection("Frame")>
Public Class DebugTests
    Private ReadOnly m_Frame As clsFrameFixture
    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
    End Sub
    <Fact>
    Public Sub Dump()
        Dim errs As String = String.Join(vbLf & "----" & vbLf, modGlobalVariables.SOLRIRELError.Collection.Select(Function(e) e.Description).ToArray)
        Dim msgs As String = String.Join(vbLf, m_Frame.Messages)
        Threading.Thread.Sleep(3000)
        msgs &= vbLf & "WINDOWS: " & String.Join(";", m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.Select(Function(w) w.GetType.Name & "=" & w.UiTypInfo).ToArray))
        msgs &= vbLf & "PATH: " & modGlobalVariables.PWPOUiKernel.SystemInformation.CommonAppSettingsPath
        Dim sw = Stopwatch.StartNew
        m_Frame.Stop()
        msgs &= vbLf & "STOP ms: " & sw.ElapsedMilliseconds
        Assert.True(False, "ERRORS:" & vbLf & errs & vbLf & "MESSAGES:" & vbLf & msgs)
    End Sub
End Class
