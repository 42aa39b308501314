' A modal picker lets the user choose a catalogue node to add under a project node. ShowDialog
' stores the parent, rejects a parent with no supported protocols, then shows the form; OnLoad
' fills the list from the global catalogue. Selecting a row stores its node in m_CatalogNode; OK
' clears m_Cancel so ShowDialog returns that node, while Cancel or closing the window returns
' Nothing. Toggling the hidden checkbox clears the selection and refills the list.
Option Strict Off
Option Explicit On
Imports JALREFEN.Interfaces
Imports JALREFEN.Classes
Imports JALREFEN

Namespace QuaneVel
Friend Class frmNewModule
	Inherits PWUtil5.frmBaseForm
	
	''' <summary>
	''' Default image indices in imgTree: FillListView uses 0 for nodes that require no protocol,
	''' and CDEVICE or CGATEWAY for the others.
	''' </summary>
	Private Const CINTERFACE As Integer = 0
	Private Const CDEVICE As Integer = 1
	Private Const CGATEWAY As Integer = 2
	Private Const CBLOCK As Integer = 3
	Private Const CGROUP As Integer = 4
	Private Const CQUANEVEL As Integer = 5
	Private Const CMAXIMAGE As Integer = 6
	
	Private Const CTYPE_INTERFACE As Integer = 0
	Private Const CTYPE_DEVICE As Integer = 1
	Private Const CTYPE_GATEWAY As Integer = 2
	Private Const CTYPE_BLOCK As Integer = 3
	Private Const CTYPE_GROUP As Integer = 4
	Private Const CTYPE_COMPANY As Integer = 5
	
	''' <summary>
	''' Stays True until OK is pressed; ShowDialog reads it after the modal call returns.
	''' </summary>
	Private m_Cancel As Boolean
	
	Private m_ParentNode As IQuaneVelProjectNode
	Private m_CatalogNode As IQuaneVelCatalogueNode
	
	Private m_Language As PWUtil5.clsControlLanguageHelper
	
	
	
	Public Overloads Function ShowDialog(parentnode As IQuaneVelProjectNode) As IQuaneVelCatalogueNode
		
		Dim Result As IQuaneVelCatalogueNode = Nothing
		
		m_ParentNode = parentnode
		
		' A parent with an empty SupportedProtocols gets a critical message and Nothing without
		' the form being shown. A Nothing parent skips this check.
		If m_ParentNode IsNot Nothing AndAlso (m_ParentNode.CatalogueObject.SupportedProtocols.Count = 0) Then
			ShowMessage(MSG_NO_CHILDS_AVAILABLE, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_CRITICAL, 0, m_ParentNode.Caption)
			Return Result
		End If
		
		' Set before showing so that any close other than OK counts as a cancel.
		m_Cancel = True
		
		Me.ShowDialog(MainForm)
		
		If Not m_Cancel Then
			Result = m_CatalogNode
		End If
		
		Return Result
	End Function
	
	
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Font = New Drawing.Font(SystemInformation.MenuFont, FontStyle.Regular)
		m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub

    Private Sub FillListView()
        Dim ProtocolCollection As System.Collections.ObjectModel.ReadOnlyCollection(Of QuaneVelProtocol) = Nothing

        Cursor.Current = Cursors.WaitCursor

        If Not m_ParentNode Is Nothing Then
            ProtocolCollection = m_ParentNode.CatalogueObject.SupportedProtocols
        End If

        Dim NodeCollection As System.Collections.ObjectModel.ReadOnlyCollection(Of IQuaneVelCatalogueNode) = SOLRIREL.Catalogue.Collection

        lsvDevice.Items.Clear()
        For Each Node As IQuaneVelCatalogueNode In NodeCollection
            ' A node is listed only if it is not private, it is visible or hidden nodes are shown,
            ' and it passes the protocol test below.
            Dim bFound As Boolean = Not Node.PrivateNode
            If bFound Then bFound = chkShowHidden.Checked OrElse Node.Visible

            If bFound Then
                ' Listed if any required protocol id matches a parent protocol id. For example, a
                ' parent supporting {1,2} and a node requiring {3,2} match on 2. A node requiring
                ' nothing never matches here.
                If Not ProtocolCollection Is Nothing Then
                    bFound = False
                    For Each ProtocolItem As QuaneVelProtocol In ProtocolCollection
                        For Each NodeProtocol As QuaneVelProtocol In Node.RequiredProtocols
                            If ProtocolItem.Id = NodeProtocol.Id Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If bFound Then Exit For
                    Next
                Else
                    ' With no parent, only nodes that require no protocol are offered.
                    bFound = (Node.RequiredProtocols.Count = 0)
                End If
            End If
            If bFound Then
                ' Nodes that require nothing get 0. Nodes that require and also support protocols
                ' get the gateway image. Nodes that only require get the device image.
                Dim bIcon As Long = 0
                If Node.RequiredProtocols.Count > 0 Then
                    If Node.SupportedProtocols.Count > 0 Then
                        bIcon = CGATEWAY
                    Else
                        bIcon = CDEVICE
                    End If
                End If

                Dim Newitem As ListViewItem = lsvDevice.Items.Add(Node.Name)

                ' A node's own icon is appended to imgTree and used by its last index. Each refill
                ' appends it again.
                If Not Node.Icon Is Nothing Then
                    imgTree.Images.Add(Node.Icon)
                    bIcon = imgTree.Images.Count - 1
                End If
                Newitem.ImageIndex = CInt(bIcon)

                Newitem.SubItems.Add(Node.Vendor)
                Newitem.Tag = Node
            End If
        Next

        ' Selecting the first row after sorting runs lsvDevice_SelectedIndexChanged, which
        ' preselects m_CatalogNode and its description.
        lsvDevice.Sorter(0, SortOrder.Ascending)
        If lsvDevice.Items.Count > 0 Then
            lsvDevice.Items.Item(0).Selected = True
        End If

        Cursor.Current = Cursors.Default
    End Sub
	
	Private Sub btCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancel.Click
		Me.Close()
	End Sub
	
	Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOk.Click
		m_Cancel = False
		Me.Close()
	End Sub
	
	Protected Overrides Sub OnLoad(e As System.EventArgs)
		Try
			PWUtil5.PWDebug.TraceIn()
            
            ' Only the planning-engineer role can reveal hidden catalogue nodes.
            chkShowHidden.Visible = PWUA.UserRole = JALREFEN.Enumerations.QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER
            
            Call FillListView()
			
			PWUtil5.PWDebug.TraceOut(Nothing)
		Catch oException As Exception
			PWUtil5.PWDebug.ShowException(oException)
		End Try
		MyBase.OnLoad(e)
	End Sub

    Private Sub lsvDevice_DoubleClick(ByVal sender As Object, e As System.EventArgs) Handles lsvDevice.DoubleClick
        ' A double-click accepts the current selection just as OK does.
        btOk_Click(sender, e)
    End Sub

    Private Sub lsvDevice_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lsvDevice.SelectedIndexChanged
        If lsvDevice.SelectedItems.Count > 0 Then
            ' Tag holds the catalogue node attached in FillListView.
            m_CatalogNode = lsvDevice.SelectedItems.Item(0).Tag
            lblDesc.Text = m_CatalogNode.Description
        End If
    End Sub

    Private Sub chkShowHidden_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowHidden.CheckedChanged
        ' Cleared because the refill may drop the previously selected node.
        m_CatalogNode = Nothing
        lblDesc.Text = ""

        Call FillListView()
    End Sub
End Class
End Namespace
