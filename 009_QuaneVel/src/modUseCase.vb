' Carries out user commands on plant nodes and project (device) nodes. Most commands first ask for
' confirmation through ShowMessage and then start an asynchronous operation on SOLRIREL, PWPO or
' PWPOUiKernel, each with a fresh GUID. They return without waiting for the operation to finish.
' The plant-tree commands recurse depth-first over Children and act on each node's ProjectNode. A
' second group of helpers calls a Begin method and then the matching End method at once, so those
' helpers block. Diagnosis scans are refused while CheckIfDiagnosisScanIsActive reports a running
' scan.
Option Strict Off


Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Imports JALREFEN
Imports JALREFEN.Enumerations
Imports JALREFEN.JALREFENKernel
Imports JALREFEN.Classes
Imports JALREFEN.Interfaces
Imports JALREFEN.EventArgs
Imports PWUtil5

Imports QuaneVel.modGlobalVariables
Imports QuaneVel.modMessage
Namespace QuaneVel
Module modUseCase

    ''' <summary>
    ''' Only starts the add. The new node does not exist yet when this returns, and parentnode is
    ''' passed in two argument positions.
    ''' </summary>
    Public Sub AddPlantNode(ByVal parentnode As JALREFEN.Interfaces.IQuaneVelPlantNode)


        ' Neuen Knoten anlegen
        SOLRIREL.Plant.BeginAddPlantNode(PWUtil5.clsGuid.GetGuid(False), parentnode, parentnode, "", Nothing, Nothing, Nothing, Nothing)
        Return

    End Sub

    ''' <summary>
    ''' Does nothing when node is Nothing. When verbose is set, only an explicit No answer cancels;
    ''' any other return value from ShowMessage goes on to the removal.
    ''' </summary>
    Public Sub DeletePlantNode(node As JALREFEN.Interfaces.IQuaneVelPlantNode, ByVal verbose As Boolean)

        If node Is Nothing Then
            Return
        End If

        ' Sicherheitsabfrage
        If verbose AndAlso
            ShowMessage(MSG_REMOVE_PLANTNODE, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_YESNO Or JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_QUESTION, 0, node.Caption) =
            JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_NO Then
            Return
        End If

        ' The removal is asynchronous, so the node may still be in the tree right after this call.
        SOLRIREL.Plant.BeginRemovePlantNode(PWUtil5.clsGuid.GetGuid(False), node, Nothing, Nothing)
        Return

    End Sub

    ''' <summary>
    ''' Clears the icon by passing Nothing as the icon to BeginSetIcon. It uses the same Nothing
    ''' check and confirmation rule as DeletePlantNode, with its own message.
    ''' </summary>
    Public Sub DeletePlantIcon(node As JALREFEN.Interfaces.IQuaneVelPlantNode, ByVal verbose As Boolean)

        If node Is Nothing Then
            Return
        End If

        ' Sicherheitsabfrage
        If verbose AndAlso
            ShowMessage(MSG_REMOVE_PLANTICON, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_YESNO Or JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_QUESTION, 0, node.Caption) =
            JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_NO Then
            Return
        End If

        node.BeginSetIcon(PWUtil5.clsGuid.GetGuid(False), Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Lets the user pick a .ico file. Cancelling the dialog changes nothing.
    ''' </summary>
    Public Sub AddPlantIcon(node As JALREFEN.Interfaces.IQuaneVelPlantNode)

        Dim icon As System.Drawing.Icon = Nothing
        If node Is Nothing Then
            Return
        End If

        Dim fd As New System.Windows.Forms.OpenFileDialog()

        fd.Filter = "Icon Files (*.ICO)|*.ICO"

        If (fd.ShowDialog = DialogResult.OK) Then

            ' A file that cannot be loaded as an Icon is ignored silently: the exception is
            ' swallowed, icon stays Nothing, and the check below skips the update.
            Try
                icon = New System.Drawing.Icon(fd.FileName)
            Catch ex As Exception
            End Try

            If Not icon Is Nothing Then
                node.BeginSetIcon(PWUtil5.clsGuid.GetGuid(False), icon, Nothing, Nothing)
            End If

        End If

        fd.Dispose()
        fd = Nothing

    End Sub

    ''' <summary>
    ''' Walks the plant subtree depth-first. For each node whose ProjectNode has a catalogue object
    ''' that supports ID_UPLOAD, it starts an upload by project id. Children are visited even when
    ''' the node itself did not qualify. node must not be Nothing, because ProjectNode is read
    ''' before any check.
    ''' </summary>
    Public Sub UploadPlantDevices(node As JALREFEN.Interfaces.IQuaneVelPlantNode)

        Dim res As System.IAsyncResult
        Dim nd As JALREFEN.Interfaces.IQuaneVelProjectNode = node.ProjectNode
        Dim catalognod As JALREFEN.Interfaces.IQuaneVelCatalogueNode
        Dim i As Integer

        If Not nd Is Nothing Then
            catalognod = nd.CatalogueObject
            If (Not catalognod Is Nothing) AndAlso
                catalognod.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_UPLOAD) Then

                ' The IAsyncResult is only stored in res and never ended, so each upload starts
                ' and the walk moves on without waiting.
                res = SOLRIREL.Project.BeginUploadNode(PWUtil5.clsGuid.GetGuid(False), nd.Id, False, True, Nothing, Nothing)

            End If
        End If

        For i = 0 To node.Children.Count - 1
            UploadPlantDevices(node.Children.Item(i))
        Next i


    End Sub

    ''' <summary>
    ''' Follows the same walk as UploadPlantDevices, but gated on ID_DOWNLOAD and starting a
    ''' download. Downloads are not awaited either.
    ''' </summary>
    Public Sub DownloadPlantDevices(node As JALREFEN.Interfaces.IQuaneVelPlantNode)

        Dim res As System.IAsyncResult
        Dim nd As JALREFEN.Interfaces.IQuaneVelProjectNode = node.ProjectNode
        Dim catalognod As JALREFEN.Interfaces.IQuaneVelCatalogueNode
        Dim i As Integer

        If Not nd Is Nothing Then
            catalognod = nd.CatalogueObject
            If (Not catalognod Is Nothing) AndAlso
                catalognod.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_DOWNLOAD) Then

                res = SOLRIREL.Project.BeginDownloadNode(PWUtil5.clsGuid.GetGuid(False), nd.Id, False, True, Nothing, Nothing)

            End If
        End If

        For i = 0 To node.Children.Count - 1
            DownloadPlantDevices(node.Children.Item(i))
        Next i

    End Sub

    ''' <summary>
    ''' Follows the same depth-first pattern, gated on ID_CONNECT and starting a connect for each
    ''' qualifying project node.
    ''' </summary>
    Public Sub ConnectPlantDevices(node As JALREFEN.Interfaces.IQuaneVelPlantNode)
        Dim res As System.IAsyncResult
        Dim nd As JALREFEN.Interfaces.IQuaneVelProjectNode = node.ProjectNode
        Dim catalognod As JALREFEN.Interfaces.IQuaneVelCatalogueNode
        Dim i As Integer

        If Not nd Is Nothing Then
            catalognod = nd.CatalogueObject
            If (Not catalognod Is Nothing) AndAlso
                catalognod.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_CONNECT) Then

                res = SOLRIREL.Project.BeginConnectNode(PWUtil5.clsGuid.GetGuid(False), nd.Id, False, True, Nothing, Nothing)

            End If
        End If

        For i = 0 To node.Children.Count - 1
            ConnectPlantDevices(node.Children.Item(i))
        Next i

    End Sub

    ''' <summary>
    ''' Gated on ID_CONNECT, the same use case as ConnectPlantDevices. BeginDisconnectNode takes one
    ''' Boolean fewer than the connect call.
    ''' </summary>
    Public Sub DisconnectPlantDevices(node As JALREFEN.Interfaces.IQuaneVelPlantNode)
        Dim res As System.IAsyncResult
        Dim nd As JALREFEN.Interfaces.IQuaneVelProjectNode = node.ProjectNode
        Dim catalognod As JALREFEN.Interfaces.IQuaneVelCatalogueNode
        Dim i As Integer

        If Not nd Is Nothing Then
            catalognod = nd.CatalogueObject
            If (Not catalognod Is Nothing) AndAlso
                catalognod.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_CONNECT) Then

                res = SOLRIREL.Project.BeginDisconnectNode(PWUtil5.clsGuid.GetGuid(False), nd.Id, True, Nothing, Nothing)

            End If
        End If

        For i = 0 To node.Children.Count - 1
            DisconnectPlantDevices(node.Children.Item(i))
        Next i

    End Sub

    ''' <summary>
    ''' Runs the control's initialisation synchronously. It calls BeginInitialise and then
    ''' EndInitialise with that result straight away. It returns False when Begin gives no
    ''' IAsyncResult; otherwise it returns End's result.
    ''' </summary>
    Public Function InitializeControl(wnd As JALREFEN.Interfaces.IQuaneVelWindow,
                                      ctrl As JALREFEN.Interfaces.IQuaneVelControl,
                                      src As JALREFEN.Interfaces.IQuaneVelDescriptor,
                                      uityp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType,
                                      typinfo As Object) As Boolean

        Dim res As Boolean = False
        Dim asyncres As System.IAsyncResult

        asyncres = ctrl.BeginInitialise(wnd, src, uityp, typinfo, Nothing, Nothing)

        If Not asyncres Is Nothing Then
            res = ctrl.EndInitialise(asyncres)
        End If

        Return res

    End Function

    ''' <summary>
    ''' Uses the same synchronous Begin/End pattern as InitializeControl for unloading, with False
    ''' when no IAsyncResult is returned.
    ''' </summary>
    Public Function UnloadControl(ctrl As JALREFEN.Interfaces.IQuaneVelControl) As Boolean

        Dim res As Boolean = False
        Dim asyncres As System.IAsyncResult

        asyncres = ctrl.BeginUnload(Nothing, Nothing)

        If Not asyncres Is Nothing Then
            res = ctrl.EndUnload(asyncres)
        End If

        Return res

    End Function
    ''' <summary>
    ''' Returns Nothing rather than an empty collection when BeginGetMenu yields no IAsyncResult, so
    ''' callers must check for Nothing.
    ''' </summary>
    Public Function GetMenu(prjnode As JALREFEN.Interfaces.IQuaneVelProjectNode,
                            menutyp As JALREFEN.Enumerations.QuaneVelEnumMenuTyp) As ReadOnlyCollection(Of QuaneVelMenuItem)

        Dim res As ReadOnlyCollection(Of QuaneVelMenuItem) = Nothing
        Dim asyncres As System.IAsyncResult

        asyncres = prjnode.BeginGetMenu(menutyp, Nothing, Nothing)

        If Not asyncres Is Nothing Then
            res = prjnode.EndGetMenu(asyncres)
        End If

        Return res

    End Function
    ''' <summary>
    ''' Works like GetMenu, but asks the add-in and passes the project node the menu is for. It also
    ''' returns Nothing when there is no IAsyncResult.
    ''' </summary>
    Public Function GetAddinMenu(addin As JALREFEN.Interfaces.IQuaneVelAddinKernel,
                                 menutyp As JALREFEN.Enumerations.QuaneVelEnumMenuTyp,
                                 node As JALREFEN.Interfaces.IQuaneVelProjectNode) As ReadOnlyCollection(Of QuaneVelMenuItem)

        Dim res As ReadOnlyCollection(Of QuaneVelMenuItem) = Nothing
        Dim asyncres As System.IAsyncResult

        asyncres = addin.BeginGetMenu(menutyp, node, Nothing, Nothing)

        If Not asyncres Is Nothing Then
            res = addin.EndGetMenu(asyncres)
        End If

        Return res

    End Function

    ''' <summary>
    ''' Convenience overload: the display type and its supported flag are computed and then thrown
    ''' away.
    ''' </summary>
    Public Function GetUserInterfaceProgId(src As Object,
                                           typ As QuaneVelEnumUserinterfaceType,
                                           typinfo As Object) As String

        Dim windowdisplaytyp As QuaneVelEnumWindowDisplayTyp
        Dim windowdisplaytypsupported As Boolean

        Return GetUserInterfaceProgId(src, typ, typinfo, windowdisplaytyp, windowdisplaytypsupported)

    End Function

    ''' <summary>
    ''' Returns the AssemblyClassname from the UI information for typ and typinfo, or "" when there
    ''' is none.
    ''' </summary>
    Public Function GetUserInterfaceProgId(src As Object,
                                           typ As QuaneVelEnumUserinterfaceType,
                                           typinfo As Object,
                                           ByRef windowdisplaytyp As QuaneVelEnumWindowDisplayTyp,
                                           ByRef windowdisplaytypsupported As Boolean) As String

        Dim res As String = ""
        Dim uiinfo As QuaneVelUserInterfaceInformation
        Dim asyncres As System.IAsyncResult
        Dim ctrlinfo As JALREFEN.Interfaces.IQuaneVelControlInformation =
            TryCast(src, JALREFEN.Interfaces.IQuaneVelControlInformation)
        ' Reset first, so the flag is False on every path where no UI information comes back. In
        ' those cases windowdisplaytyp keeps whatever value the caller passed in.
        windowdisplaytypsupported = False

        ' If src does not implement IQuaneVelControlInformation, the result is "".
        If Not ctrlinfo Is Nothing Then
            asyncres = ctrlinfo.BeginGetUserInterfaceInfo(typ, typinfo, Nothing, Nothing)

            If Not asyncres Is Nothing Then

                uiinfo = ctrlinfo.EndGetUserInterfaceInfo(asyncres)

                If Not uiinfo Is Nothing Then

                    res = uiinfo.AssemblyClassname
                    windowdisplaytypsupported = True
                    windowdisplaytyp = uiinfo.WindowDisplayType

                End If

            End If

        End If

        Return res

    End Function

    ''' <summary>
    ''' With no parent, the node is valid only if its catalogue node requires no protocols.
    ''' Otherwise it is valid when any protocol id supported by the parent's catalogue object equals
    ''' any id required by catalognod. For example, required {A, B} and supported {C, B} match at
    ''' i=1, j=1 and return True. parentnod.CatalogueObject is dereferenced without a check.
    ''' </summary>
    Private Function IsValidParent(catalognod As JALREFEN.Interfaces.IQuaneVelCatalogueNode,
                                   parentnod As JALREFEN.Interfaces.IQuaneVelProjectNode) As Boolean

        Dim parentprot As ReadOnlyCollection(Of QuaneVelProtocol) = Nothing
        Dim prot As ReadOnlyCollection(Of QuaneVelProtocol) = Nothing


        If parentnod Is Nothing Then
            Return catalognod.RequiredProtocols.Count = 0
        End If

        parentprot = catalognod.RequiredProtocols
        prot = parentnod.CatalogueObject.SupportedProtocols

        ' Sets the function's return value, so finishing both loops without a match returns False.
        IsValidParent = False

        For i As Long = 0 To prot.Count - 1
            For j As Long = 0 To parentprot.Count - 1
                If prot.Item(i).Id = parentprot.Item(j).Id Then
                    Return True
                End If
            Next j
        Next i

    End Function

    ''' <summary>
    ''' Opens the print window for the node. The requested UI type is packed into the type info as
    ''' its integer, a "|" and uitypinfo; for example, 5 and "abc" give "5|abc".
    ''' </summary>
    Public Sub DevicePrint(ByVal node As JALREFEN.Interfaces.IQuaneVelProjectNode,
                              ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal uitypinfo As String)
        If node Is Nothing Then
            Exit Sub
        End If

        PWPOUiKernel.BeginShowWindow(PWUtil5.clsGuid.GetGuid(False), node,
                                     QuaneVelEnumUserinterfaceType.PW_FRM_PRINT, CInt(uityp) & "|" & uitypinfo, Nothing, Nothing)

    End Sub

    Public Sub PrintProject()

        ' The whole object SOLRIREL is the print source, with empty type info.
        PWPOUiKernel.BeginShowWindow(PWUtil5.clsGuid.GetGuid(False), SOLRIREL,
                                     QuaneVelEnumUserinterfaceType.PW_FRM_PRINT, "", Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' If a "DeviceSelector" add-in is configured and installed, this shows it modally and returns
    ''' SOLRIREL.SelectedCatalogueNode afterwards. Otherwise it falls back to the frmNewModule
    ''' dialog. Either path can return Nothing, which callers such as AddDevice treat as a cancel.
    ''' </summary>
    Public Function SelectDevice(parentnode As JALREFEN.Interfaces.IQuaneVelProjectNode) As JALREFEN.Interfaces.IQuaneVelCatalogueNode

        Dim res As JALREFEN.Interfaces.IQuaneVelCatalogueNode = Nothing
        Dim addinw As clsAddinWrapper = Nothing

        '***************************************************************
        '* AddIn zum Auswählen des Gerätetyps                          *
        '***************************************************************
        Dim uityp As QuaneVelEnumUserinterfaceType
        Dim uitypinfo As String = ""
        Dim pdid = "DeviceSelector"

        Dim id As String = ""
        addinw = GetFunctionPredefinedAddIn(pdid, id, uityp, uitypinfo)

        If Not addinw Is Nothing Then

            ' The selected catalogue node is reset before the modal window opens. The result is
            ' then read from SelectedCatalogueNode once the window has closed.
            SOLRIREL.BeginSetSelectedCatalogueNode(PWUtil5.clsGuid.GetGuid(False), Nothing, Nothing, Nothing)
            PWUtil5.AsyncActionHelper.ShowModalWindow(PWPOUiKernel, addinw.Addin, uityp, uitypinfo, Nothing)
            res = SOLRIREL.SelectedCatalogueNode
            Return res

        End If

        ' Verfügbare Module anzeigen
        Dim frm As New frmNewModule
        res = frm.ShowDialog(parentnode)
        frm.Dispose()
        Return res

    End Function

    ''' <summary>
    ''' Nothing is added when SelectDevice returns Nothing. Otherwise the chosen catalogue node is
    ''' added under parentnode through PWPO.Action.
    ''' </summary>
    Public Sub AddDevice(parentnode As JALREFEN.Interfaces.IQuaneVelProjectNode)

        Dim nd As JALREFEN.Interfaces.IQuaneVelCatalogueNode = SelectDevice(parentnode)
        If nd Is Nothing Then
            Exit Sub
        End If

        PWPO.Action.ProjectAddCatalogueNode(PWUtil5.clsGuid.GetGuid(False), parentnode, nd)
        Return
    End Sub

    ''' <summary>
    ''' Reads add-in settings for the given subsection from the LocalMachine registry under
    ''' LocalMachineRegistryPath. The "Addin" value gives the add-in id. An empty id, or an id that
    ''' PWPO cannot resolve to a wrapper, returns Nothing; in that case id has already been written,
    ''' but typ and typinfo are left unchanged.
    ''' </summary>
    Public Function GetFunctionPredefinedAddIn(subsection As String,
                                               ByRef id As String,
                                               ByRef typ As QuaneVelEnumUserinterfaceType,
                                               ByRef typinfo As String) As clsAddinWrapper

        Dim res As clsAddinWrapper = Nothing
        Dim regroot As String = QuaneVelSystemInformation.LocalMachineRegistryPath
        Dim addintyp As Integer

        'In Registry schauen, ob AddIn erst angegeben

        id = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regroot, subsection, "Addin", "")

        ' Standardadressenzuordnung
        If id = "" Then

            ' AddIn für Adressen nicht angegeben
            Return Nothing

        End If

        ' Funktionsaufruf abhängig von AddIn Defnitionen
        res = PWPO.GetAddinWrapper(id)
        If res Is Nothing Then
            ' AddIn nicht installiert
            Return Nothing
        End If

        ' Anzeigetyp auslesen
        addintyp = CInt(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regroot, subsection, "UiTyp", QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED))
        ' The conversion to the enum accepts any integer stored under "UiTyp". PW_FRM_USERDEFINED
        ' is used when the value is absent.
        typ = CType(addintyp, QuaneVelEnumUserinterfaceType)
        typinfo = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regroot, subsection, "UiTypInfo", ""))

        Return res

    End Function

    ''' <summary>
    ''' When node is Nothing, the connect request is still sent, with an empty id.
    ''' </summary>
    Public Sub ConnectDevice(node As JALREFEN.Interfaces.IQuaneVelProjectNode)

        Dim id As String = ""

        If Not node Is Nothing Then

            ' Kommunikationskomponente anmelden
            id = node.Id

        End If

        SOLRIREL.Project.BeginConnectNode(PWUtil5.clsGuid.GetGuid(False), id, False, True, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Like ConnectDevice, this still sends the disconnect request with an empty id when node is
    ''' Nothing.
    ''' </summary>
    Public Sub DisconnectDevice(node As JALREFEN.Interfaces.IQuaneVelProjectNode)

        Dim id As String = ""

        If Not node Is Nothing Then

            ' Kommunikationskomponente abmelden
            id = node.Id

        End If


        SOLRIREL.Project.BeginDisconnectNode(PWUtil5.clsGuid.GetGuid(False), id, True, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Steps run in this order: confirmation, then the online-state check, then the asynchronous
    ''' removal by id. So a user can confirm and then be told the delete is not possible. Either
    ''' connected state blocks the removal.
    ''' </summary>
    Public Sub DeleteDevice(node As JALREFEN.Interfaces.IQuaneVelProjectNode, ByVal verbose As Boolean)

        If node Is Nothing Then
            Exit Sub
        End If

        ' Sicherheitsabfrage
        If verbose Then
            If ShowMessage(MSG_REMOVE_MODULE, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_YESNO Or JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_QUESTION, 0, node.Caption) = JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_NO Then
                Exit Sub
            End If
        End If


        ' Wenn Online, dann verweigern
        If (node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE) _
        Or (node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE) Then
            ' Devices that are Online or TransientOnline cannot be removed. The user only sees
            ' MSG_DELETE_NOT_POSSIBLE_CONNECT.
            ShowMessage(MSG_DELETE_NOT_POSSIBLE_CONNECT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
            Exit Sub
        End If

        SOLRIREL.Project.BeginRemoveProjectNode(PWUtil5.clsGuid.GetGuid(False), node.Id, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' The confirmation is skipped when any open window in PWPO.WindowCollection has this very node
    ''' object as its Source. With no node, the download is sent with an empty id.
    ''' </summary>
    Public Sub DownloadDevice(node As JALREFEN.Interfaces.IQuaneVelProjectNode, ByVal verbose As Boolean)
        Dim nodeid As String = ""

        If Not node Is Nothing Then
            nodeid = node.Id
            If verbose Then
                Dim wnds = PWPO.WindowCollection
                For Each wnd In wnds
                    If wnd.Source Is node Then
                        verbose = False
                        Exit For
                    End If
                Next
            End If
            If verbose Then
                If ShowMessage(MSG_DOWNLOAD_MODULE, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_YESNO Or JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_QUESTION, 0, node.Caption) = JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_NO Then
                    Exit Sub
                End If
            End If
        End If

        ' The third argument is True exactly when nodeid is empty, which happens when node was
        ' Nothing or has an empty Id.
        SOLRIREL.Project.BeginDownloadNode(PWUtil5.clsGuid.GetGuid(False), nodeid, nodeid = "", True, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Goes through the generic project-node action with the properties UI type and empty type
    ''' info. node is passed on as given, without a Nothing check.
    ''' </summary>
    Public Sub ShowDevicePropertiesWindow(node As JALREFEN.Interfaces.IQuaneVelProjectNode)

        PWPO.Action.DoProjectNodeAction(PWUtil5.clsGuid.GetGuid(False), node, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "")

    End Sub

    ''' <summary>
    ''' Same route as ShowDevicePropertiesWindow, but with the edit UI type.
    ''' </summary>
    Public Sub ShowDeviceEditWindow(node As JALREFEN.Interfaces.IQuaneVelProjectNode)

        PWPO.Action.DoProjectNodeAction(PWUtil5.clsGuid.GetGuid(False), node, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_EDIT, "")

    End Sub

    ''' <summary>
    ''' Works like DownloadDevice without any confirmation. An empty id makes the third argument
    ''' True.
    ''' </summary>
    Public Sub UploadDevice(node As JALREFEN.Interfaces.IQuaneVelProjectNode)

        Dim nodeid As String = ""

        If Not node Is Nothing Then
            nodeid = node.Id
        End If

        SOLRIREL.Project.BeginUploadNode(PWUtil5.clsGuid.GetGuid(False), nodeid, nodeid = "", True, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Returns quietly while a scan is active; the user has already been told by the check. It also
    ''' does nothing when SOLRIREL.Diagnosis is Nothing. The single node is wrapped in a read-only
    ''' list, and a Nothing projectNode is added as is.
    ''' </summary>
    Public Sub DiagnosisScanSelectedNode(projectNode As JALREFEN.Interfaces.IQuaneVelProjectNode)
        If CheckIfDiagnosisScanIsActive() Then
            Exit Sub
        End If
        Dim i_diag As JALREFEN.Interfaces.IQuaneVelDiagnosis = SOLRIREL.Diagnosis
        If i_diag IsNot Nothing Then
            Dim l_list As New List(Of JALREFEN.Interfaces.IQuaneVelProjectNode)
            l_list.Add(projectNode)
            i_diag.BeginDiagnosisUpdate(PWUtil5.clsGuid.GetGuid(False), l_list.AsReadOnly, False, 0, Nothing, Nothing)
        End If
    End Sub

    Public Sub DiagnosisScanPlantNode(plantNode As JALREFEN.Interfaces.IQuaneVelPlantNode)
        If CheckIfDiagnosisScanIsActive() Then
            Exit Sub
        End If
        Dim i_diag As JALREFEN.Interfaces.IQuaneVelDiagnosis = SOLRIREL.Diagnosis
        ' Every project node under the plant subtree is sent in one diagnosis request.
        Dim l_projectNodeList As List(Of JALREFEN.Interfaces.IQuaneVelProjectNode) = GetAllProjectNodesFromPlantNode(plantNode)
        i_diag.BeginDiagnosisUpdate(PWUtil5.clsGuid.GetGuid(False), l_projectNodeList.AsReadOnly, False, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Collects project nodes in pre-order: the node's own ProjectNode first, then each child's
    ''' list in child order. Contains drops repeats, so a project node reached from several plant
    ''' nodes appears once, at its first position. For example, root P1 with children A (P2) and B
    ''' (P1, with child P3) gives [P1, P2, P3]. Plant nodes without a ProjectNode add nothing
    ''' themselves.
    ''' </summary>
    Public Function GetAllProjectNodesFromPlantNode(plantNode As JALREFEN.Interfaces.IQuaneVelPlantNode) As List(Of JALREFEN.Interfaces.IQuaneVelProjectNode)
        Dim resultList As New List(Of JALREFEN.Interfaces.IQuaneVelProjectNode)
        Dim i_projectNode As JALREFEN.Interfaces.IQuaneVelProjectNode = plantNode.ProjectNode
        If i_projectNode IsNot Nothing AndAlso Not resultList.Contains(i_projectNode) Then
            resultList.Add(i_projectNode)
        End If
        For Each i_child In plantNode.Children
            Dim l_list As List(Of JALREFEN.Interfaces.IQuaneVelProjectNode) = GetAllProjectNodesFromPlantNode(i_child)
            Dim l_child As JALREFEN.Interfaces.IQuaneVelProjectNode
            For Each l_child In l_list
                If Not resultList.Contains(l_child) Then
                    resultList.Add(l_child)
                End If
            Next
        Next
        Return resultList
    End Function

    ''' <summary>
    ''' Returns True while SOLRIREL reports an active diagnosis scan, and False otherwise.
    ''' </summary>
    Public Function CheckIfDiagnosisScanIsActive() As Boolean
        Dim l_result As Boolean = False
        ' Throws InvalidCastException if SOLRIREL does not implement IQuaneVelDiagnosis. Showing
        ' MSG_DIAGNOSIS_SCAN_ACTIVE here is a side effect every caller relies on.
        If CType(SOLRIREL, JALREFEN.Interfaces.IQuaneVelDiagnosis).Active Then
            l_result = True
            ShowMessage(MSG_DIAGNOSIS_SCAN_ACTIVE, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
        End If
        Return l_result
    End Function

End Module
End Namespace
