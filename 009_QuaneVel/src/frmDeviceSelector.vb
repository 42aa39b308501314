' Lets the user choose which non-private catalogue nodes are visible. On load, FillDevices lists
' each node with an image, its required protocol names, vendor and group. Each entry is checked by
' the node's Visible flag and tagged with the node itself. The OK handler reads those tags back
' and asks each node to take its check state as visibility. It saves the catalogue once if any
' check differs from the stored flag. The image list keeps its first six images fixed and appends
' node icons after them.
Imports System.Collections.ObjectModel
Imports JALREFEN
Imports JALREFEN.Interfaces

Namespace QuaneVel
Friend Class frmDeviceSelector

	Public Sub New()
		MyBase.New
		
		InitializeComponent()
		Me.Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, System.Drawing.FontStyle.Regular)
		m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
		m_Language.Update()
	End Sub

	''' <summary>
	''' Indices of the built-in images at the front of imgTree; CMAXIMAGE is how many there are, so
	''' node icons start at index 6.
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
	Private Const CTYPE_PROTOCOL As Integer = 6
	
	Private m_Language As PWUtil5.clsControlLanguageHelper
	''' <summary>
	''' Maps a node Id to the index of its icon in imgTree; it is rebuilt on each fill and only
	''' holds nodes that had an icon.
	''' </summary>
	Private m_ImageMapCol As Microsoft.VisualBasic.Collection
	
	Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOk.Click
		Dim l As ListViewItem
		Dim RequiresRelogin As Boolean
		
		RequiresRelogin = False
		
		Dim m As IQuaneVelCatalogueNode
		For Each l In Me.lsvModule.Items
			m = l.Tag
			If Not RequiresRelogin Then
				' Latches to True at the first item whose check differs from the node's stored
				' Visible; later items cannot reset it.
				RequiresRelogin = Not (m.Visible = l.Checked)
			End If
			
			' Every item gets this call with a fresh GUID, whether its check changed or not.
			m.BeginSetVisible(PWUtil5.clsGuid.GetGuid(False), l.Checked, Nothing, Nothing)
			
		Next 
		
		If RequiresRelogin Then
			' Saved once, and only when at least one visibility changed.
			modGlobalVariables.SOLRIRELInt.BeginSaveDeviceCatalogue(Nothing, Nothing)
		End If
		Me.Close()
    End Sub
    Private Sub FillDevices()

        m_ImageMapCol = New Collection

        Dim c As IQuaneVelCatalogueNode
        Dim rImage As Long
        With Me.imgTree.Images
            ' Drops node icons from an earlier fill so repeated loads do not grow the list, while
            ' the fixed images stay.
            While .Count > CMAXIMAGE
                .RemoveAt(CMAXIMAGE)
            End While
        End With

        Dim Charge As Long
        Dim iQuaneVelCatNodes As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelCatalogueNode)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        iQuaneVelCatNodes = modGlobalVariables.SOLRIREL.Catalogue.Collection

        Me.lsvModule.SuspendLayout()

        lsvModule.Items.Clear()

        For Each c In iQuaneVelCatNodes
            If Not c.PrivateNode Then
                If Not c.Icon Is Nothing Then
                    Me.imgTree.Images.Add(c.Icon)
                    rImage = Me.imgTree.Images.Count - 1
                    m_ImageMapCol.Add(rImage, c.Id)
                End If

                ' Classifies the node: required and supported protocols give gateway, only
                ' required gives device, only supported gives interface, and neither leaves -1.
                ' E.g. 2 required and 1 supported gives CGATEWAY.
                Charge = -1

                If c.RequiredProtocols.Count > 0 Then
                    If c.SupportedProtocols.Count > 0 Then
                        Charge = CGATEWAY
                    Else
                        Charge = CDEVICE
                    End If
                ElseIf c.SupportedProtocols.Count > 0 Then
                    Charge = CINTERFACE
                End If

                Dim li As ListViewItem
                li = lsvModule.Items.Add(c.Name)

                Try
                    ' Collection.Item throws for a missing key, so a node without an icon falls to
                    ' the catch and takes the image for its class; -1 lands in Case Else and shows
                    ' the device image.
                    rImage = m_ImageMapCol.Item(c.Id)
                Catch ex As Exception
                    Select Case Charge
                        Case CINTERFACE
                            rImage = CINTERFACE
                        Case CGATEWAY
                            rImage = CGATEWAY
                        Case Else
                            rImage = CDEVICE
                    End Select
                End Try
                li.ImageIndex = rImage

                Dim sName As String
                Dim i As Integer
                sName = ""


                ' Joins required protocol names with "; ", e.g. "A; B"; the text stays empty when
                ' there are none.
                For i = 0 To c.RequiredProtocols.Count - 1
                    If i > 0 Then sName = sName & "; "
                    sName = sName & c.RequiredProtocols(i).Name
                Next i


                li.SubItems.Add(sName)
                li.SubItems.Add(c.Vendor)
                li.SubItems.Add(c.Group)

                ' The node is kept in Tag because btOk_Click reads it back from there.
                li.Tag = c
                li.Checked = c.Visible
            End If
        Next

        Me.lsvModule.ResumeLayout(False)

        If Me.lsvModule.Items.Count > 0 Then
            Me.lsvModule.Items(0).Selected = True
        End If

        Me.lsvModule.Sorter(0, SortOrder.Ascending)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Errors from filling are shown rather than thrown, and the base OnLoad still runs after them.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()
            FillDevices()
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
        MyBase.OnLoad(e)
    End Sub

End Class

End Namespace
