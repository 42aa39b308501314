Imports JALREFEN.Enumerations
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The device state read through Gerätedaten > "Gerätestatus lesen" shows on the node in the
''' project window's tree.
''' </summary>
<Collection("Frame")>
Public Class DeviceStateJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        ' Every test here works in the project window, so construction blocks until the frame
        ' shows it.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    <Fact>
    Public Sub TheDeviceStateReadShowsOnTheNodeInTheProjectTree()
        m_Frame.NewPlant()
        SelectInProjectTree(m_Frame, "FT101")
        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "&Verbindung aufbauen"))
        ' Reading the state needs a connection, so the test waits until the selected node reports
        ' connected-online before the next menu click.
        m_Frame.WaitFor(Function() modGlobalVariables.SOLRIREL.SelectedProjectNode.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE)

        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Gerätestatus lesen"))

        ' the device object of the tests reports MAINTENANCE_REQUIRED
        Dim state As QuaneVelEnumProjectNodeDiagnosisState = QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED
        ' A Func rather than a stored node: each call looks the node up again, so a rebuilt tree
        ' still yields the current FT101 node.
        Dim ft101 As Func(Of TreeNode) = Function() TreeNodeOf(clsFrameFixture.FindControl(Of TreeView)(CType(m_Frame.Window(clsFrameFixture.CPROJECTWINDOW), Control)), "FT101")
        ' Polls until the node's ImageKey equals the state's enum name; the tree is read on the
        ' GUI thread.
        m_Frame.WaitFor(Function() m_Frame.OnGui(Function() ft101().ImageKey) = state.ToString)
        ' The tool tip must carry DiagnosisInfo's text for the same state.
        Assert.Equal(DiagnosisInfo.GetText(state), m_Frame.OnGui(Function() ft101().ToolTipText))
    End Sub

End Class
