Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5

''' <summary>
''' The project tree of the project window: the host (the project file) with the project nodes
''' below it, each shown by its caption and the icon of its last device state (its text as the tool tip). Selecting a node selects it in the kernel; the right
''' mouse button opens the frame's device menu for it; editing a label sets the node's tag name;
''' dragging a node onto another node or onto the host moves it there. The tree is built again
''' whenever the kernel reports a change of the project's structure.
''' </summary>
Public Class ctrlProject
    Inherits ctrlPWBase

    ''' <summary>
    ''' Fixed class id returned by IQuaneVelDescriptor_Id.
    ''' </summary>
    Private Const CCLASSID_PROJECT_CONTROL As String = "{0D5E8B73-2A41-4F6C-B9E2-5C13A7F08D46}"

    ''' <summary>
    ''' WithEvents so the m_Tree_ handlers can attach through their Handles clauses.
    ''' </summary>
    Private WithEvents m_Tree As TreeView
    Private m_Source As clsAddin
    ''' <summary>
    ''' The kernel; Nothing before OnInitialized and after OnUnload, which the handlers check before
    ''' using it.
    ''' </summary>
    Private m_SOLRIREL As IQuaneVelKernel
    ''' <summary>
    ''' Every project node whose CaptionEvent this control subscribed; ReleaseNodes detaches exactly
    ''' these, so subscriptions do not pile up over rebuilds.
    ''' </summary>
    Private m_NodeCol As New List(Of IQuaneVelProjectNode)
    ''' <summary>
    ''' True while code changes the tree or its selection, so m_Tree_AfterSelect does not pass that
    ''' selection back to the kernel.
    ''' </summary>
    Private m_Updating As Boolean = False

    ''' <summary>
    ''' Host caption when the project name is empty.
    ''' </summary>
    Private m_NonameStr As String = "<NONAME>"
    Private m_NameStr As String = "Projekt"

    Public Sub New()
        MyBase.New()
        m_Tree = New TreeView
        m_Tree.Dock = DockStyle.Fill
        m_Tree.HideSelection = False
        m_Tree.LabelEdit = True
        m_Tree.AllowDrop = True
        m_Tree.ShowNodeToolTips = True
        m_Tree.ImageList = New ImageList
        For Each state As QuaneVelEnumProjectNodeDiagnosisState In [Enum].GetValues(GetType(QuaneVelEnumProjectNodeDiagnosisState))
            ' One image per enum value, keyed by its name, so ShowDiagnosis can set ImageKey to
            ' State.ToString.
            m_Tree.ImageList.Images.Add(state.ToString, DiagnosisInfo.GetIcon(state))
        Next
        ' Default image for tree nodes that get no diagnosis, including the host.
        m_Tree.ImageKey = QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED.ToString
        ' Same key when selected, so a node's icon does not change on selection.
        m_Tree.SelectedImageKey = m_Tree.ImageKey
        Me.Controls.Add(m_Tree)
    End Sub

#Region "IQuaneVelDescriptor"

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_Id() As String
        Get
            Return CCLASSID_PROJECT_CONTROL
        End Get
    End Property

    Public Overrides ReadOnly Property IQuaneVelInfomation_Name() As String
        Get
            Return m_NameStr
        End Get
    End Property

#End Region

