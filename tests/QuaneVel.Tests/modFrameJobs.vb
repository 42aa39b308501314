Imports JALREFEN.Interfaces
Imports QuaneVel

''' <summary>
''' Drives the frame's menus and windows as a user would, for the job tests.
''' </summary>
Public Module modFrameJobs

    Private Const CTIMEOUT As Integer = 30000

    ''' <summary>
    ''' Runs open on the GUI thread without waiting for it (it shows a modal window), waits for
    ''' the form that fits, hands it to handle (on the test thread: handle works on it through
    ''' frame.OnGui, inside the window's message loop, and closes it) and then waits until open
    ''' has returned.
    ''' </summary>
    Public Function Modal(ByVal frame As clsFrameFixture, ByVal open As Action, ByVal fits As Func(Of Form, Boolean), ByVal handle As Action(Of Form)) As Form
        Dim main As Form = modGlobalVariables.MainForm
        Dim ar As IAsyncResult = main.BeginInvoke(New MethodInvoker(Sub() open()))
        Dim frm As Form = Nothing
        frame.WaitFor(Function()
                          frm = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f IsNot main AndAlso f.Visible AndAlso fits(f))
                          ' The UI kernel may show the window later than the click returns.
                          If frm Is Nothing AndAlso ar.IsCompleted Then main.EndInvoke(ar)
                          Return frm IsNot Nothing
                      End Function)
        Try
            handle(frm)
        Catch
            ' A window left open would keep the frame's GUI thread from ending.
            frame.OnGui(Sub() If frm.Visible Then frm.Close())
            ar.AsyncWaitHandle.WaitOne(CTIMEOUT)
            Throw
        End Try
        If Not ar.AsyncWaitHandle.WaitOne(CTIMEOUT) Then Throw New TimeoutException("The modal window stays open.")
        main.EndInvoke(ar)
        Return frm
    End Function

    Public Function Modal(Of T As Form)(ByVal frame As clsFrameFixture, ByVal open As Action, ByVal handle As Action(Of T)) As T
        Return CType(Modal(frame, open, Function(f) TypeOf f Is T, Sub(f) handle(CType(f, T))), T)
    End Function

    ''' <summary>
    ''' The menu entry of the main menu at the path; each drop-down on the way is opened first,
    ''' so that menus built on opening are there.
    ''' </summary>
    Public Function MenuItem(ByVal ParamArray path() As String) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = modGlobalVariables.MainForm.MainMenuStrip.Items
        Dim item As ToolStripMenuItem = Nothing
        For n As Integer = 0 To path.Length - 1
            Dim text As String = path(n)
            item = items.OfType(Of ToolStripMenuItem).FirstOrDefault(Function(i) i.Text = text)
            If item Is Nothing Then Throw New InvalidOperationException("No menu entry " & text & " in: " & String.Join(", ", items.OfType(Of ToolStripItem).Select(Function(i) i.Text)))
            If n < path.Length - 1 Then item.ShowDropDown()
            items = item.DropDownItems
        Next
        Return item
    End Function

    ''' <summary>
    ''' Clicks a menu entry after opening its drop-downs (for menus built on opening).
    ''' </summary>
    Public Sub ClickOpened(ByVal ParamArray path() As String)
        Dim item As ToolStripMenuItem = MenuItem(path)
        CloseMenus()
        item.PerformClick()
    End Sub

    Public Sub CloseMenus()
        For Each m As ToolStripMenuItem In modGlobalVariables.MainForm.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)
            m.HideDropDown()
        Next
    End Sub

    Public Function Controls(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        If TypeOf root Is T Then found.Add(CType(root, T))
        For Each c As Control In root.Controls
            found.AddRange(Controls(Of T)(c))
        Next
        Return found
    End Function

    Public Function TreeNodeOf(ByVal tree As TreeView, ByVal text As String) As TreeNode
        Dim todo As New Stack(Of TreeNode)(tree.Nodes.Cast(Of TreeNode))
        Do While todo.Count > 0
            Dim tn As TreeNode = todo.Pop
            If tn.Text = text Then Return tn
            For Each c As TreeNode In tn.Nodes
                todo.Push(c)
            Next
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects the node with the text in the project window's tree (as a click does) and waits
    ''' until the kernel has it as its selected node.
    ''' </summary>
    Public Sub SelectInProjectTree(ByVal frame As clsFrameFixture, ByVal text As String)
        frame.OnGui(Sub()
                        Dim tree As TreeView = clsFrameFixture.FindControl(Of TreeView)(CType(frame.Window(clsFrameFixture.CPROJECTWINDOW), Control))
                        tree.SelectedNode = TreeNodeOf(tree, text)
                    End Sub)
        frame.WaitFor(Function()
                          Dim node As IQuaneVelProjectNode = modGlobalVariables.SOLRIREL.SelectedProjectNode
                          Return node IsNot Nothing AndAlso node.Caption = text
                      End Function)
    End Sub

    ''' <summary>
    ''' The texts of the errors that the kernel's error handler holds.
    ''' </summary>
    Public Function Errors() As String()
        Return modGlobalVariables.SOLRIREL.ErrorHandler.Collection.Select(Function(e) e.Description).ToArray
    End Function

End Module
