' Keeps the main window's tabbed document area and its docking panels in step with the forms they
' host, and opens user-interface windows on request. Tab-group events hook each new tab control to
' handlers that recompute header widths and shortened titles, move focus into hosted forms and
' hide the group when no page remains. Every walk over the leaves goes through GetNextLeaf. Docked
' contents are created or reused by unique name through m_DockingManager, and a hidden content
' keeps a Label as its placeholder control instead of being removed. Entry points called from
' other threads are marshalled to m_Thread, and layout persistence is handed to clsProfile.
Imports QuaneVel.Enumerations
Imports QuaneVel.Classes
Imports QuaneVel.Interfaces
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports System.Threading
Imports System.Drawing
Imports JALREFEN.Classes

Namespace QuaneVel
Partial Friend Class frmMain
    Inherits PWUtil5.frmBaseForm
    Implements IQuaneVelDescriptor, IQuaneVelWindow, PWUtil5.IPWLanguage

#Region "Private Constants"

#End Region

#Region "Private Fields"

#End Region

    ''' <summary>
    ''' Counts the pages across all leaves and shows the tab group only when the count exceeds a
    ''' threshold. IgnoreOneWindow raises that threshold from 0 to 1, so a caller can discount a
    ''' page that is still in the collection while it closes. For example, with one page left and
    ''' IgnoreOneWindow True, 1 &gt; 1 is false and the group is hidden.
    ''' </summary>
    Private Sub UpdateTabManager(ByVal IgnoreOneWindow As Boolean)
        Try
            PWUtil5.PWDebug.TraceIn()

            Dim leaf As TabGroupLeaf = Nothing
            Dim tabControl As TabControl = Nothing
            Dim count = 0
            ' GetNextLeaf needs leaf to start as Nothing so that the walk begins at the first
            ' leaf.
            Do While GetNextLeaf(leaf)
                tabControl = DirectCast(leaf.GroupControl, TabControl)
                count += tabControl.TabPages.Count
            Loop
            Me.tabgrpMain.Visible = (count > IIf(IgnoreOneWindow, 1, 0))
            ' Mono stacks the group under the MDI background when it was already shown before the
            ' background's window was made (a restored layout); putting it in front restacks it.
            If Me.tabgrpMain.Visible Then Me.tabgrpMain.BringToFront()
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Steps a ByRef cursor through the group's leaves. Nothing yields the first leaf, and any
    ''' other value yields the next one. The cursor resets to Nothing and False is returned when
    ''' NextLeaf gives Nothing or hands back the same leaf, so callers loop with Do While until
    ''' False.
    ''' </summary>
    Private Function GetNextLeaf(ByRef leaf As TabGroupLeaf) As Boolean
        Dim tempLeaf As TabGroupLeaf = Nothing

        If IsNothing(leaf) Then
            leaf = Me.tabgrpMain.FirstLeaf()
        Else
            tempLeaf = Me.tabgrpMain.NextLeaf(leaf)

            ' A NextLeaf result identical to the current leaf is taken as the end of the sequence.
            ' Without this test the caller would keep revisiting that same leaf.
            If tempLeaf Is leaf Then
                leaf = Nothing
            Else
                leaf = tempLeaf
            End If

        End If

        Return (Not IsNothing(leaf))
    End Function


    '***************************************************************************************
    'tabgroup
    '***************************************************************************************
    Private Sub tabgrpMain_PageCloseRequest(ByVal tg As TabbedGroups, ByVal e As TGCloseRequestEventArgs) Handles tabgrpMain.PageCloseRequest
        ' A hosted form is closed through its own Close so it can refuse. If it is still open
        ' afterwards, the tab close is cancelled and the page keeps its control. Exceptions while
        ' closing are swallowed, and the page is then detached anyway.
        Try
            Dim frm As frmPWStdForm = TryCast(Me.GetControlForTabPage(e.TabPage), frmPWStdForm)
            If Not frm Is Nothing Then
                frm.Close()
                If Not frm.IsClosed Then
                    e.Cancel = True
                    Exit Sub
                Else
                    frm.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try
        ' The page is detached from its control, and the layout is recounted with IgnoreOneWindow
        ' True because the closing page is still counted. Closing the last page therefore hides
        ' the group.
        e.TabPage.Control = Nothing
        Me.UpdateTabManager(True)

    End Sub

    Private Sub tabgrpMain_PageLoading(ByVal tg As TabbedGroups, ByVal e As TGPageLoadingEventArgs) Handles tabgrpMain.PageLoading
        ' Restoring a page from a saved layout is delegated to clsProfile, which reads from the
        ' page's XML input.
        clsProfile.OnLoadTabPage(e.XmlIn, e.TabPage)
    End Sub

    Private Sub tabgrpMain_PageSaving(ByVal tg As TabbedGroups, ByVal e As TGPageSavingEventArgs) Handles tabgrpMain.PageSaving
        ' No page data is written through clsProfile for pages that have no hosted control.
        If Not e.TabPage.Control Is Nothing Then
            clsProfile.OnSaveTabPage(e.XmlOut, e.TabPage)
        End If
    End Sub

    Private Sub tabgrpMain_GlobalSaving(ByVal tg As TabbedGroups, ByVal xmlOut As System.Xml.XmlTextWriter) Handles tabgrpMain.GlobalSaving
        clsProfile.OnSaveTabbedCustomData(xmlOut)
    End Sub

    Private Sub tabgrpMain_GlobalLoading(ByVal tg As TabbedGroups, ByVal xmlIn As System.Xml.XmlTextReader) Handles tabgrpMain.GlobalLoading
        ' Loading global layout data makes the group visible regardless of how many pages the
        ' layout holds.
        Me.tabgrpMain.Visible = True
    End Sub

    Private Sub tabgrpMain_TabControlCreated(ByVal tg As TabbedGroups, ByVal tc As TabControl) Handles tabgrpMain.TabControlCreated

        ' Each tab control the group creates gets the same handlers. Headers are then recomputed
        ' whenever its tab area resizes or its page list changes, and focus is pushed into the
        ' selected page's control.
        AddHandler tc.TabsAreaRectChanged, AddressOf TabControl_TabsAreaRectChanged
        AddHandler tc.PageGotFocus, AddressOf TabControl_PageGotFocus
        With tc.TabPages
            AddHandler .Inserted, AddressOf TabPages_Inserted
            AddHandler .Removing, AddressOf TabPages_Removing
            AddHandler .Removed, AddressOf TabPages_Removed
            AddHandler .Cleared, AddressOf TabPages_Cleared
        End With

        ' These starting values match the wide-header branch of ShrinkTabPages (shrink to fit, no
        ' width cap), which switches them only when pages become too narrow.
        tc.TextTips = True
        tc.ShrinkPagesToFit = True
        tc.MaximumHeaderWidth = -1
    End Sub

    Private Sub tabgrpMain_TabControlRemoved(ByVal tg As TabbedGroups, ByVal tc As TabControl) Handles tabgrpMain.TabControlRemoved
        ' Unhooks exactly the handlers added in tabgrpMain_TabControlCreated, so a removed control
        ' no longer triggers ShrinkTabPages or focus handling. The two lists must be kept in sync.
        RemoveHandler tc.TabsAreaRectChanged, AddressOf TabControl_TabsAreaRectChanged
        RemoveHandler tc.PageGotFocus, AddressOf TabControl_PageGotFocus
        With tc.TabPages
            RemoveHandler .Inserted, AddressOf TabPages_Inserted
            RemoveHandler .Removing, AddressOf TabPages_Removing
            RemoveHandler .Removed, AddressOf TabPages_Removed
            RemoveHandler .Cleared, AddressOf TabPages_Cleared
        End With
    End Sub


    Private Sub tabgrpMain_PageChanged(ByVal tg As TabbedGroups, ByVal tp As TabPage) Handles tabgrpMain.PageChanged
        ' Every change of selected page is passed on to TrackProjectNode.
        TrackProjectNode(tp)
    End Sub

    '***************************************************************************************

    ''' <summary>
    ''' Handler um sicherzustellen dass ein Tab immer den focus haben kann
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Bug 2433
    ''' </remarks>
    Private Sub TabControl_PageGotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' When focus lands on a tab control, it is pushed into the control hosted by the selected
        ' page, unless that control already contains focus. Nothing happens if no control is found
        ' for the page.
        Dim tabContainingTheControlThatHasTheFocus As TabControl = TryCast(sender, TabControl)
        If tabContainingTheControlThatHasTheFocus IsNot Nothing Then
            Dim controlThatShouldHaveTheFocus As Control = GetControlForTabPage(tabContainingTheControlThatHasTheFocus.SelectedTab)
            If (controlThatShouldHaveTheFocus IsNot Nothing AndAlso Not controlThatShouldHaveTheFocus.ContainsFocus) Then
                controlThatShouldHaveTheFocus.Focus()
            End If
        End If
    End Sub

    Private Sub TabControl_TabsAreaRectChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A resized tab strip changes the width available to each header, so titles are
        ' recomputed.
        ShrinkTabPages()
    End Sub

    Private Sub TabPages_Inserted(ByVal index As Integer, ByVal value As Object)
        ' An added page narrows every header in that control, so titles are recomputed.
        ShrinkTabPages()
    End Sub

    Private Sub TabPages_Removing(ByVal index As Integer, ByVal value As Object)
        ' Before a page other than the first is removed, the page to its left in the same leaf is
        ' selected. Removing the first page leaves the selection alone, and exceptions are ignored
        ' so the removal still goes ahead.
        If index > 0 Then
            Try
                Dim tp As TabPage = CType(value, TabPage)
                If Not tp Is Nothing Then
                    Dim leaf As TabGroupLeaf = Me.tabgrpMain.LeafForPage(CType(value, TabPage))
                    If Not leaf Is Nothing Then leaf.TabControl.SelectedIndex = index - 1
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub TabPages_Removed(ByVal index As Integer, ByVal value As Object)
        ' Remaining headers may widen after a removal, so titles are recomputed.
        ShrinkTabPages()
    End Sub

    Private Sub TabPages_Cleared()
        ' A cleared collection also resets the shrink mode through ShrinkTabPages.
        ShrinkTabPages()
    End Sub

    ''' <summary>
    ''' For each leaf, decides whether headers fit at full width and derives a per-page width pw. It
    ''' then rebuilds the title of every page hosting a frmPWStdForm from the form's caption and
    ''' device caption, cutting the caption to fit. It is Public, so it can also be called outside
    ''' the tab handlers.
    ''' </summary>
    Public Sub ShrinkTabPages()
        Try
            PWUtil5.PWDebug.TraceIn()
            Dim leaf As TabGroupLeaf = Nothing
            Dim tabContrl As TabControl = Nothing
            Dim tp As TabPage = Nothing

            Dim pw As Integer

            Do While GetNextLeaf(leaf)
                tabContrl = DirectCast(leaf.GroupControl, TabControl)
                ' Compares the width each page would get (tab area minus CTABCONTROLWIDTHOFFSET,
                ' divided by the page count) with CSHRINKMAXWIDTH. Below that, shrinking is turned
                ' off and headers are capped at CSHRINKMAXWIDTH. Otherwise shrinking is turned
                ' back on with no cap. The property checks skip resetting a mode that is already
                ' set.
                If (CType(tabContrl.TabsAreaRect.Width - CTABCONTROLWIDTHOFFSET, Double) / CType(tabContrl.TabPages.Count, Double)) < CSHRINKMAXWIDTH Then
                    If tabContrl.ShrinkPagesToFit Then
                        tabContrl.ShrinkPagesToFit = False
                        tabContrl.MaximumHeaderWidth = CSHRINKMAXWIDTH
                    End If
                    pw = CSHRINKMAXWIDTH
                Else
                    If tabContrl.ShrinkPagesToFit = False Then
                        tabContrl.ShrinkPagesToFit = True
                        tabContrl.MaximumHeaderWidth = -1
                    End If
                    ' pw is only recomputed when the control has pages, which avoids integer
                    ' division by zero. For example, a usable width of 600 with 4 pages gives pw =
                    ' 150.
                    If tabContrl.TabPages.Count > 0 Then
                        pw = CType((tabContrl.TabsAreaRect.Width - CTABCONTROLWIDTHOFFSET) / tabContrl.TabPages.Count, Integer)
                    End If
                End If

                For Each tp In tabContrl.TabPages
                    If TypeOf (GetControlForTabPage(tp)) Is frmPWStdForm Then
                        Dim frm As frmPWStdForm = CType(GetControlForTabPage(tp), frmPWStdForm)
                        If Not frm.TabPage Is Nothing Then
                            Dim caption As String = ""
                            Dim devicecaption As String = ""
                            If frm.GetCaptionParts(caption, devicecaption) Then
                                ' len estimates how many caption characters fit: the header width
                                ' less CTABHEADERWIDTHOFFSET, divided by the average symbol width,
                                ' then halved. For example, if a header fits 40 average symbols,
                                ' len is 20. A 15-character caption is then shown whole, and a
                                ' 30-character one is cut to 20 characters plus "... ".
                                Dim len As Integer = CType(((pw - CTABHEADERWIDTHOFFSET) / CAVERAGESYMBWIDTH) / 2, Integer)
                                If len >= caption.Length Then
                                    tp.Title = caption & " " & devicecaption
                                ElseIf len > CCAPTIONPART1MINLENGTH Then
                                    tp.Title = caption.Substring(0, len) & "... " & devicecaption
                                Else
                                    tp.Title = caption.Substring(0, CCAPTIONPART1MINLENGTH) & "... " & devicecaption
                                End If
                            Else
                                ' A form that does not split its caption shows its whole Text as
                                ' the tab title.
                                tp.Title = frm.Text
                            End If
                        End If
                    End If
                Next
            Loop

            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub


    Private Sub tabgrpMain_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles tabgrpMain.Enter
        SetSelectedPageColor(True)
    End Sub

    Private Sub tabgrpMain_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles tabgrpMain.Leave
        SetSelectedPageColor(False)
    End Sub

    ''' <summary>
    ''' Applies one selection colour to every page in every leaf. Enter and Leave pass Color.Empty
    ''' while the group has focus and SystemColors.Window once it loses it.
    ''' </summary>
    Private Sub SetSelectedPageColor(ByVal bFocused As Boolean)

        Dim clrCol As Color
        Dim leaf As TabGroupLeaf = Nothing
        Dim leafList As New Hashtable
        Dim tc As TabControl = Nothing

        clrCol = IIf(bFocused, Color.Empty, SystemColors.Window)

        Do While GetNextLeaf(leaf)

            ' Leaves already seen, keyed by Unique, stop the walk if the leaf sequence comes back
            ' round to an earlier leaf.
            If leafList.ContainsKey(leaf.Unique) Then
                Exit Do
            Else
                leafList.Add(leaf.Unique, leaf)
            End If

            tc = DirectCast(leaf.GroupControl, TabControl)

            For Each tp As TabPage In tc.TabPages
                tp.SelectTextBackColor = clrCol
                tp.SelectBackColor = clrCol
            Next
        Loop
    End Sub


#Region "Docking"

    ''' <summary>
    ''' Exposes the form's docking manager, read-only, to other code in the assembly.
    ''' </summary>
    Friend ReadOnly Property DockManager() As DockingManager
        Get
            Return m_DockingManager
        End Get
    End Property

    ''' <summary>
    ''' Invoke is used rather than BeginInvoke because the caller needs the created or reused
    ''' Content back. The call blocks until the UI thread has run IntAddContent.
    ''' </summary>
    Friend Function AddContent(ByRef ctrl As Control, ByRef ctrlinfo As ControlInfo, ByVal UniqueName As String, ByVal title As String, ByVal formIcon As Icon) As Content
        ' Calls on m_Thread run directly. Calls from any other thread are marshalled with Invoke.
        If (m_Thread Is Thread.CurrentThread) Then
            Return IntAddContent(ctrl, ctrlinfo, UniqueName, title, formIcon)
        Else
            Return CType(Me.Invoke(Me.m_AddContentDelegate, New Object() {ctrl, ctrlinfo, UniqueName, title, formIcon}), Content)
        End If
    End Function

    ''' <summary>
    ''' Finds a content by UniqueName or creates one, then places it. A new content takes its size
    ''' and position from ctrlinfo and is docked, auto-hidden or floated according to its DockState.
    ''' An existing content is shown again and given the new control, title and icon. A Nothing ctrl
    ''' registers or keeps the content without showing it. Returns Nothing if any step throws.
    ''' </summary>
    Private Function IntAddContent(ByRef ctrl As Control, ByRef ctrlinfo As ControlInfo, ByVal UniqueName As String, ByVal title As String, ByVal formIcon As Icon) As Content
        Dim tcnt As Content = Nothing

        Try
            PWUtil5.PWDebug.TraceIn()
            Dim cnt As Content = Nothing

            Dim bIsShowMsg As Boolean
            bIsShowMsg = Not (ctrl Is Nothing)
            ' A Label stands in for a missing control so the content always has one. The same
            ' Label placeholder marks hidden contents in IntRemoveContent and RemoveEmptyContents.
            If ctrl Is Nothing Then
                ctrl = New Windows.Forms.Label
            End If

            'versuchen Content zu finden
            For Each v As Content In Me.m_DockingManager.Contents
                ' An empty UniqueName never matches, so each call with one creates a separate
                ' content.
                If v.UniqueName = UniqueName And Not v.UniqueName = "" Then
                    cnt = v
                    Exit For
                End If
            Next

            If cnt Is Nothing Then

                cnt = Me.m_DockingManager.Contents.Add(ctrl)
                cnt.UniqueName = UniqueName
                cnt.Title = title
                cnt.FullTitle = title
                cnt.Icon = formIcon

                ' Zero in ctrlinfo means not set: a missing width or height becomes 200, and a
                ' missing left or top becomes 150. For example, Width 0 and Height 300 give a 200
                ' by 300 content.
                Dim size As New Size(CType(IIf(ctrlinfo.Width <> 0, ctrlinfo.Width, 200), Integer), CType(IIf(ctrlinfo.Height <> 0, ctrlinfo.Height, 200), Integer))
                cnt.DisplaySize = size
                cnt.FloatingSize = size
                cnt.AutoHideSize = size
                cnt.DisplayLocation = New Point(CType(IIf(ctrlinfo.Left <> 0, ctrlinfo.Left, 150), Integer), CType(IIf(ctrlinfo.Top <> 0, ctrlinfo.Top, 150), Integer))


                ' Floating contents are pulled back onto the primary screen, but this check is
                ' skipped while a layout is loading.
                If (ctrlinfo.DockState = State.Floating And Not Me.LayoutIsLoading) Then
                    Me.BringContentToVisibleArea(cnt)
                End If

                If bIsShowMsg Then

                    Dim bIsAdded As Boolean = False
                    ' A docked, non-auto-hidden content joins the first zone found whose state
                    ' equals its DockState, appended after that zone's existing windows. Contents
                    ' with the same state therefore share one zone.
                    If (CType(ctrlinfo.DockState, Integer) <> 0) And Not ctrlinfo.IsAutoHidden Then
                        For Each cntOtherContent As Content In Me.m_DockingManager.Contents
                            If Not (cntOtherContent.ParentWindowContent Is Nothing) AndAlso _
                                Not (DirectCast(cntOtherContent.ParentWindowContent, Window).ParentZone Is Nothing) AndAlso _
                                DirectCast(cntOtherContent.ParentWindowContent, Window).ParentZone.State = ctrlinfo.DockState Then
                                'andockbare Zone gefunden...
                                Me.m_DockingManager.AddContentToZone(cnt, DirectCast(cntOtherContent.ParentWindowContent, Window).ParentZone, DirectCast(cntOtherContent.ParentWindowContent, Window).ParentZone.Windows.Count)
                                bIsAdded = True
                                Exit For
                            End If
                        Next

                    End If
                    ' With no matching zone, or for auto-hidden contents, the content is added in
                    ' its own state and then toggled into auto-hide when requested.
                    If Not bIsAdded Then
                        Me.m_DockingManager.AddContentWithState(cnt, ctrlinfo.DockState)
                        If ctrlinfo.IsAutoHidden Then
                            Me.m_DockingManager.ToggleContentAutoHide(cnt)
                        End If
                    End If
                Else
                    'hiddenform wird wegen resize angezeigt und ist auf load in profile gesetzt
                End If

            Else
                ' On the reuse path, ShowContent brings the content back, and one that ends up
                ' floating is pulled back on screen. The new control, title and icon then replace
                ' the earlier ones, such as the Label placeholder left by IntRemoveContent.
                If bIsShowMsg Then
                    Me.m_DockingManager.ShowContent(cnt)
                    If Not cnt.IsDocked And Not cnt.IsAutoHidden And Not Me.LayoutIsLoading Then
                        Me.BringContentToVisibleArea(cnt)
                    End If

                    cnt.Control = ctrl
                    cnt.Title = title
                    cnt.FullTitle = title
                    cnt.Icon = formIcon
                Else
                    'hiddenform wird wegen resize angezeigt und ist auf load in profile gesetzt
                End If
            End If

            tcnt = cnt

            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try

        Return tcnt
    End Function

    ''' <summary>
    ''' BeginInvoke lets callers on other threads continue without waiting, since nothing is
    ''' returned.
    ''' </summary>
    Friend Sub ActivateContent(ByVal cnt As Content)
        If (m_Thread Is Thread.CurrentThread) Then
            IntActivateContent(cnt)
        Else
            Me.BeginInvoke(Me.m_ActivateContentDelegate, New Object() {cnt})
        End If
    End Sub
    ''' <summary>
    ''' Makes cnt the active content. It deactivates the current window, raises cnt, brings it into
    ''' view if auto-hidden, and focuses its control or, without one, its parent window. It then
    ''' repaints that window.
    ''' </summary>
    Private Sub IntActivateContent(ByVal cnt As Content)
        Try
            PWUtil5.PWDebug.TraceIn()

            Me.DeactivateActiveWindow()

            cnt.BringToFront()

            Me.m_DockingManager.BringAutoHideIntoView(cnt)

            If Not cnt.Control Is Nothing Then
                cnt.Control.Focus()
            Else
                cnt.ParentWindowContent.Focus()
            End If

            cnt.ParentWindowContent.Refresh()
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' neuanzeigen mit neuer position wenn nicht mehr auf anzeigeplatz
    ''' </summary>
    ''' <param name="cnt"></param>
    ''' <remarks></remarks>
    Private Sub BringContentToVisibleArea(ByVal cnt As Content)
        Try
            PWUtil5.PWDebug.TraceIn()
            ' Only the primary screen's working area is considered, with a 30-pixel margin on each
            ' axis. On a 1920-wide area, a content at X 1900 moves to 1890. One whose right edge
            ' lies left of X 30 moves to X 30. A negative Y becomes 30.
            Dim point As New Point(cnt.DisplayLocation.X, cnt.DisplayLocation.Y)
            If point.X + 30 > Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
                point.X = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - 30
            ElseIf point.X + cnt.FloatingSize.Width - 30 < 0 Then
                point.X = 30
            End If

            If point.Y + 30 > Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
                point.Y = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 30
            ElseIf point.Y < 0 Then
                point.Y = 30
            End If

            Dim frmCnt As Windows.Forms.Form
            ' Only a changed position is applied. A content shown in a window moves its hosting
            ' form; otherwise the new DisplayLocation is stored for when the content is next
            ' shown.
            If cnt.DisplayLocation.X <> point.X Or cnt.DisplayLocation.Y <> point.Y Then
                If Not cnt.ParentWindowContent Is Nothing Then
                    frmCnt = cnt.ParentWindowContent.FindForm()
                    If Not frmCnt Is Nothing Then
                        frmCnt.Location = New Point(point.X, point.Y)
                    End If
                Else
                    cnt.DisplayLocation = New Point(point.X, point.Y)
                End If
            End If


            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Marshalled with BeginInvoke like ActivateContent, so callers on other threads do not wait
    ''' for the hide.
    ''' </summary>
    Friend Sub RemoveContent(ByVal cnt As Content)
        If (m_Thread Is Thread.CurrentThread) Then
            IntRemoveContent(cnt)
        Else
            Me.BeginInvoke(Me.m_RemoveContentDelegate, New Object() {cnt})
        End If
    End Sub

    ''' <summary>
    ''' Hides the content but keeps it in Contents with a Label placeholder. IntAddContent can then
    ''' find it again by UniqueName, and RemoveEmptyContents treats it as empty.
    ''' </summary>
    Private Sub IntRemoveContent(ByVal cnt As Content)
        Try
            PWUtil5.PWDebug.TraceIn()
            'dialog sind immer Modal...mann kann den hide
            Me.m_DockingManager.HideContent(cnt)
            cnt.Control = New Windows.Forms.Label
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Muss am Ende aller ProcDefinitionen als letzter Befehl ausgeführt werden
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveEmptyContents()
        Try
            PWUtil5.PWDebug.TraceIn()
            Dim tcnt As Content
            ' Walks Contents from last to first by index, and no entry is removed, only hidden. A
            ' Nothing control gets the Label placeholder, a content already holding a Label is
            ' hidden, and any other floating content is pulled back on screen.
            For i As Integer = Me.m_DockingManager.Contents.Count To 1 Step -1
                tcnt = Me.m_DockingManager.Contents(i - 1)
                If tcnt.Control Is Nothing Then
                    Me.m_DockingManager.HideContent(tcnt)
                    tcnt.Control = New Windows.Forms.Label
                ElseIf TypeOf tcnt.Control Is System.Windows.Forms.Label Then
                    Me.m_DockingManager.HideContent(tcnt)
                Else
                    If Not tcnt.IsDocked And Not tcnt.IsAutoHidden Then
                        'ohni neuanzeigen mit neuer position wenn nicht mehr auf anzeigeplatz
                        Me.BringContentToVisibleArea(tcnt)
                    End If

                End If
            Next
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes over the library's own hide. A hosted frmPWStdForm is asked to close and can refuse,
    ''' which cancels the hide. Otherwise the handler hides the content itself, swaps in the Label
    ''' placeholder and cancels the pending event, so the content stays registered for reuse by
    ''' UniqueName. Exceptions from closing are ignored.
    ''' </summary>
    Private Sub m_DockingManager_ContentHiding(ByVal c As Content, ByVal cea As System.ComponentModel.CancelEventArgs) Handles m_DockingManager.ContentHiding
        Try
            PWUtil5.PWDebug.TraceIn()
            Try
                Dim frm As frmPWStdForm = TryCast(c.Control, frmPWStdForm)
                If Not frm Is Nothing Then
                    frm.Close()
                    If Not frm.IsClosed Then
                        cea.Cancel = True
                        Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try
            Me.m_DockingManager.HideContent(c)
            c.Control = New Windows.Forms.Label
            cea.Cancel = True

            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub m_DockingManager_ContextMenu(ByVal cc As Crownwood.DotNetMagic.Docking.ContentCollection, ByVal cms As System.Windows.Forms.ContextMenuStrip, ByVal cea As System.ComponentModel.CancelEventArgs) Handles m_DockingManager.ContextMenu
        ' Cancelling every request suppresses the docking manager's context menu.
        cea.Cancel = True
    End Sub

    Private Sub m_DockingManager_LoadCustomConfig(ByVal xmlIn As System.Xml.XmlTextReader) Handles m_DockingManager.LoadCustomConfig
        Try
            PWUtil5.PWDebug.TraceIn()
            ' Custom docking data stored with a layout is read here and written in
            ' SaveCustomConfig, both through clsProfile.
            clsProfile.OnLoadDockingCustomData(xmlIn)
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub m_DockingManager_SaveCustomConfig(ByVal xmlOut As System.Xml.XmlTextWriter) Handles m_DockingManager.SaveCustomConfig
        Try
            PWUtil5.PWDebug.TraceIn()
            clsProfile.OnSaveDockingCustomData(xmlOut)
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub m_DockingManager_ContentHidden(ByVal c As Content, ByVal cea As EventArgs) Handles m_DockingManager.ContentHidden

        Try
            PWUtil5.PWDebug.TraceIn()
            ' After a content is hidden, focus returns to the main form unless the form is
            ' disposed, already holds focus or cannot take it.
            If Not Me.IsDisposed AndAlso Not Me.ContainsFocus AndAlso Me.CanFocus Then
                Me.Focus()
            End If
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub m_DockingManager_ContentAutoHideOpening(ByVal c As Content, ByVal cea As EventArgs) Handles m_DockingManager.ContentAutoHideOpening
        ' An auto-hidden content that slides open takes focus at once, on its control or, without
        ' one, on its parent window.
        If Not c.Control Is Nothing Then
            c.Control.Focus()
        Else
            c.ParentWindowContent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the window for a source and interface type and starts showing it. It
    ''' returns the window id, or "" when nothing is shown. Project nodes and add-in kernels are
    ''' skipped while DefaultViewFlag is set.
    ''' </summary>
    Friend Function ShowWindow(ByVal result As PWUtil5.AsyncResult(Of String), ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal ctrl As IQuaneVelControl) As String
        Dim window As IQuaneVelWindow = Nothing
        Dim ret As String = ""
        Try
            PWUtil5.PWDebug.TraceIn()
            'Nur auf das AusführungsFenster reagieren, wenn Projekt angezeigt werden soll
            Dim bRet As Boolean = False
            ' The empty branch is the skipped case: bRet stays False and ret stays "".
            If modGlobalVariables.DefaultViewFlag = True And (TypeOf src Is IQuaneVelProjectNode Or TypeOf src Is IQuaneVelAddinKernel) Then

            Else
                bRet = True
            End If
            If bRet Then
                window = Nothing
                If TypeOf src Is IQuaneVelControlInformation Then
                    With CType(src, IQuaneVelControlInformation)
                        ' The source may override typ and typinfo. Both are replaced only when it
                        ' returns a type value and a non-Nothing type info.
                        Dim ar As IAsyncResult = .BeginGetUserInterfaceInfo(typ, typinfo, Nothing, Nothing)
                        If Not ar Is Nothing Then
                            Dim uiTyp As QuaneVelUserInterfaceInformation = .EndGetUserInterfaceInfo(ar)
                            If Not uiTyp Is Nothing Then
                                If uiTyp.UiTyp.HasValue AndAlso uiTyp.UiTypInfo IsNot Nothing Then
                                    typ = uiTyp.UiTyp.Value
                                    typinfo = uiTyp.UiTypInfo
                                End If
                            End If
                        End If
                    End With
                End If
                ' A window is reused only when the source (by reference), typinfo and typ all
                ' match.
                For Each w As IQuaneVelWindow In modGlobalVariables.PWPOUiKernel.WindowCollection
                    If w.Source Is src AndAlso w.UiTypInfo = typinfo AndAlso w.UiTyp = typ Then
                        window = w
                        Exit For
                    End If
                Next

                If window Is Nothing Then
                    'Anlegen
                    ret = PWUtil5.clsGuid.GetGuid(False)
                    If Me.InvokeRequired Then
                        window = CType(Me.Invoke(New CreateWindowDelegate(AddressOf CreateWindow), New Object() {result, invokeid, ret, src, typ, typinfo, ctrl}), IQuaneVelWindow)
                    Else
                        window = CreateWindow(result, invokeid, ret, src, typ, typinfo, ctrl)
                    End If
                    If window Is Nothing Then
                        ret = ""
                    Else
                        modGlobalVariables.PWPO.AddWindow(invokeid, window)
                        window.BeginShow(invokeid, Nothing, Nothing)
                    End If
                Else
                    ' An existing window is shown again under this invokeid, and result, if given,
                    ' is completed here with its id. For new windows, result is passed to
                    ' CreateWindow instead.
                    ret = window.Id
                    window.BeginShow(invokeid, Nothing, Nothing)
                    If Not result Is Nothing Then
                        result.SetAsCompleted(ret, False)
                    End If
                End If
            End If
            PWUtil5.PWDebug.TraceOut()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try

        Return ret

    End Function

End Class
End Namespace
