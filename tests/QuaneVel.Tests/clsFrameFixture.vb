Imports System.Reflection
Imports System.Threading
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports Microsoft.Win32
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' Starts the frame as QuaneVel.exe does (modMainPW.MainPW on an STA thread) with its settings in
''' a registry of its own: the business kernel, the catalogue and project add-ins and the
''' device-object double. Message boxes are answered through the UI kernel's valid event and
''' recorded. Stop ends the message loop without closing the main window (its OnClosed ends the
''' process), then MainPW unloads the kernel as after a normal run.
''' </summary>
Public Class clsFrameFixture
    Implements IDisposable

    Public Const CREGPATH As String = "Software\QuaneVel\QuaneVel 6.0"
    Private Const CTIMEOUT As Integer = 30000
    Public Const CPROJECTWINDOW As String = "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
    Public Const CCATALOGUEWINDOW As String = "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"

    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The answer given to the next message boxes.</summary>
    Public Answer As QuaneVelEnumMessageReturn = QuaneVelEnumMessageReturn.ID_MSGRC_NO

    Private m_Thread As Thread
    Private m_Error As Exception

    Public Sub New()
        ' Mono keeps HKEY_LOCAL_MACHINE below MONO_REGISTRY_PATH, read at the first access.
        Dim regdir As String = Path.Combine(Folder, "registry")
        If Directory.Exists(regdir) Then Directory.Delete(regdir, True)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", regdir)
        For Each f As String In New String() {"DockingConfig.xml", "TabbedMDIConfig.xml", "ToolStripsConfig.xml", "DeviceCatalogue.xml"}
            If File.Exists(Path.Combine(Folder, f)) Then File.Delete(Path.Combine(Folder, f))
        Next
        ' The frame's user settings (options, recent files) start empty.
        Registry.CurrentUser.DeleteSubKeyTree(CREGPATH, False)
        ' So do Mono's file dialog settings: a last folder that is gone (an earlier run's) opens the dialog in a
        ' Desktop folder that may not exist, and accepting a file name there gives an error box.
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config"))
        SetValue("", "ApartmentThreadType", "STA")
        SetValue("SOLRIREL", "PATH", Path.Combine(Folder, "SOLRIREL.dll"))
        SetValue("SOLRIREL", "OBJECT", "clsQuaneVelKernel.SOLRIREL")
        SetValue("PWPO", "ForceExit", "YES")
        ' The project window and the device catalogue are docking windows.
        SetValue("PWPO\Controls\" & CPROJECTWINDOW, "Dockable", 1)
        SetValue("PWPO\Controls\" & CPROJECTWINDOW, "Position", "250x400+0+0;3;0")
        SetValue("PWPO\Controls\" & CCATALOGUEWINDOW, "Dockable", 1)
        SetValue("PWPO\Controls\" & CCATALOGUEWINDOW, "Position", "300x400+0+0;4;0")
        SetValue("Settings", "OnlineHelp", "http://127.0.0.1:9/")
        AddAddin("{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}", "PWCATALOGUE.dll", "clsAddin.PWCATALOGUE")
        AddAddin("{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}", "PWPROJECT.dll", "clsAddin.PWPROJECT")
        AddAddin(clsDeviceObjectDouble.CID, "QuaneVel.Tests.dll", "clsDeviceObjectDouble.QuaneVel.Tests")
        Start("")
    End Sub

    Public Sub SetValue(ByVal section As String, ByVal name As String, ByVal value As Object)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(CREGPATH & If(section = "", "", "\" & section))
            key.SetValue(name, value)
        End Using
    End Sub

    Private Sub AddAddin(ByVal id As String, ByVal dll As String, ByVal obj As String)
        SetValue("PWADDIN\" & id, "PATH", Path.Combine(Folder, dll))
        SetValue("PWADDIN\" & id, "OBJECT", obj)
        SetValue("PWADDIN\" & id, "State", 1)
    End Sub

    ''' <summary>
    ''' Starts the frame with the given command line and waits until the main window is loaded
    ''' and the splash is gone.
    ''' </summary>
    Public Sub Start(ByVal cmdline As String)
        m_Error = Nothing
        m_Thread = New Thread(AddressOf RunFrame)
        m_Thread.SetApartmentState(ApartmentState.STA)
        m_Thread.IsBackground = True
        m_Thread.Start(cmdline)
        Dim watch As Stopwatch = Stopwatch.StartNew
        Do Until (modGlobalVariables.MainForm IsNot Nothing AndAlso modGlobalVariables.MainForm.IsHandleCreated AndAlso modGlobalVariables.StartForm Is Nothing) OrElse Not m_Thread.IsAlive
            If watch.ElapsedMilliseconds > CTIMEOUT Then Throw New TimeoutException("The main window did not come up.")
            Thread.Sleep(100)
        Loop
        If m_Error IsNot Nothing Then Throw New Exception("The start failed.", m_Error)
        If Not m_Thread.IsAlive Then Throw New Exception("The frame ended at its start.")
        If modGlobalVariables.ADDINCol.Count <> Registry.LocalMachine.OpenSubKey(CREGPATH & "\PWADDIN").SubKeyCount Then Throw New Exception("Add-ins: " & String.Join(", ", modGlobalVariables.ADDINCol.Select(Function(a) a.AddinDesc.Id)))
        OnGui(Sub() AddHandler modGlobalVariables.PWPO.ShowMessageBoxValidEvent, AddressOf AnswerMessageBox)
    End Sub

    Private Sub RunFrame(ByVal cmdline As Object)
        Try
            AsyncResultNoResult.GUIThread = Thread.CurrentThread
            ' A start begins as in a new process: the add-ins of the settings are read again (clsAddinWrapper keeps those
            ' it has read), the shared variables set again (SharedVariables sets them once), and Mono's Windows Forms
            ' synchronization context posts to this thread (through one control, made by the first thread that used it).
            GetType(clsAddinWrapper).GetField("m_AddinDescList", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
            GetType(SharedVariables).GetField("m_Initialized", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
            Dim invoker As New Control
            invoker.CreateControl()
            GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, invoker)
            modGlobalVariables.QuaneVelSystemInformation = New clsSystemInformation
            modMainPW.MainPW(modGlobalVariables.QuaneVelSystemInformation, New clsCmdLine(CStr(cmdline), False), "")
        Catch ex As Exception
            m_Error = ex
        End Try
    End Sub

    Private Sub AnswerMessageBox(ByVal sender As Object, ByVal e As QuaneVelEventShowMessageBoxValidArgs)
        SyncLock Messages
            Messages.Add(e.Message)
        End SyncLock
        e.MsgReturn = Answer
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Runs the action on the frame's GUI thread, as a menu click would.
    ''' </summary>
    Public Sub OnGui(ByVal action As Action)
        If Not modGlobalVariables.MainForm.InvokeRequired Then
            action()
            Exit Sub
        End If
        Dim err As Exception = Nothing
        Dim ar As IAsyncResult = modGlobalVariables.MainForm.BeginInvoke(New MethodInvoker(Sub()
                                                                                                Try
                                                                                                    action()
                                                                                                Catch ex As Exception
                                                                                                    err = ex
                                                                                                End Try
                                                                                            End Sub))
        If Not ar.AsyncWaitHandle.WaitOne(CTIMEOUT) Then Throw New TimeoutException("The GUI thread is blocked.")
        modGlobalVariables.MainForm.EndInvoke(ar)
        If err IsNot Nothing Then Throw New Exception("The action failed on the GUI thread.", err)
    End Sub

    Public Function OnGui(Of T)(ByVal func As Func(Of T)) As T
        Dim res As T = Nothing
        OnGui(Sub() res = func())
        Return res
    End Function

    ''' <summary>
    ''' Clicks a menu entry of the main window, e.g. Click("&amp;Datei", "&amp;Neu").
    ''' </summary>
    Public Sub Click(ParamArray path() As String)
        OnGui(Sub()
                  Dim items As ToolStripItemCollection = modGlobalVariables.MainForm.MainMenuStrip.Items
                  Dim item As ToolStripMenuItem = Nothing
                  For Each text As String In path
                      item = items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = text)
                      items = item.DropDownItems
                  Next
                  item.PerformClick()
              End Sub)
    End Sub

    ''' <summary>
    ''' Ends the frame's message loop without closing the main window (its OnClosed ends the
    ''' process); MainPW then unloads the kernel (PrepareTerminate) on the GUI thread as after a
    ''' normal run. Application.ExitThread would not do: under Mono it destroys the windows first
    ''' and then posts its quit message to the destroyed main window, where it is lost. The
    ''' loop's own context (Mono's internal Application.MWFThread.Current.Context) posts it to
    ''' the living main window; a DoEvents of the frame that takes it first drops it, so it is
    ''' posted again until the thread has ended.
    ''' </summary>
    Public Sub [Stop]()
        If m_Thread Is Nothing Then Exit Sub
        Dim main As frmMain = modGlobalVariables.MainForm
        Dim watch As Stopwatch = Stopwatch.StartNew
        Do Until m_Thread.Join(100)
            If watch.ElapsedMilliseconds > CTIMEOUT Then Throw New TimeoutException("The frame's GUI thread did not end.")
            If main Is Nothing Then Continue Do
            Try
                main.BeginInvoke(New MethodInvoker(Sub()
                                                       ' a modal window left open by a failed test holds a loop of its own
                                                       For Each frm As Form In Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToArray
                                                           frm.Close()
                                                       Next
                                                       Dim mwf As Type = GetType(Application).Assembly.GetType("System.Windows.Forms.Application+MWFThread")
                                                       Dim guithread As Object = mwf.GetProperty("Current", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
                                                       Dim context As ApplicationContext = CType(mwf.GetProperty("Context", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(guithread), ApplicationContext)
                                                       If context IsNot Nothing Then context.ExitThread()
                                                   End Sub))
            Catch ex As InvalidOperationException
                ' the loop has ended and its windows are gone; the thread is ending
            End Try
        Loop
        m_Thread = Nothing
        modGlobalVariables.MainForm = Nothing
        If m_Error IsNot Nothing Then Throw New Exception("The end failed.", m_Error)
    End Sub

    Public Sub Restart(ByVal cmdline As String)
        [Stop]()
        Start(cmdline)
    End Sub

    ''' <summary>
    ''' Polls the condition on the GUI thread until it holds.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew
        Do Until OnGui(condition)
            If watch.ElapsedMilliseconds > CTIMEOUT Then Throw New TimeoutException("The frame did not reach the expected state.")
            Thread.Sleep(100)
        Loop
    End Sub

    Public Shared Function FindControl(Of T As Control)(ByVal root As Control) As T
        If TypeOf root Is T Then Return CType(root, T)
        For Each c As Control In root.Controls
            Dim found As T = FindControl(Of T)(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The open window of the frame with the given type info.
    ''' </summary>
    Public Function Window(ByVal typinfo As String) As JALREFEN.Interfaces.IQuaneVelWindow
        Return OnGui(Function() modGlobalVariables.PWPO.WindowCollection.FirstOrDefault(Function(w) w.UiTypInfo = typinfo))
    End Function

    ''' <summary>
    ''' The project window's tree as lines of two blanks per level and the node's text.
    ''' </summary>
    Public Function ProjectTree() As String()
        Return OnGui(Function()
                         Dim tree As TreeView = FindControl(Of TreeView)(CType(Window(CPROJECTWINDOW), Control))
                         Dim lines As New List(Of String)
                         AddTreeLines(lines, tree.Nodes, 0)
                         Return lines.ToArray
                     End Function)
    End Function

    Private Shared Sub AddTreeLines(ByVal lines As List(Of String), ByVal nodes As TreeNodeCollection, ByVal depth As Integer)
        For Each tn As TreeNode In nodes
            lines.Add(New String(" "c, depth * 2) & tn.Text)
            AddTreeLines(lines, tn.Nodes, depth + 1)
        Next
    End Sub

    ''' <summary>
    ''' A new project with a HART modem under the host and a flowmeter tagged FT101 below it,
    ''' added as the catalogue window adds them.
    ''' </summary>
    Public Function NewPlant() As JALREFEN.Interfaces.IQuaneVelProjectNode
        Return OnGui(Function()
                         Dim kernel As JALREFEN.Interfaces.IQuaneVelKernel = modGlobalVariables.SOLRIREL
                         If kernel.Catalogue.Collection.Count = 0 Then
                             modGlobalVariables.SOLRIRELAction.EndScanDeviceCatalogue(modGlobalVariables.SOLRIRELAction.BeginScanDeviceCatalogue(clsGuid.GetGuid(False), Nothing, Nothing))
                         End If
                         modGlobalVariables.PWPO.Action.NewProject(clsGuid.GetGuid(False), "", QuaneVelEnumSaveMode.ID_SAVE_NO)
                         Dim modem As String = modGlobalVariables.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(False), Nothing, kernel.Catalogue.Collection.First(Function(c) c.Name = "HART Modem"))
                         Dim ft As String = modGlobalVariables.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(False), kernel.Project.GetProjectNode(modem), kernel.Catalogue.Collection.First(Function(c) c.Name = "Flowmeter"))
                         Dim node As JALREFEN.Interfaces.IQuaneVelProjectNode = kernel.Project.GetProjectNode(ft)
                         node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(False), "FT101", Nothing, Nothing))
                         Return node
                     End Function)
    End Function

    Public Function TempFile(ByVal name As String) As String
        Dim dir As String = Path.Combine(Folder, "files")
        Directory.CreateDirectory(dir)
        Dim f As String = Path.Combine(dir, name)
        If File.Exists(f) Then File.Delete(f)
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

End Class

<CollectionDefinition("Frame")>
Public Class FrameCollection
    Implements ICollectionFixture(Of clsFrameFixture)
End Class
