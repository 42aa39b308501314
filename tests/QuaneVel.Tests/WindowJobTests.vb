Imports System.Reflection
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' Printing the project, the status bar's error indicator with its error log, the Window menu,
''' the Help menu, the dialog of an add-in's running action and its non-modal progress window.
''' </summary>
<Collection("Frame")>
Public Class WindowJobTests

    ''' <summary>
    ''' Type info of the project add-in's user-defined window that serves as the error log. The same
    ''' string is the key under which m_Frame.Window finds that window.
    ''' </summary>
    Private Const CERRORLOG As String = "####ERRORLOG####"
    ''' <summary>
    ''' Id of the add-in whose windows these tests open.
    ''' </summary>
    Private Const CPROJECTADDIN As String = "{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"
    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        ' Messages are answered OK in this class; the missing help file's message is one of them.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_OK
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    Private Function PrintWindow() As IQuaneVelWindow
        ' A print window is any window other than the main form that contains a ctrlPWPrint.
        ' Nothing is returned when no such window is open.
        Return m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.FirstOrDefault(Function(w) w IsNot modGlobalVariables.MainForm AndAlso Controls(Of QuaneVel.Print.ctrlPWPrint)(CType(w, Control)).Any))
    End Function

    <Fact>
    Public Sub PrintShowsTheProjectsDocumentThatIsSavedAsAFile()
        m_Frame.NewPlant()
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "&Drucken"))
        m_Frame.WaitFor(Function() PrintWindow() IsNot Nothing)

        Dim filename As String = m_Frame.TempFile("print.txt")
        ' SaveToFile writes the shown document as text. One line must start with FT101, and one
        ' must mention the modem.
        m_Frame.OnGui(Sub() Controls(Of QuaneVel.Print.ctrlPWPrint)(CType(PrintWindow(), Control)).Single.SaveToFile(filename))
        Dim lines As String() = File.ReadAllLines(filename)
        Assert.Contains(lines, Function(l) l.StartsWith("FT101"))
        Assert.Contains(lines, Function(l) l.Contains("HART Modem"))
        ' Closing all windows here means later tests in the shared frame start without a print
        ' window.
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))
        m_Frame.WaitFor(Function() PrintWindow() Is Nothing)
    End Sub

    <Fact>
    Public Sub AnErrorLightsTheIndicatorWhoseErrorLogListsIt()
        ' The settings name the add-in whose window is the error log.
        m_Frame.SetValue("ErrorIndicator", "Addin", CPROJECTADDIN)
        ' UiTyp 0 and UiTypInfo CERRORLOG select which window of that add-in opens. The Restart
        ' that follows makes the start read the new settings.
        m_Frame.SetValue("ErrorIndicator", "UiTyp", 0)
        m_Frame.SetValue("ErrorIndicator", "UiTypInfo", CERRORLOG)
        m_Frame.Restart("")
        ' Raised on the GUI thread. The error is expected to land in the kernel's error list and
        ' to enable the main form's error timer.
        m_Frame.OnGui(Sub() PWDebug.ShowException(New InvalidOperationException("device gone")))
        Assert.Contains(Errors, Function(e) e.Contains("device gone"))
        m_Frame.WaitFor(Function() modGlobalVariables.MainForm.timError.Enabled)

        ' A double click on the indicator opens the error log.
        m_Frame.OnGui(Sub() GetType(ToolStripItem).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(modGlobalVariables.MainForm.stiError, New Object() {EventArgs.Empty}))
        m_Frame.WaitFor(Function() m_Frame.Window(CERRORLOG) IsNot Nothing)
        ' Column 2 of each error-log row holds the error text.
        Dim listed As String() = m_Frame.OnGui(Function() Controls(Of ListView)(CType(m_Frame.Window(CERRORLOG), Control)).Single.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).ToArray)
        Assert.Contains(listed, Function(t) t.Contains("device gone"))

        ' Its button clears the kernel's list.
        m_Frame.OnGui(Sub() Controls(Of Button)(CType(m_Frame.Window(CERRORLOG), Control)).Single.PerformClick())
        ' Clicking the log's only button must empty the kernel's error list, not just the view.
        Assert.Empty(Errors)
        ' Closes the error log so that the window does not carry over into other tests.
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))
    End Sub

    <Fact>
    Public Sub TheWindowMenuListsSwitchesAndClosesTheWindows()
        ' Opens a print window through the menu and the error log directly through the UI kernel,
        ' so two windows besides the project window are open.
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "&Drucken"))
        m_Frame.WaitFor(Function() PrintWindow() IsNot Nothing)
        m_Frame.OnGui(Sub() modGlobalVariables.PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), modGlobalVariables.PWPO.GetAddin(CPROJECTADDIN), QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, CERRORLOG, Nothing, Nothing))
        m_Frame.WaitFor(Function() m_Frame.Window(CERRORLOG) IsNot Nothing)

        ' The list names the open windows (each entry keeps its window's id); an entry shows its window.
        Dim ids As String() = m_Frame.OnGui(Function() MenuItem("&Fenster", "&Klassische Ansicht").Owner.Items.OfType(Of ToolStripMenuItem).Where(Function(m) m.Available AndAlso TypeOf m.Tag Is String).Select(Function(m) CStr(m.Tag)).ToArray)
        m_Frame.OnGui(Sub() CloseMenus())
        ' The print window's id must appear among the tags read above.
        Dim printid As String = m_Frame.OnGui(Function() PrintWindow.Id)
        Assert.Contains(printid, ids)
        Assert.Contains(m_Frame.OnGui(Function() m_Frame.Window(CERRORLOG).Id), ids)
        m_Frame.OnGui(Sub()
                          ' The entry is found by its Tag. The menus are closed first, and then
                          ' the entry is clicked.
                          Dim entry As ToolStripMenuItem = MenuItem("&Fenster", "&Klassische Ansicht").Owner.Items.OfType(Of ToolStripMenuItem).First(Function(m) Equals(m.Tag, printid))
                          CloseMenus()
                          entry.PerformClick()
                      End Sub)
        ' Clicking an entry makes its window the active one.
        m_Frame.WaitFor(Function() modGlobalVariables.MainForm.GetActiveWindow Is PrintWindow())
        ' Nächstes Fenster moves from the print window to the error log, which is expected next.
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Nächstes Fenster"))
        m_Frame.WaitFor(Function() modGlobalVariables.MainForm.GetActiveWindow Is m_Frame.Window(CERRORLOG))

        ' The classic view shows the windows as MDI children and back.
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Klassische Ansicht"))
        ' The first click turns the classic view on and checks its item. Fenster anordnen runs
        ' while the view is on, and the second click turns it off again.
        Assert.True(m_Frame.OnGui(Function() MenuItem("&Fenster", "&Klassische Ansicht").Checked))
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Fenster anordnen"))
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Klassische Ansicht"))
        Assert.False(m_Frame.OnGui(Function() MenuItem("&Fenster", "&Klassische Ansicht").Checked))
        m_Frame.OnGui(Sub() CloseMenus())

        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))
        ' Closing all windows removes both the print window and the error log.
        m_Frame.WaitFor(Function() PrintWindow() Is Nothing AndAlso m_Frame.Window(CERRORLOG) Is Nothing)
        ' The project window stays open after Alle Fenster schließen.
        Assert.NotNull(m_Frame.Window(clsFrameFixture.CPROJECTWINDOW))
    End Sub

    <Fact>
    Public Sub HelpShowsTheAboutBoxAndReportsTheMissingHelpFile()
        ' Modal returns the frmAbout it handled, and the handler closes it.
        Dim about As frmAbout = modFrameJobs.Modal(Of frmAbout)(m_Frame, Sub() ClickOpened("&Hilfe", "Info &über"), Sub(frm) m_Frame.OnGui(Sub() frm.Close()))
        Assert.NotNull(about)

        ' Cleared so that the single message asserted next can only come from Inhalt, when no help
        ' file is present.
        m_Frame.Messages.Clear()
        m_Frame.OnGui(Sub() ClickOpened("&Hilfe", "&Inhalt"))
        Assert.Single(m_Frame.Messages)
    End Sub

    ''' <summary>
    ''' An add-in's control that notes when it is told that its window shows.
    ''' </summary>
    Private Class ctrlShowNoted
        Inherits ctrlPWBase

        ''' <summary>
        ''' Set on the GUI thread by OnShow and polled from the test through WaitFor.
        ''' </summary>
        Public ShowNoted As Boolean

        Protected Overrides Sub OnShow()
            ShowNoted = True
        End Sub
    End Class

    <Fact>
    Public Sub AModalWindowTellsItsControlOfTheShowWhileItIsOpen()
        Dim ctrl As ctrlShowNoted = m_Frame.OnGui(Function() New ctrlShowNoted)
        ' The modal window is found as the form whose controls include ctrl. The handler waits for
        ' OnShow before it closes the form, so the show must be noted while the window is still
        ' open.
        modFrameJobs.Modal(m_Frame, Sub() modGlobalVariables.PWPOUiKernel.BeginShowModalWindow(clsGuid.GetGuid(False), modGlobalVariables.PWPO.GetAddin(CPROJECTADDIN), QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, "", Nothing, ctrl, False, Nothing, Nothing),
                           Function(f) Controls(Of Control)(f).Contains(ctrl),
                           Sub(f)
                               m_Frame.WaitFor(Function() ctrl.ShowNoted)
                               m_Frame.OnGui(Sub() f.Close())
                           End Sub)
    End Sub

    ''' <summary>
    ''' An add-in's action that runs until Finish is called.
    ''' </summary>
    Private Class clsRunningAction
        Implements IQuaneVelAsyncActionProvider

        ''' <summary>
        ''' Created by BeginStartAction and never completed there. The action keeps running until
        ''' the test calls SetAsCompleted.
        ''' </summary>
        Public Result As AsyncResult(Of Boolean)
        ''' <summary>
        ''' Only CancelAction sets this flag.
        ''' </summary>
        Public Cancelled As Boolean

        ''' <summary>
        ''' Declared for the interface and never raised.
        ''' </summary>
        Public Event MessageEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventMessageArgs) Implements IQuaneVelAsyncActionProvider.MessageEvent

        Public Function BeginStartAction(callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAsyncActionProvider.BeginStartAction
            ' Returned without being completed, so the kernel sees a running action.
            Result = New AsyncResult(Of Boolean)(callback, state)
            Return Result
        End Function

        Public Function EndStartAction(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAsyncActionProvider.EndStartAction
            ' Casts back to the AsyncResult created in BeginStartAction and ends it.
            Return CType(asyncResult, AsyncResult(Of Boolean)).EndInvoke()
        End Function

        ''' <summary>
        ''' Only records that cancelling was asked. The result is left running.
        ''' </summary>
        Public Sub CancelAction(asyncResult As IAsyncResult) Implements IQuaneVelAsyncActionProvider.CancelAction
            Cancelled = True
        End Sub

        Public ReadOnly Property Caption As String Implements IQuaneVelAsyncActionProvider.Caption
            Get
                Return "Running action"
            End Get
        End Property

        Public ReadOnly Property Id As String Implements IQuaneVelDescriptor.Id
            Get
                Return "{RUNNING-ACTION}"
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IQuaneVelDescriptor.Version
            Get
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property ObjectTyp As QuaneVelEnumObjectTyp Implements IQuaneVelDescriptor.ObjectTyp
            Get
                Return QuaneVelEnumObjectTyp.ID_PWADDIN
            End Get
        End Property
    End Class

    <Fact>
    Public Sub DecliningToCancelARunningActionKeepsItsDialogUntilTheActionEnds()
        Dim action As New clsRunningAction
        ' Started from the test thread. The kernel is expected to show a frmAsyncAction for the
        ' single provider.
        Dim ar As IAsyncResult = modGlobalVariables.PWPOUiKernel.BeginStartAsyncAction(clsGuid.GetGuid(False), "Action", New System.Collections.ObjectModel.ReadOnlyCollection(Of IQuaneVelAsyncActionProvider)({action}), Nothing, Nothing)
        Dim frm As frmAsyncAction = Nothing
        ' Each poll looks for a visible frmAsyncAction and returns true once the action has also
        ' been started.
        m_Frame.WaitFor(Function()
                            frm = Application.OpenForms.OfType(Of frmAsyncAction).FirstOrDefault(Function(f) f.Visible)
                            Return frm IsNot Nothing AndAlso action.Result IsNot Nothing
                        End Function)

        ' Abbruch, and the question whether to cancel answered with Abbrechen.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL
        ' Cleared so that the single message asserted next is the question asked by Abbruch.
        m_Frame.Messages.Clear()
        m_Frame.OnGui(Sub() frm.btCancel.PerformClick())
        Assert.Single(m_Frame.Messages)
        ' A dialog that is closing ends at the next message it gets, here a timer's.
        Dim ticked As Boolean = False
        ' The timer is created on the GUI thread, so its Tick passes through the same message loop
        ' as the dialog. A dialog that was closing would be gone by the time ticked becomes True.
        Dim ticker As Timer = m_Frame.OnGui(Function()
                                                Dim t As New Timer With {.Interval = 10}
                                                AddHandler t.Tick, Sub() ticked = True
                                                t.Start()
                                                Return t
                                            End Function)
        m_Frame.WaitFor(Function() ticked)
        m_Frame.OnGui(Sub() ticker.Dispose())
        ' The dialog is still shown and the action is unfinished, because the Cancel answer
        ' declined the cancelling.
        Assert.True(m_Frame.OnGui(Function() frm.Visible))
        Assert.False(ar.IsCompleted)

        ' Completing the result by hand lets EndStartAsyncAction return the action's True.
        ' Cancelled stays False because CancelAction was never called.
        action.Result.SetAsCompleted(True, False)
        Assert.True(modGlobalVariables.PWPOUiKernel.EndStartAsyncAction(ar))
        Assert.False(action.Cancelled)
    End Sub

    <Fact>
    Public Sub AProgressWindowClosedBeforeAnyProgressLeavesNoBarInTheMainWindow()
        ' Sets the Options check box that decides whether a progress window is shown, then
        ' confirms the dialog with OK.
        Dim showProgressWindow As Action(Of Boolean) = Sub(value) modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   frm.chkShowProgressWindow.Checked = value
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
        ' Counts the ctrlProgress bars in the main window, read on the GUI thread.
        Dim progressBars As Func(Of Integer) = Function() m_Frame.OnGui(Function() Controls(Of ctrlProgress)(modGlobalVariables.MainForm).Count)
        showProgressWindow(True)
        Try
            Dim ui As IQuaneVelUIKernel = modGlobalVariables.PWPOUiKernel
            ' Opens a non-modal progress window for the project add-in and returns its window id.
            ' The id is used below to find the window.
            Dim wndid As String = ui.EndShowNonModalProgressWindow(ui.BeginShowNonModalProgressWindow(clsGuid.GetGuid(False), ui.GetAddin(CPROJECTADDIN), "Scan", Nothing, Nothing))
            m_Frame.WaitFor(Function() progressBars() = 1)
            Dim win As IQuaneVelWindow = m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.First(Function(w) CType(w, IQuaneVelDescriptor).Id = wndid))

            ' Unloads the window before any progress has been reported to it.
            Assert.True(win.EndUnload(win.BeginUnload(clsGuid.GetGuid(False), Nothing, Nothing)))

            ' The bar added for the progress window must disappear again from the main window.
            m_Frame.WaitFor(Function() progressBars() = 0)
        Finally
            ' Always turns the option off again, so that later tests in the shared frame see it
            ' off.
            showProgressWindow(False)
        End Try
    End Sub

End Class
