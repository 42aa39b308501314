' A modal dialog that lists the known add-ins, lets the user load or unload the selected one, sets
' whether it loads on start, and opens its about or options window. OnLoad calls FillListView,
' which adds one row per add-in description and stores that description in the row's Tag. Each
' selection change runs UpdateSelectedItem, which reads registry state and the live wrapper to
' enable buttons and set the checkbox. m_ChangeBlocked is raised while controls are set in code,
' so the checkbox handler does not write that value back. FactoryShowDialog returns whether any
' load or unload succeeded.
Imports Microsoft.Win32
Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.EventArgs
Imports JALREFEN.Enumerations

Namespace QuaneVel
Public Class frmAddinManager
    Inherits PWUtil5.frmBaseForm

    'Member
    '''''''''''''''''''
    Private m_Changed As Boolean
    ''' <summary>
    ''' True while UpdateSelectedItem sets controls in code; the checkbox, load and unload handlers
    ''' return at once while it is set.
    ''' </summary>
    Private m_ChangeBlocked As Boolean
    ''' <summary>
    ''' Localized status texts for the third list column, filled by SetLanguage before the list is
    ''' built.
    ''' </summary>
    Private m_LoadedStr As String
    Private m_UnloadedStr As String
    Private m_ProtectedStr As String
    Private m_Language As PWUtil5.clsControlLanguageHelper

    'Class functions
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'the function return value is 'True' if there is a change
    Public Shared Function FactoryShowDialog(ByVal parent As IWin32Window) As Boolean
        ' m_Changed is read after ShowDialog returns but before the Using block disposes the form.
        Dim retval As Boolean = False
        ' With no owner given, the dialog is parented to MainForm.
        If parent Is Nothing Then
            parent = MainForm
        End If
        Using frm As New frmAddinManager
            frm.ShowDialog(parent)
            retval = frm.m_Changed
        End Using
        Return retval
    End Function

    'Constructors and destructor
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()
        MyBase.New()
        '
        'This call is required by the Windows Form Designer.
        ' HINWEIS: Der folgende Prozeduraufruf ist für den Windows Form-Designer erforderlich.
        ' Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        ' Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
        '
        'set font to system font
        Font = New Drawing.Font(SystemInformation.MenuFont, FontStyle.Regular)
        '
        'set language
        m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
        ' Must run before OnLoad, because FillListView builds the status column from the strings
        ' set here.
        Call SetLanguage()
    End Sub

    'private functions
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub SetLanguage()
        ' Applies the language to the form's controls, then looks up each status text by key,
        ' passing a German text as the second argument.
        Call m_Language.Update()
        '
        m_LoadedStr = m_Language.GetString("Loaded", "geladen")
        m_UnloadedStr = m_Language.GetString("Unloaded", "entladen")
        m_ProtectedStr = m_Language.GetString("Protected", "geschützt")
    End Sub

    ''' <summary>
    ''' The list is filled before the base OnLoad raises Load; an exception is shown instead of
    ''' being rethrown, so the dialog still opens.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()
            '
            Call FillListView()
            '
            PWUtil5.PWDebug.TraceOut()
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
        MyBase.OnLoad(e)
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        Call Me.Close()
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the load-on-start choice for the selected add-in.
    ''' </summary>
    Private Sub chkLoadOnStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoadOnStart.CheckedChanged
        If m_ChangeBlocked Then
            Exit Sub
        End If
        If lsvAddins.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        '
        Dim desc As clsAddinDesc = CType(lsvAddins.SelectedItems.Item(0).Tag, clsAddinDesc)
        Dim temp As Integer = CType(IIf(chkLoadOnStart.Checked, 1, 0), Integer)
        ' Writes 1 or 0 under PWADDIN_SETTINGS, with the add-in Id as the value name;
        ' UpdateSelectedItem reads this value before the add-in's own State.
        PWUtil5.clsRegistry.SetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "PWADDIN_SETTINGS", desc.Id, temp)
        '
        Exit Sub
    End Sub

    Private Sub btUnload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUnload.Click
        ' Static local that keeps its value between calls and guards against a second unload
        ' starting while one runs; every exit path resets it.
        Static blInUnload As Boolean
        If blInUnload Then
            Exit Sub
        End If
        blInUnload = True
        '
        Try
            PWUtil5.PWDebug.TraceIn()
            '
            If m_ChangeBlocked Then
                blInUnload = False
                Exit Sub
            End If
            If lsvAddins.SelectedItems.Count = 0 Then
                blInUnload = False
                Exit Sub
            End If
            '
            Dim lvItem As ListViewItem = lsvAddins.SelectedItems.Item(0)
            '
            If PWPO.GetAddinWrapper(lvItem.Tag.Id).UnloadAddin(False) Then
                m_Changed = True
                ' Replaces the whole status text, so a " / protected" suffix added by FillListView
                ' is not kept.
                lvItem.SubItems.Item(2).Text = m_UnloadedStr
                Call UpdateSelectedItem()
            End If
            '
            PWUtil5.PWDebug.TraceOut()
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
        ' Cleared even after an exception, so later clicks are not ignored.
        m_ChangeBlocked = False
        blInUnload = False
    End Sub

    Private Sub btLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLoad.Click
        ' Same re-entry guard as in btUnload_Click, kept separately for loading.
        Static blInLoad As Boolean
        If blInLoad Then
            Exit Sub
        End If
        blInLoad = True
        '
        Try
            PWUtil5.PWDebug.TraceIn()
            '
            If m_ChangeBlocked Then
                blInLoad = False
                Exit Sub
            End If
            '
            If lsvAddins.SelectedItems.Count = 0 Then
                blInLoad = False
                Exit Sub
            End If
            '
            Dim lvItem As ListViewItem = lsvAddins.SelectedItems.Item(0)
            '
            If LoadAddin(CType(lvItem.Tag, clsAddinDesc)) IsNot Nothing Then
                m_Changed = True
                lvItem.SubItems.Item(2).Text = m_LoadedStr
                Call UpdateSelectedItem()
            End If
            '
            PWUtil5.PWDebug.TraceOut()
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
        m_ChangeBlocked = False
        blInLoad = False
    End Sub

    ''' <summary>
    ''' Opens the about window of the selected, loaded add-in.
    ''' </summary>
    Private Sub btInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btInfo.Click
        Try
            PWUtil5.PWDebug.TraceIn()
            '
            If lsvAddins.SelectedItems.Count > 0 Then
                Dim lvi As ListViewItem = lsvAddins.SelectedItems.Item(0)
                Dim addin As clsAddinWrapper = PWPO.GetAddinWrapper(lvi.Tag.Id)
                Dim windowDisplayType As QuaneVelEnumWindowDisplayTyp
                '
                GetUserInterfaceProgId(addin.Addin, QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "", windowDisplayType, False)
                ' Dockable about windows are started with BeginStartApplication and awaited with
                ' EndStartApplication when a result comes back; every other type is shown as a
                ' modal window through the helper.
                If windowDisplayType = JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_DOCKABLE Then
                    Dim asr As IAsyncResult
                    asr = addin.Addin.BeginStartApplication(QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "", Nothing, Nothing)
                    If asr IsNot Nothing Then addin.Addin.EndStartApplication(asr)
                Else
                    Call PWUtil5.AsyncActionHelper.ShowModalWindow(PWPOUiKernel, addin.Addin, QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "", Nothing)
                End If
                '
            End If
            '
            PWUtil5.PWDebug.TraceOut()
            m_ChangeBlocked = False
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the options window of the selected add-in as a modal window; with no selection the
    ''' Exit Sub inside Try skips TraceOut.
    ''' </summary>
    Private Sub btOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOptions.Click
        Try
            PWUtil5.PWDebug.TraceIn()
            '
            If lsvAddins.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            '
            Dim lvi As ListViewItem = lsvAddins.SelectedItems.Item(0)
            Dim addin As clsAddinWrapper = PWPO.GetAddinWrapper(lvi.Tag.Id)
            '
            Call PWUtil5.AsyncActionHelper.ShowModalWindow(PWPOUiKernel, addin.Addin, QuaneVelEnumUserinterfaceType.PW_FRM_OPTIONS, "", Nothing)
            '
            PWUtil5.PWDebug.TraceOut()
            m_ChangeBlocked = False
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
    End Sub

    'Spezialisierte functions
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub FillListView()
        ' Keyed collection of every add-in description; the list shows its values in enumeration
        ' order.
        Dim addinDescriptions As Dictionary(Of String, clsAddinDesc)
        addinDescriptions = clsAddinWrapper.FactoryGetAddinDescriptions()
        Dim regPath As String = QuaneVelSystemInformation.LocalMachineRegistryPath
        Dim lvi As ListViewItem
        Dim state As Object
        Dim wrapper As clsAddinWrapper
        Dim addinName As String
        Dim blProt As Boolean
        Dim protStr As String
        Dim desc As clsAddinDesc
        '
        lsvAddins.Items.Clear()
        '
        If addinDescriptions.Count > 0 Then
            For Each desc In addinDescriptions.Values
                '
                'search state from base addin list
                wrapper = PWPO.GetAddinWrapper(desc.Id)
                addinName = desc.Name
                ' Name fallback: the description's Name, else the live add-in's Name unless it is
                ' "PW Object", else the Id. An add-in with an empty Name whose live object reports
                ' "PW Object" is shown by its Id.
                If addinName = "" AndAlso wrapper IsNot Nothing AndAlso TypeOf wrapper.Addin Is IQuaneVelInfomation Then
                    addinName = CType(wrapper.Addin, IQuaneVelInfomation).Name
                    If addinName = "PW Object" Then
                        addinName = ""
                    End If
                End If
                If addinName = "" Then
                    addinName = desc.Id
                End If
                blProt = desc.ProtectedFlag
                lvi = lsvAddins.Items.Add(addinName)
                lvi.SubItems.Add(desc.Manufacturer)
                protStr = CType(IIf(wrapper Is Nothing, m_UnloadedStr, m_LoadedStr), String)
                If blProt Then
                    ' A protected add-in shows, for example, "Loaded / Protected".
                    protStr &= " / " & m_ProtectedStr
                End If
                lvi.SubItems.Add(protStr)
                ' Later handlers cast this Tag back to clsAddinDesc or use its Id, so every row
                ' must carry one.
                lvi.Tag = desc
                '
            Next desc
            ' Selecting the first row raises SelectedIndexChanged, which calls UpdateSelectedItem;
            ' an empty list calls it directly so that every control is disabled.
            lsvAddins.Items.Item(0).Selected = True
        Else
            Call UpdateSelectedItem()
        End If
        '
    End Sub

    ''' <summary>
    ''' Sets the edit box, buttons and checkbox from the selected row, the live wrapper and the
    ''' registry.
    ''' </summary>
    Private Sub UpdateSelectedItem()
        Dim regPath As String = QuaneVelSystemInformation.LocalMachineRegistryPath
        Dim lvItem As ListViewItem
        Dim wrapper As clsAddinWrapper
        Dim blShow As Boolean
        Dim blUnlock As Boolean
        Dim blEnableOptions As Boolean
        Dim state As Object
        Dim blProtected As Boolean
        Dim desc As clsAddinDesc = Nothing
        '
        btUnload.Enabled = False
        btLoad.Enabled = False
        '
        If lsvAddins.SelectedItems.Count = 0 Then
            chkLoadOnStart.Enabled = False
            btInfo.Enabled = False
            btOptions.Enabled = False
            Exit Sub
        End If
        ' Keeps the Checked assignment at the end from writing the registry through
        ' chkLoadOnStart_CheckedChanged.
        m_ChangeBlocked = True
        '
        lvItem = lsvAddins.SelectedItems.Item(0)
        desc = CType(lvItem.Tag, clsAddinDesc)
        wrapper = PWPO.GetAddinWrapper(desc.Id)
        'check wrapper list
        state = PWUtil5.clsRegistry.GetRegValue(Registry.LocalMachine, regPath, "PWADDIN_SETTINGS", desc.Id, Nothing)
        If state Is Nothing Then
            'take state from base addin list
            state = PWUtil5.clsRegistry.GetRegValue(Registry.LocalMachine, desc.RegBasePath, desc.Id, "State", -1)
        End If
        '
        blProtected = PWUtil5.clsRegistry.GetRegValue(Registry.LocalMachine, desc.RegBasePath, desc.Id, "Protected", 0) = 0
        txtAddin.Text = lvItem.SubItems.Item(0).Text
        '
        If wrapper Is Nothing Then
            ' For an add-in not loaded, state -1 disables Load and the checkbox; state 0 or 1 with
            ' Protected 0 enables both.
            btLoad.Enabled = Not (state = -1) And blProtected
            blEnableOptions = Not (state = -1)
        Else
            ' A loaded add-in can be unloaded unless Protected is set, and it always counts as
            ' having options for the checkbox.
            btUnload.Enabled = blProtected
            blEnableOptions = True
        End If
        chkLoadOnStart.Enabled = blEnableOptions And blProtected

        Dim info As QuaneVelEnumWindowDisplayTyp
        If wrapper IsNot Nothing Then
            ' Info is enabled when the add-in names an about interface or its about window is
            ' dockable.
            blShow = GetUserInterfaceProgId(wrapper.Addin, QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "", info, False) <> ""
            If Not blShow Then
                blShow = info = QuaneVelEnumWindowDisplayTyp.ID_DOCKABLE
            End If
            ' Options needs a non-empty options interface; an add-in not loaded gets neither
            ' button.
            blUnlock = GetUserInterfaceProgId(wrapper.Addin, QuaneVelEnumUserinterfaceType.PW_FRM_OPTIONS, "", info, False) <> ""
        Else
            blShow = False
            blUnlock = False
        End If
        btInfo.Enabled = blShow
        btOptions.Enabled = blUnlock
        ' Only state 1 checks the box; 0 and -1 leave it unchecked.
        chkLoadOnStart.Checked = CType(state = 1, Boolean)
        '
        m_ChangeBlocked = False
    End Sub

    ''' <summary>
    ''' Also fires when the selection is cleared, and UpdateSelectedItem then disables the checkbox,
    ''' Info and Options.
    ''' </summary>
    Private Sub lsvAddins_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lsvAddins.SelectedIndexChanged

        Try
            PWUtil5.PWDebug.TraceIn()
            '
            Call UpdateSelectedItem()
            '
            PWUtil5.PWDebug.TraceOut()
            m_ChangeBlocked = False
        Catch exp As Exception
            PWUtil5.PWDebug.ShowException(exp)
        End Try
    End Sub

End Class
End Namespace
