' Extends the main form with its plant context menu, the MDI background, the status bar and a
' display-change handler. SetPlantNodeMenu rebuilds a plant node's menu on each call. It enables
' items from the online states of the node's project nodes and from the entries of m_UserRoleFlag,
' and records the node in m_CurPlantMenuNode. The MDI client paints a centered background image,
' and when CompanyStr is not empty it raises the image to fit two lines of text beneath it. In the
' status bar a timer makes the error icon blink, and a hover, right-click menu or double-click on
' that icon shows a tooltip or opens the error log. CalculateProgressBarPosition lays prgProgress
' over the status item stiProgressArea by turning the item's strip-relative bounds into form
' coordinates. When the display settings change, the form is set to cover the primary screen's
' working area.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Windows.Forms

Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Menus

Imports QuaneVel.Print

Imports JALREFEN
Imports JALREFEN.DataAccess
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports JALREFEN.Interfaces.Extended

Imports PWUtil5

Namespace QuaneVel
Partial Friend Class frmMain
	Inherits PWUtil5.frmBaseForm

#Region ""

	''' <summary>
	''' Delegate types used to call main-form operations through a delegate, such as window
	''' creation, docking content and progress updates.
	''' </summary>
	Public Delegate Function CreateWindowDelegate(ByVal result As PWUtil5.AsyncResult(Of String), _
	 ByVal invokeid As String, ByVal wndid As String, ByVal src As JALREFEN.Interfaces.IQuaneVelDescriptor, _
	 ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, _
	 ByVal ctrl As JALREFEN.Interfaces.IQuaneVelControl) As JALREFEN.Interfaces.IQuaneVelWindow

	Public Delegate Sub ActivateContentDelegate(ByVal cnt As Crownwood.DotNetMagic.Docking.Content)
	Public Delegate Function AddContentDelegate(ByRef ctrl As Control, ByRef ctrlinfo As ControlInfo, ByVal UniqueName As String, ByVal title As String, ByVal formIcon As System.Drawing.Icon) As Crownwood.DotNetMagic.Docking.Content
	Public Delegate Sub RemoveContentDelegate(ByVal cnt As Content)

	Private Delegate Function CreateProgressDelegate(ByVal id As String, ByVal title As String) As ctrlProgress
	Private Delegate Sub RemoveProgressDelegate(ByVal id As String, ByVal progress As ctrlProgress)
	Private Delegate Sub UpdateProgressDelegate(ByVal curvalue As Single)

	Public Delegate Sub DoOnAcknowledgeDelegate()
	Public Delegate Sub DoOnAddDelegate()
	Public Delegate Sub DoOnClearDelegate()
	Public Delegate Sub DoOnExchangeProjectDelegate()
	Public Delegate Sub DoOnSelectClipboardNodeDelegate(ByVal node As JALREFEN.Interfaces.IQuaneVelClipboardNode)
	Public Delegate Sub DoOnSelectProjectNodeDelegate(ByVal node As JALREFEN.Interfaces.IQuaneVelProjectNode)

	''' <summary>
	''' Groups a lookup name with a menu item and the text used when no other text is given.
	''' </summary>
	Private Structure MENU_DESC
		Public name As String
		Public menu As System.Windows.Forms.ToolStripMenuItem
		Public defvalue As String
	End Structure

	Private Structure TOOLBAR_DESC
		Public Name As String
		Public Menu As System.Windows.Forms.ToolStripItem
		Public DefText As String
	End Structure
#End Region

#Region "class members"

#End Region

#Region "utilities to maintain menus"


    ''' <summary>
    ''' Clears menucol and fills it again each time. Every command item is tagged with its ID
    ''' constant, and all except the Devices entry send clicks to mnPlant_Click.
    ''' </summary>
    Private Sub SetPlantNodeMenu(ByVal menucol As System.Windows.Forms.ToolStripItemCollection, ByVal node As JALREFEN.Interfaces.IQuaneVelPlantNode)

        Dim mnEntry As System.Windows.Forms.ToolStripMenuItem
        Dim mnSep As System.Windows.Forms.ToolStripSeparator

        Dim pnodes As PWUtil5.clsCollection
        Dim pnode As JALREFEN.Interfaces.IQuaneVelProjectNode
        Dim i As Integer
        Dim bEnabled As Boolean
        Dim bConnected As Boolean

        m_CurPlantMenuNode = node

        'establish new menu items
        '************************************************************
        menucol.Clear()

        pnodes = New PWUtil5.clsCollection
        ' Fills pnodes with the project nodes GetProjectNodes finds for this plant; if it is
        ' empty, Connect, Disconnect, Read and Write are all disabled.
        Call GetProjectNodes(pnodes, node)

        bConnected = (pnodes.Count > 0)

        'connect
        bEnabled = bConnected
        ' Connect is enabled if at least one project node is in the unknown or no-connection
        ' state.
        If bEnabled Then
            bEnabled = False
            ' The loop runs from 1 to Count, which indexes clsCollection from 1.
            For i = 1 To pnodes.Count
                pnode = pnodes.Item(i)
                If pnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_UNKNOWN _
                 Or pnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION Then
                    bEnabled = True
                    Exit For
                End If
            Next
        End If
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantConnectStr)
        mnEntry.Tag = ID_PLANTCONNECT
        mnEntry.Enabled = bEnabled
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        'disconnect
        bEnabled = bConnected
        ' Disconnect is enabled if at least one node is connected, offline or online. With one
        ' node CONNECTEDONLINE and another NOCONNECTION, Connect and Disconnect are both enabled.
        If bEnabled Then
            bEnabled = False
            For i = 1 To pnodes.Count
                pnode = pnodes.Item(i)
                If pnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE _
                 Or pnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Then
                    bEnabled = True
                    Exit For
                End If
            Next
        End If
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantDisconnectStr)
        mnEntry.Tag = ID_PLANTDISCONNECT
        mnEntry.Enabled = bEnabled
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        mnSep = New System.Windows.Forms.ToolStripSeparator
        mnSep.Tag = ""
        mnSep.Enabled = True
        menucol.Add(mnSep)

        'ReadDeviceStates
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantReadDeviceStatesStr)
        mnEntry.Tag = ID_READ_DEVICE_STATES
        ' Reading device states does not depend on the connection or on any role flag.
        mnEntry.Enabled = True
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        'readnacs
        bEnabled = bConnected
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantReadDeviceStr)
        mnEntry.Tag = ID_PLANTREADDEVICE
        ' Role flag 0 gates Read, flag 2 gates Write, and flag 3 gates adding and deleting plant
        ' icons and plants.
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(0)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        'writenacs
        bEnabled = bConnected
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantWriteDeviceStr)
        mnEntry.Tag = ID_PLANTWRITEDEVICE
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(2)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        mnSep = New System.Windows.Forms.ToolStripSeparator
        mnSep.Tag = ""
        mnSep.Enabled = True
        menucol.Add(mnSep)

        'devices
        bEnabled = True
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuDeviceStr)
        mnEntry.Tag = ID_PLANTDEVICE
        ' Devices has no click handler; it works only as a submenu and is enabled only when the
        ' node has a ProjectNode.
        mnEntry.Enabled = bEnabled And (Not node.ProjectNode Is Nothing)
        menucol.Add(mnEntry)

        If mnEntry.Enabled Then
            ' set devices menu
            Call SetDeviceMenu(mnEntry.DropDownItems, node.ProjectNode, False)
        End If

        mnSep = New System.Windows.Forms.ToolStripSeparator
        mnSep.Tag = ""
        mnSep.Enabled = True
        menucol.Add(mnSep)

        'addplantbmp
        bEnabled = True
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantAddIconStr)
        mnEntry.Tag = ID_PLANTICONADD
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(3)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        'delplantbmp
        bEnabled = (Not node.Icon Is Nothing)
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantDeleteIconStr)
        mnEntry.Tag = ID_PLANTICONDELETE
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(3)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        mnSep = New System.Windows.Forms.ToolStripSeparator
        mnSep.Tag = ""
        mnSep.Enabled = True
        menucol.Add(mnSep)

        'addplant
        bEnabled = True
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantAddStr)
        mnEntry.Tag = ID_PLANTADD
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(3)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

        'delplant
        bEnabled = True
        mnEntry = New System.Windows.Forms.ToolStripMenuItem(m_MenuPlantDeleteStr)
        mnEntry.Tag = ID_PLANTDELETE
        mnEntry.Enabled = bEnabled And m_UserRoleFlag(3)
        AddHandler mnEntry.Click, AddressOf mnPlant_Click
        menucol.Add(mnEntry)

    End Sub

	''' <summary>
	''' Centers picBackground.Image in the MDI client. With a company name, the image moves up by
	''' cy1 and two text lines go below it. Example: an 800 by 600 client, a 400 by 200 image and
	''' text 20 high give cy1 = 18 and an image at (200, 182), with text at y 382 and y 400.
	''' </summary>
	Private Sub m_MdiClient_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles m_MdiClient.Paint

		Dim fnt1 As System.Drawing.Font
		Dim flg1 As System.Drawing.StringFormat
		Dim szText As System.Drawing.SizeF
		Dim rct1 As System.Drawing.RectangleF
		Dim brs1 As System.Drawing.Brush
		Dim g1 As Graphics
		Dim p1 As System.Drawing.PointF
		Dim cy1 As Integer

		fnt1 = Nothing
		brs1 = Nothing
		flg1 = Nothing
		Try

			g1 = e.Graphics

			cy1 = 0
			If Not CompanyStr = "" Then
				fnt1 = New Font("ARIAL", 17, FontStyle.Regular)
				szText = g1.MeasureString(CompanyStr, fnt1)
				' cy1 is an Integer, so 0.9 times the text height is rounded.
				cy1 = 0.9 * szText.Height
			End If

			'Compute the drawing area
			p1.X = (m_MdiClient.Width - picBackground.Image.Width) / 2.0
			p1.Y = (m_MdiClient.Height - picBackground.Image.Height) / 2.0 - cy1

			' The image is drawn at its own size, without scaling to the client.
			Call e.Graphics.DrawImage(picBackground.Image, New RectangleF(p1, picBackground.Image.Size)) 'draw background

			If Not CompanyStr = "" Then
				flg1 = New StringFormat
				rct1 = New RectangleF
				brs1 = New SolidBrush(clsResources.QuaneVelSupportedByColor)
				flg1.Alignment = StringAlignment.Near
				flg1.LineAlignment = StringAlignment.Near

				rct1 = New RectangleF(p1.X, p1.Y + picBackground.Image.Height, picBackground.Image.Width, cy1)
				g1.DrawString("supported by", fnt1, brs1, rct1, flg1)
				rct1.Y = rct1.Y + cy1
				g1.DrawString(CompanyStr, fnt1, brs1, rct1, flg1)
			End If
		Catch ex As Exception
			'hopefully silent
		Finally
			If Not fnt1 Is Nothing Then
				fnt1.Dispose()
				fnt1 = Nothing
			End If
			If Not brs1 Is Nothing Then
				brs1.Dispose()
				brs1 = Nothing
			End If
			If Not flg1 Is Nothing Then
				flg1.Dispose()
				flg1 = Nothing
			End If
		End Try
	End Sub

	Private Sub m_MdiClient_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MdiClient.Resize
		' Repaints the whole client, because the centered image position depends on its size.
		m_MdiClient.Refresh() 'refresh animation
	End Sub
