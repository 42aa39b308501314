Imports System.Collections.ObjectModel
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil.Catalogue.Controls

''' <summary>
''' The catalogue add-in as the frame uses it: loaded, asked for its window control, the control
''' initialised in the frame's window and given the language, then unloaded.
''' </summary>
Public Class CatalogueTests
    Implements IDisposable

    ''' <summary>
    ''' Protocols the catalogue entries require or support; the protocol tree lists them by their
    ''' display names.
    ''' </summary>
    Private Shared ReadOnly HART As New QuaneVelProtocol("{HART}", "HART")
    Private Shared ReadOnly PROFIBUS As New QuaneVelProtocol("{PROFIBUS}", "Profibus DP")

    ''' <summary>
    ''' The error handler that PWDebug joins once per process; the catalogue reports any exception
    ''' there, so no test may leave a call in it.
    ''' </summary>
    Private Shared ReadOnly Errors As New InterfaceFake(GetType(IQuaneVelErrorHandler))
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts with fresh fakes, a fresh
    ''' form and an empty list of opened controls, and Dispose runs after it.
    ''' </summary>
    Private ReadOnly m_Sys As New SystemInformationFake()
    Private ReadOnly m_Nodes As New List(Of InterfaceFake)
    ''' <summary>
    ''' The kernel fake also implements IQuaneVelAction, so the kernel's Action property can return
    ''' the kernel itself.
    ''' </summary>
    Private ReadOnly m_Kernel As New InterfaceFake(GetType(IQuaneVelKernel), GetType(IQuaneVelAction))
    Private ReadOnly m_Window As New InterfaceFake(GetType(IQuaneVelWindow))
    Private ReadOnly m_Form As New Form()
    Private ReadOnly m_Opened As New List(Of IQuaneVelControl)

    Public Sub New()
        ' Five entries: three visible ones from Acme and Beta, a hidden one ("Old Sensor") and a
        ' private one ("Service Tool"), the only entry of Gamma.
        AddNode("FlowMeter", "Acme", "Flow", {HART}, {}, True, False)
        AddNode("HART Modem", "Acme", "Communication", {}, {HART}, True, False)
        AddNode("Remote IO", "Beta", "IO", {HART}, {PROFIBUS}, True, False)
        AddNode("Old Sensor", "Beta", "Flow", {HART}, {}, False, False)
        AddNode("Service Tool", "Gamma", "Tools", {}, {HART}, True, True)

        Dim catalogue As New InterfaceFake(GetType(IQuaneVelCatalogue))
        ' The catalogue returns all five entries, including the hidden and the private one.
        catalogue.Returns("Collection", m_Nodes.Select(Function(n) n.Instance(Of IQuaneVelCatalogueNode)()).ToList().AsReadOnly())
        Dim invoker As New InterfaceFake(GetType(IQuaneVelGUIThreadInvoker))
        ' BeginInvoke runs the delegate at once on the calling thread, with the second argument as
        ' its parameters, so work the control hands to the GUI thread is done before the call
        ' returns.
        invoker.On("BeginInvoke", Function(args) CType(args(0), [Delegate]).DynamicInvoke(If(args.Length > 1, CType(args(1), Object()), Nothing)))
        Dim ui As New InterfaceFake(GetType(IQuaneVelUIKernel))
        ui.Returns("QuaneVelKernel", m_Kernel.Instance(Of IQuaneVelKernel)()) _
          .Returns("SystemInformation", m_Sys.Instance) _
          .Returns("GUIThreadInvoker", invoker.Instance(Of IQuaneVelGUIThreadInvoker)())
        ' All objects the add-in reaches go through the kernel. The log has no handlers, so its
        ' calls are only recorded, while errors go to the shared handler that Dispose checks.
        m_Kernel.Returns("Catalogue", catalogue.Instance(Of IQuaneVelCatalogue)()) _
                .Returns("Action", m_Kernel.Instance(Of IQuaneVelAction)()) _
                .Returns("UserInterface", ui.Instance(Of IQuaneVelUIKernel)()) _
                .Returns("Log", New InterfaceFake(GetType(IQuaneVelLog)).Instance(Of IQuaneVelLog)()) _
                .Returns("ErrorHandler", Errors.Instance(Of IQuaneVelErrorHandler)())
    End Sub

    ''' <summary>
    ''' The Id is the name in braces and the Description is the name, so each entry can be found by
    ''' name.
    ''' </summary>
    Private Sub AddNode(name As String, vendor As String, group As String, required As QuaneVelProtocol(), supported As QuaneVelProtocol(), visible As Boolean, privatenode As Boolean)
        Dim node As New InterfaceFake(GetType(IQuaneVelCatalogueNode))
        node.Returns("Id", "{" & name & "}").Returns("Name", name).Returns("Vendor", vendor).Returns("Group", group) _
            .Returns("RequiredProtocols", New ReadOnlyCollection(Of QuaneVelProtocol)(required)) _
            .Returns("SupportedProtocols", New ReadOnlyCollection(Of QuaneVelProtocol)(supported)) _
            .Returns("Visible", visible).Returns("PrivateNode", privatenode) _
            .Returns("DTMVersion", "1.0").Returns("DeviceTypeVersion", "2").Returns("Description", name)
        m_Nodes.Add(node)
    End Sub

    ''' <summary>
    ''' Single throws unless exactly one entry has the name; the names in the constructor are
    ''' distinct.
    ''' </summary>
    Private Function Node(name As String) As InterfaceFake
        Return m_Nodes.Single(Function(n) n.Instance(Of IQuaneVelCatalogueNode)().Name = name)
    End Function

    ''' <summary>
    ''' Loads the add-in and opens its control the way the frame's catalogue window and dialogs do.
    ''' </summary>
    Private Function OpenCatalogue(role As QuaneVelEnumUserRole, uityp As QuaneVelEnumUserinterfaceType, typinfo As String) As ctrlDeviceCatalogue
        ' Returns replaces an earlier handler, so each opening sets the role the control will
        ' read.
        m_Kernel.Returns("UserRole", role)
        Dim addin As IQuaneVelAddinKernel = New clsAddin()
        ' Order as in the frame: initialise the add-in, ask it which class serves this user
        ' interface type and type info, create that class from the add-in's assembly, then
        ' initialise it with the window.
        Assert.True(addin.EndInitialise(addin.BeginInitialise(m_Kernel.Instance(Of IQuaneVelKernel)().UserInterface, Nothing, Nothing)))
        Assert.Equal(QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE, addin.AddinTyp)

        Dim info As IQuaneVelControlInformation = CType(addin, IQuaneVelControlInformation)
        Dim uiinfo As QuaneVelUserInterfaceInformation = info.EndGetUserInterfaceInfo(info.BeginGetUserInterfaceInfo(uityp, typinfo, Nothing, Nothing))
        Dim ctrl As IQuaneVelControl = CType(addin.GetType().Assembly.CreateInstance(uiinfo.AssemblyClassname), IQuaneVelControl)
        Assert.True(ctrl.EndInitialise(ctrl.BeginInitialise(m_Window.Instance(Of IQuaneVelWindow)(), addin, uityp, typinfo, Nothing, Nothing)))

        ' The control sits docked in a shown form, as it would in the frame's window.
        CType(ctrl, Control).Dock = DockStyle.Fill
        m_Form.Controls.Add(CType(ctrl, Control))
        m_Form.Show()
        ' &H407 is the LCID of German (Germany), which is why the expected texts are German.
        Assert.True(ctrl.EndSetLanguage(ctrl.BeginSetLanguage(&H407, Nothing, Nothing)))
        ' Dispose unloads every control still listed here.
        m_Opened.Add(ctrl)
        Return CType(ctrl, ctrlDeviceCatalogue)
    End Function

    Private Sub Unload(ctrl As IQuaneVelControl)
        Assert.True(ctrl.EndUnload(ctrl.BeginUnload(Nothing, Nothing)))
        m_Opened.Remove(ctrl)
    End Sub

    ''' <summary>
    ''' Texts of the direct children of the first root node.
    ''' </summary>
    Private Shared Function Children(tree As TreeView) As String()
        Return tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Searches all nested controls by name; Single fails unless exactly one device list exists.
    ''' </summary>
    Private Shared Function DeviceList(ctrl As Control) As ctrlDeviceList
        Return CType(ctrl.Controls.Find("ctrlDeviceList", True).Single(), ctrlDeviceList)
    End Function

    <Fact>
    Public Sub TheCatalogueWindowListsTheVisibleEntriesByVendorTypeAndProtocol()
        Dim ctrl As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")

        ' Gamma is missing because its only entry is private; Beta stays because Remote IO is
        ' visible.
        Assert.Equal({"Acme", "Beta"}, Children(ctrl.treeCompany))
        Assert.Equal({"Gateway", "Gerät", "Treiber"}, Children(ctrl.treeTyp))
        Assert.Equal({"HART", "Profibus DP"}, Children(ctrl.treeProtocoll))
        ' Only the three visible, non-private entries are listed.
        Assert.Equal(3, DeviceList(ctrl).ItemCount)

        ' Picking the device type node keeps only the entries that require a protocol and support none.
        ctrl.treeTyp.SelectedNode = ctrl.treeTyp.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Gerät")
        Assert.Equal(1, DeviceList(ctrl).ItemCount)
        Assert.Equal(" Alle Geräte\Gerät (1/1 DTMs)", ctrl.lblPath.Text)
    End Sub

    <Fact>
    Public Sub TheAdministrationSendsOnlyTheChangedVisibilityMarks()
        ' This type info opens the administration, which also lists the hidden "Old Sensor",
        ' giving 4, but still leaves out the private entry.
        Dim ctrl As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "####CATALOGUEADMIN####")
        Assert.Equal(4, DeviceList(ctrl).AllItemCount)

        CType(ctrl.Controls.Find("btCheckAll", True).Single(), Button).PerformClick()
        ctrl.btOk.PerformClick()

        ' Marking all changes only "Old Sensor" from hidden to visible, so only it receives
        ' BeginSetVisible, with True as the second argument.
        Assert.Equal({True}, Node("Old Sensor").CallsTo("BeginSetVisible").Select(Function(a) CBool(a(1))).ToArray())
        Assert.Empty(Node("FlowMeter").CallsTo("BeginSetVisible"))
        ' OK closes the dialog through the window's BeginUnload, exactly once.
        Assert.Single(m_Window.CallsTo("BeginUnload"))
    End Sub

    <Fact>
    Public Sub MarkingInTheAdministrationKeepsTheListOfTheSelectedVendor()
        Dim ctrl As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "####CATALOGUEADMIN####")
        ctrl.treeCompany.SelectedNode = ctrl.treeCompany.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Acme")
        ' Acme has two entries: FlowMeter and HART Modem.
        Assert.Equal(2, DeviceList(ctrl).AllItemCount)

        CType(ctrl.Controls.Find("btCheckAll", True).Single(), Button).PerformClick()

        ' The count must still be Acme's 2, not all 4 entries.
        Assert.Equal(2, DeviceList(ctrl).AllItemCount)
    End Sub

    <Fact>
    Public Sub AfterASecondLanguageChangeAnEntryPickedInTheListIsSelectedInTheKernel()
        Dim ctrl As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")
        ' The control already received German once while it was opened; this is the second
        ' language change.
        Assert.True(CType(ctrl, IQuaneVelControl).EndSetLanguage(CType(ctrl, IQuaneVelControl).BeginSetLanguage(&H407, Nothing, Nothing)))

        DeviceList(ctrl).SelectedItem = Node("FlowMeter").Instance(Of IQuaneVelCatalogueNode)()

        ' The selection reaches the kernel once, with the entry as the call's second argument.
        Assert.Equal({"FlowMeter"}, m_Kernel.CallsTo("BeginSetSelectedCatalogueNode").Select(Function(a) CType(a(1), IQuaneVelCatalogueNode).Name).ToArray())
    End Sub

    <Fact>
    Public Sub TheLayoutOfTheCatalogueIsSavedOnUnloadAndRestoredByTheNextOne()
        Dim first As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")
        ' The checkbox state is part of the layout written when the control unloads.
        CType(first.Controls.Find("chkOnlyCompatibleDevices", True).Single(), CheckBox).Checked = True
        Unload(first)
        ' Emptying the form leaves the second control alone in it.
        m_Form.Controls.Clear()

        Dim second As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")
        Assert.True(CType(second.Controls.Find("chkOnlyCompatibleDevices", True).Single(), CheckBox).Checked)
    End Sub

    ''' <summary>
    ''' Shows a tree tab as a click on its header does: the page is selected, then Click is raised.
    ''' </summary>
    Private Shared Sub ShowTab(ctrl As Control, index As Integer)
        ' The tree tabs are the TabControl inside the control named "tabSort".
        Dim tabs As TabControl = ctrl.Controls.Find("tabSort", True).Single().Controls.OfType(Of TabControl)().Single()
        tabs.SelectedIndex = index
        ' Setting SelectedIndex does not raise Click. OnClick is protected, so it is invoked by
        ' reflection.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tabs, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ATreeShownAfterAReinitialisationSelectsItsRootAndListsAllEntries()
        Dim ctrl As ctrlDeviceCatalogue = OpenCatalogue(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")
        ShowTab(ctrl, 1)
        ' The Flow group lists only FlowMeter, because "Old Sensor" is hidden.
        ctrl.treeGroup.SelectedNode = ctrl.treeGroup.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Flow")
        Assert.Equal(1, DeviceList(ctrl).ItemCount)
        ShowTab(ctrl, 0)

        ' "Gerätekatalog reinitialisieren": the kernel raises ScanDeviceCatalogueEvent once it has scanned.
        CType(m_Kernel.CallsTo("add_ScanDeviceCatalogueEvent").Single()(0), [Delegate]).DynamicInvoke(Nothing, Nothing)
        ' Processes pending window messages, so work queued during the rebuild is done before the
        ' tab is shown.
        Application.DoEvents()
        ShowTab(ctrl, 1)

        Assert.Same(ctrl.treeGroup.Nodes(0), ctrl.treeGroup.SelectedNode)
        Assert.Equal(3, DeviceList(ctrl).ItemCount)
        ' With the root selected, the path names no group and counts all three entries.
        Assert.Equal(" Alle Geräte (3/3 DTMs)", ctrl.lblPath.Text)
        ' Selecting the texts lets a failure show the reported error messages.
        Assert.Empty(Errors.CallsTo("BeginAdd").Select(Function(a) CStr(a(2))))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Unload removes the control from m_Opened, so the loop runs over a copy.
        For Each ctrl As IQuaneVelControl In m_Opened.ToList()
            Unload(ctrl)
        Next
        m_Form.Dispose()
        m_Sys.Dispose()
        ' Any error reported during the test or while unloading fails it here.
        Assert.Empty(Errors.CallsTo("BeginAdd").Select(Function(a) CStr(a(2))))
    End Sub

End Class