#Region "ctrlPWBase"

    Protected Overrides Function OnInitialized() As Boolean
        If Not MyBase.OnInitialized() Then Return False
        m_Source = CType(Source, clsAddin)
        ' The kernel is stored before OnLanguage, whose host caption update checks it; the tree is
        ' still empty here, so only the strings are read.
        m_SOLRIREL = m_Source.PWPOUiKernel.QuaneVelKernel
        OnLanguage()

        ' All structure changes (new, open, rename, add, remove, move, sort, exchange) rebuild the
        ' tree; captions, diagnosis and selection update single nodes.
        AddHandler m_SOLRIREL.Action.NewProjectEvent, AddressOf Project_Reload
        AddHandler m_SOLRIREL.Action.OpenProjectEvent, AddressOf Project_Reload
        AddHandler m_SOLRIREL.Project.NameChangeEvent, AddressOf Project_NameChange
        AddHandler m_SOLRIREL.Project.AddProjectNodeEvent, AddressOf Project_Node
        AddHandler m_SOLRIREL.Project.RemoveProjectNodeEvent, AddressOf Project_Node
        AddHandler m_SOLRIREL.Project.MoveProjectNodeEvent, AddressOf Project_MoveNode
        AddHandler m_SOLRIREL.Project.SortProjectNodesEvent, AddressOf Project_Node
        AddHandler m_SOLRIREL.Project.ExchangeProjectNodeEvent, AddressOf Project_Node
        AddHandler m_SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Kernel_SetSelectedProjectNode
        AddHandler m_SOLRIREL.Diagnosis.ProjectNodeDiagnosisUpdateEvent, AddressOf Diagnosis_ProjectNodeDiagnosisUpdate

        ' Built after subscribing, so a change reported in between still triggers a rebuild.
        BuildTree()
        Return True
    End Function

    Protected Overrides Function OnUnload() As Boolean
        ' Skips when never initialized and makes a second OnUnload do nothing.
        If m_SOLRIREL IsNot Nothing Then
            RemoveHandler m_SOLRIREL.Action.NewProjectEvent, AddressOf Project_Reload
            RemoveHandler m_SOLRIREL.Action.OpenProjectEvent, AddressOf Project_Reload
            RemoveHandler m_SOLRIREL.Project.NameChangeEvent, AddressOf Project_NameChange
            RemoveHandler m_SOLRIREL.Project.AddProjectNodeEvent, AddressOf Project_Node
            RemoveHandler m_SOLRIREL.Project.RemoveProjectNodeEvent, AddressOf Project_Node
            RemoveHandler m_SOLRIREL.Project.MoveProjectNodeEvent, AddressOf Project_MoveNode
            RemoveHandler m_SOLRIREL.Project.SortProjectNodesEvent, AddressOf Project_Node
            RemoveHandler m_SOLRIREL.Project.ExchangeProjectNodeEvent, AddressOf Project_Node
            RemoveHandler m_SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Kernel_SetSelectedProjectNode
            RemoveHandler m_SOLRIREL.Diagnosis.ProjectNodeDiagnosisUpdateEvent, AddressOf Diagnosis_ProjectNodeDiagnosisUpdate
            ' Detaches the per-node caption handlers that BuildTree attached.
            ReleaseNodes()
            m_SOLRIREL = Nothing
        End If
        Return MyBase.OnUnload()
    End Function

    Protected Overrides Sub OnLanguage()
        ' Project node captions come from the kernel; only the host caption depends on these
        ' strings.
        m_NonameStr = m_Source.MainLanguage.GetString("PWPROJECT", "NonameFile", "<NONAME>")
        m_NameStr = m_Source.MainLanguage.GetString("PWPROJECT", "Name", "Projekt")
        ' The first root node is always the host created in BuildTree.
        If m_SOLRIREL IsNot Nothing AndAlso m_Tree.Nodes.Count > 0 Then m_Tree.Nodes(0).Text = HostCaption()
    End Sub

#End Region