#End Region

#Region "statusbar/error monitor/progress"
    Private Sub timError_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timError.Tick

        Try

            ' Each tick switches between the active error image and the empty one, so the icon
            ' blinks for as long as the timer runs.
            If m_CurrentErrorIcon = CSTATUSICON_ERROR_ACTIVE Then
                m_CurrentErrorIcon = CSTATUSICON_EMPTY
            Else
                m_CurrentErrorIcon = CSTATUSICON_ERROR_ACTIVE
            End If
            stiError.Image = imgStatusbar.Images(m_CurrentErrorIcon)

        Catch
            'hopefully silent
        End Try

    End Sub

	Private Sub stiError_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stiError.MouseHover

		Try

			PWDebug.TraceIn()

			If Not m_ErrorTooltipStr = "" Then
				' The status strip's top is added to the item's bounds to get form coordinates for
				' the tooltip, which closes after 3000 ms.
				ToolTip.Show(m_ErrorTooltipStr, Me, stiError.Bounds.Left, stripStatus.Top + stiError.Bounds.Top, 3000)
			End If

			PWDebug.TraceOut()

		Catch ex As System.Exception

			PWDebug.ShowException(ex)

		End Try

	End Sub

	Private Sub stiError_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles stiError.MouseDown

		Try
			PWDebug.TraceIn()

			If e.Button = System.Windows.Forms.MouseButtons.Right Then
				Dim menu As New System.Windows.Forms.ContextMenuStrip
				' The single menu entry calls the double-click handler, so both paths open the
				' same error log window.
				menu.Items.Add(m_ErrorMonitorStr, Nothing, AddressOf stiError_DoubleClick)
				Call ShowContextMenu(menu)
			End If

			PWDebug.TraceOut()

		Catch ex As System.Exception

			PWDebug.ShowException(ex)

		End Try

	End Sub

    Private Sub stiError_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles stiError.DoubleClick
        Try
            PWDebug.TraceIn()

            Call ShowErrorLogWindow()

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

	''' <summary>
	''' The bounds of stiProgressArea are relative to stripStatus. Adding Left and Top of the strip
	''' and each parent up to the form gives the position of prgProgress. An area at (300, 2) in a
	''' strip at (0, 570) on the form places the bar at (300, 572).
	''' </summary>
	Private Sub CalculateProgressBarPosition()
		Dim tmp As Control
		Dim x, y As Integer
		Dim cx, cy As Integer

		Try

			PWDebug.TraceIn()

			'<<<find position of progress area
			x = stiProgressArea.Bounds.Left
			y = stiProgressArea.Bounds.Top
			cx = stiProgressArea.Bounds.Right - stiProgressArea.Bounds.Left
			cy = stiProgressArea.Bounds.Bottom - stiProgressArea.Bounds.Top

			'<<<offset potential parentspositions
			tmp = stripStatus
			Do
				x += tmp.Left
				y += tmp.Top
				tmp = tmp.Parent
			Loop Until tmp Is Me Or tmp Is Nothing

			'<<<set progress position
			If prgProgress.Left <> x Or prgProgress.Top <> y Then
				prgProgress.Location = New System.Drawing.Point(x, y)
			End If
			If prgProgress.Width <> cx Or prgProgress.Height <> cy Then
				prgProgress.Size = New System.Drawing.Size(cx, cy)
			End If

			PWDebug.TraceOut()

		Catch ex As Exception

			PWDebug.ShowException(ex)

		End Try

	End Sub

#End Region


#Region "events from system"

    'This event is raised when the display resolution is changed. One case to watch for is
    'a projector connected at a higher resolution.  Once disconnected the computer's resolution
    'is set back to its highest value, ending up with a Main Form beyond the bounds of the desktop.
    'A user cannot move and adjust the Main Form as it is off the screen.  This device allows us again 
    'to restore the Main Form to the primary screen.
    Private Sub SystemEvents_DisplaySettingsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Has no Handles clause, so it runs only when attached with AddHandler. It sizes the form
        ' to fill the primary working area exactly.
        Me.Left = Screen.PrimaryScreen.WorkingArea.Left
        Me.Top = Screen.PrimaryScreen.WorkingArea.Top

        Me.Width = Screen.PrimaryScreen.WorkingArea.Width
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height

    End Sub


#End Region

End Class
End Namespace