#Region "Tree"

    Private Function HostCaption() As String
        Dim name As String = m_SOLRIREL.Project.Name
        If name = "" Then Return m_NonameStr
        Return clsFile.StripPath(name)
    End Function

    Private Sub ReleaseNodes()
        ' Must run before m_NodeCol is refilled, or each rebuild would attach Node_Caption once
        ' more and captions would be handled several times.
        For Each node As IQuaneVelProjectNode In m_NodeCol
            RemoveHandler node.CaptionEvent, AddressOf Node_Caption
        Next
        m_NodeCol.Clear()
    End Sub

    ''' <summary>
    ''' Builds the tree from the kernel's project in tree order: each node under its parent, the
    ''' nodes without a parent under the host.
    ''' </summary>
    Private Sub BuildTree()
        ' Nodes.Clear and SelectTreeNode raise AfterSelect; the flag keeps those out of the
        ' kernel, and Finally resets it even if building throws.
        m_Updating = True
        m_Tree.BeginUpdate()
        Try
            ReleaseNodes()
            m_Tree.Nodes.Clear()
            Dim host As TreeNode = m_Tree.Nodes.Add(HostCaption())
            Dim treenodes As New Dictionary(Of String, TreeNode)
            ' A parent is found only if it came earlier in SortedCollection; a child listed before
            ' its parent, or with an unknown parent Id, lands under the host.
            For Each node As IQuaneVelProjectNode In m_SOLRIREL.Project.SortedCollection
                Dim parent As TreeNode = host
                ' Only the first parent is used; other parents are not shown.
                If node.Parents IsNot Nothing AndAlso node.Parents.Count > 0 Then
                    If Not treenodes.TryGetValue(node.Parents(0).Id, parent) Then parent = host
                End If
                ' The key node.Id is what FindTreeNode searches with Nodes.Find.
                Dim tn As TreeNode = parent.Nodes.Add(node.Id, node.Caption)
                tn.Tag = node
                ShowDiagnosis(tn)
                ' The indexer overwrites a duplicate Id where Dictionary.Add would throw; later
                ' lookups then find the last node with that Id.
                treenodes(node.Id) = tn
                m_NodeCol.Add(node)
                AddHandler node.CaptionEvent, AddressOf Node_Caption
            Next
            m_Tree.ExpandAll()
            ' The kernel's selection is restored; an unknown or Nothing node selects the host.
            SelectTreeNode(m_SOLRIREL.SelectedProjectNode)
        Finally
            m_Tree.EndUpdate()
            m_Updating = False
        End Try
    End Sub

    ''' <summary>
    ''' The node's last device state (the kernel's diagnosis) as its icon and tool tip.
    ''' </summary>
    Private Shared Sub ShowDiagnosis(ByVal tn As TreeNode)
        ' Only a Tag that also implements the diagnosis interface is shown; the host has no Tag
        ' and keeps the tree's default image.
        Dim diagnosis As IQuaneVelProjectNodeDiagnosis = TryCast(tn.Tag, IQuaneVelProjectNodeDiagnosis)
        If diagnosis Is Nothing Then Exit Sub
        tn.ImageKey = diagnosis.State.ToString
        tn.SelectedImageKey = tn.ImageKey
        tn.ToolTipText = DiagnosisInfo.GetText(diagnosis.State)
    End Sub

    Private Function FindTreeNode(ByVal node As IQuaneVelProjectNode) As TreeNode
        If node Is Nothing OrElse m_Tree.Nodes.Count = 0 Then Return Nothing
        ' Searches the keys of all nodes below the host; with duplicate Ids the first match wins.
        Dim found() As TreeNode = m_Tree.Nodes(0).Nodes.Find(node.Id, True)
        If found.Length = 0 Then Return Nothing
        Return found(0)
    End Function

    Private Sub SelectTreeNode(ByVal node As IQuaneVelProjectNode)
        Dim tn As TreeNode = FindTreeNode(node)
        ' Falls back to the host, so Nothing or a node not in the tree selects the host.
        If tn Is Nothing AndAlso m_Tree.Nodes.Count > 0 Then tn = m_Tree.Nodes(0)
        m_Tree.SelectedNode = tn
    End Sub

    Private Shared Function ProjectNodeOf(ByVal tn As TreeNode) As IQuaneVelProjectNode
        If tn Is Nothing Then Return Nothing
        ' Nothing for the host, whose Tag is Nothing, and for a Nothing tree node.
        Return TryCast(tn.Tag, IQuaneVelProjectNode)
    End Function

#End Region

#Region "Kernel events"

    Private Sub Project_Reload(ByVal sender As Object, ByVal e As QuaneVelEventActionProjectArgs)
        ' The event arguments are not used; every structure event rebuilds the whole tree.
        Project_Changed()
    End Sub

    Private Sub Project_NameChange(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
        Project_Changed()
    End Sub

    Private Sub Project_Node(ByVal sender As Object, ByVal e As QuaneVelEventActionProjectNodeArgs)
        Project_Changed()
    End Sub

    Private Sub Project_MoveNode(ByVal sender As Object, ByVal e As QuaneVelEventActionMoveProjectNodeArgs)
        Project_Changed()
    End Sub

    ''' <summary>
    ''' The kernel may report from another thread; the tree is built on the GUI thread.
    ''' </summary>
    Private Sub Project_Changed()
        ' BeginInvoke on a disposed control throws, and after OnUnload there is no kernel to build
        ' from.
        If Me.IsDisposed OrElse m_SOLRIREL Is Nothing Then Exit Sub
        If Me.InvokeRequired Then
            ' The queued call runs these checks again on the GUI thread, as the control may be
            ' unloaded in between.
            Me.BeginInvoke(New MethodInvoker(AddressOf Project_Changed))
        Else
            BuildTree()
        End If
    End Sub

    Private Sub Node_Caption(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            ' Re-posted with the same sender and arguments, so the GUI thread handles the same
            ' node.
            Me.BeginInvoke(New EventHandler(Of QuaneVelEventBaseArgs)(AddressOf Node_Caption), sender, e)
        Else
            ' Only the caption is changed, without a rebuild; a sender that is not a project node
            ' gives Nothing and no tree node.
            Dim node As IQuaneVelProjectNode = TryCast(sender, IQuaneVelProjectNode)
            Dim tn As TreeNode = FindTreeNode(node)
            If tn IsNot Nothing Then tn.Text = node.Caption
        End If
    End Sub

    Private Sub Diagnosis_ProjectNodeDiagnosisUpdate(ByVal sender As Object, ByVal e As QuaneVelEventDiagnosisDataItemArgs)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New EventHandler(Of QuaneVelEventDiagnosisDataItemArgs)(AddressOf Diagnosis_ProjectNodeDiagnosisUpdate), sender, e)
        Else
            ' The state is read from the node in tn.Tag when this runs, not from the event
            ' arguments.
            Dim tn As TreeNode = FindTreeNode(e.DataItem.Node)
            If tn IsNot Nothing Then ShowDiagnosis(tn)
        End If
    End Sub

    Private Sub Kernel_SetSelectedProjectNode(ByVal sender As Object, ByVal e As QuaneVelEventActionProjectNodeArgs)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New EventHandler(Of QuaneVelEventActionProjectNodeArgs)(AddressOf Kernel_SetSelectedProjectNode), sender, e)
        ElseIf ProjectNodeOf(m_Tree.SelectedNode) IsNot e.ProjectNode Then
            m_Updating = True
            SelectTreeNode(e.ProjectNode)
            m_Updating = False
        End If
    End Sub

#End Region

#Region "Tree events"

    Private Sub m_Tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_Tree.AfterSelect
        ' Skips selections made by code (see m_Updating) and after OnUnload.
        If m_Updating OrElse m_SOLRIREL Is Nothing Then Exit Sub
        Dim node As IQuaneVelProjectNode = ProjectNodeOf(e.Node)
        ' Compared by reference; selecting the host sends Nothing, clearing the kernel's
        ' selection.
        If m_SOLRIREL.SelectedProjectNode IsNot node Then
            m_SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(False), node, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The right mouse button selects the node under the mouse and opens the frame's device menu
    ''' for it (for the host: the menu without a device).
    ''' </summary>
    Private Sub m_Tree_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles m_Tree.NodeMouseClick
        ' Only the right button; left clicks select through AfterSelect.
        If e.Button <> MouseButtons.Right OrElse m_SOLRIREL Is Nothing Then Exit Sub
        ' Set without m_Updating, so AfterSelect passes the node to the kernel before the menu is
        ' requested.
        m_Tree.SelectedNode = e.Node
        ' ProjectNodeOf gives Nothing for the host.
        m_Source.PWPOUiKernel.BeginShowDeviceMenu(clsGuid.GetGuid(False), ProjectNodeOf(e.Node), Nothing, Nothing)
    End Sub

    Private Sub m_Tree_BeforeLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles m_Tree.BeforeLabelEdit
        ' The host has no tag name.
        If ProjectNodeOf(e.Node) Is Nothing Then e.CancelEdit = True
    End Sub

    Private Sub m_Tree_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles m_Tree.AfterLabelEdit
        Dim node As IQuaneVelProjectNode = ProjectNodeOf(e.Node)
        ' Label is Nothing when the edit was left unchanged.
        If node Is Nothing OrElse e.Label Is Nothing Then Exit Sub
        ' The tree keeps its old label; a new text appears only if the node reports a caption
        ' change through CaptionEvent.
        e.CancelEdit = True
        ' Begin is followed at once by End, so the GUI thread waits for the tag name to be set.
        node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(False), e.Label, Nothing, Nothing))
    End Sub

    Private Sub m_Tree_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles m_Tree.ItemDrag
        ' The host cannot be dragged.
        If ProjectNodeOf(CType(e.Item, TreeNode)) IsNot Nothing Then
            m_Tree.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub m_Tree_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_Tree.DragOver
        ' Any dragged TreeNode shows the move cursor; DragDrop checks whether it is a project
        ' node.
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Moves the dragged node under the node it is dropped on ("" for the host); the kernel
    ''' refuses a move under the node itself or one of its children.
    ''' </summary>
    Private Sub m_Tree_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_Tree.DragDrop
        Dim dragged As IQuaneVelProjectNode = ProjectNodeOf(CType(e.Data.GetData(GetType(TreeNode)), TreeNode))
        ' e.X and e.Y are screen coordinates; GetNodeAt needs client coordinates.
        Dim target As TreeNode = m_Tree.GetNodeAt(m_Tree.PointToClient(New Point(e.X, e.Y)))
        ' A drop on empty space or of data without a project node does nothing.
        If dragged Is Nothing OrElse target Is Nothing Then Exit Sub
        Dim newparent As IQuaneVelProjectNode = ProjectNodeOf(target)
        Dim newparentid As String = ""
        If newparent IsNot Nothing Then newparentid = newparent.Id
        ' The tree is not changed here; it is rebuilt when the kernel raises MoveProjectNodeEvent.
        m_SOLRIREL.Project.BeginMoveProjectNode(clsGuid.GetGuid(False), dragged.Id, newparentid, Nothing, Nothing)
    End Sub

#End Region

End Class
