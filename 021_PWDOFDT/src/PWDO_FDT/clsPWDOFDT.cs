namespace PWDO_FDT
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using System.Threading;

    using JALREFEN.Classes;
    using JALREFEN.Enumerations;
    using JALREFEN.EventArgs;
    using JALREFEN.Interfaces;
    using JALREFEN.Intern.Interfaces;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Exceptions;
    using PWDO_FDT.Classes;
    using PWDO_FDT.Controls;
    using PWDO_FDT.Runtime;
    using PWUtil5;

    /// <summary>
    /// The FDT device-object add-in PWDO_FDT. The frame loads it like any add-in (registry
    /// section ...\PWADDIN\{D9E8F758-745C-4729-B2A4-27BB838FA48D}); the kernel fills its device
    /// catalogue from the runtime's DTM catalog through it and hands it every project node made
    /// from one of its device types: the device behind the node is a DTM of the FDT runtime
    /// MelmeNix, placed in the runtime's topology as the node stands in the frame's tree.
    /// </summary>
    public class clsPWDOFDT : IQuaneVelAddinKernel, IQuaneVelDeviceObjectInt, IQuaneVelControlInformation
    {
        /// <summary>
        /// The registry value of the add-in's section with the runtime frame's XML configuration
        /// (enabled FDT versions, DTM folder, ...).
        /// </summary>
        private const string CREG_RUNTIMECONFIG = "RuntimeFrameConfig";
        private const string CDEFAULT_RUNTIMECONFIG = "<configuration/>";
        private const string CTITLE = "PWDO_FDT";

        #region Variablen

        private IQuaneVelUIKernel m_UIKernel = null;
        private IQuaneVelKernel m_Kernel = null;
        private int m_Language = 0;
        private clsFdtRuntime m_Runtime = null;
        private readonly Dictionary<string, clsCatalogueNode> m_CatalogueNodes = new Dictionary<string, clsCatalogueNode>();
        private readonly Dictionary<string, clsDevice> m_Devices = new Dictionary<string, clsDevice>();
        private enumExecuteFunctionMode m_ExecuteMode = enumExecuteFunctionMode.None;
        private ctrlDtmUi m_PendingControl = null;
        private bool m_MovingBack = false;

        #endregion

        #region IQuaneVelDescriptor

        public string Id { get { return GlobalConsts.CDESCRIPTOR_ID_PWDO_FDT; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWDO; } }

        #endregion

        #region IQuaneVelAddinKernel

        public QuaneVelEnumAddinTyp AddinTyp { get { return QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE; } }

        public int Language { get { return m_Language; } }

        public event EventHandler<QuaneVelEventMenuChangedArgs> MenuChangedEvent;

        /// <summary>
        /// Starts the FDT runtime with the configuration of the add-in's registry section.
        /// </summary>
        public IAsyncResult BeginInitialise(IQuaneVelUIKernel kernel, AsyncCallback callback, object state)
        {
            try
            {
                m_UIKernel = kernel;
                AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve;
                string config = clsRegistry.GetRegValueString(Microsoft.Win32.Registry.LocalMachine,
                                                              kernel.SystemInformation.LocalMachineRegistryPath + "PWADDIN", Id,
                                                              CREG_RUNTIMECONFIG, CDEFAULT_RUNTIMECONFIG);
                m_Runtime = new clsFdtRuntime(this, config, kernel.SystemInformation.CommonAppSettingsPath);
                AttachKernel();
                return clsAsync.Completed(true, callback, state);
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
                return clsAsync.Completed(false, callback, state);
            }
        }

        public bool EndInitialise(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// The frame loads the add-in from its own folder: the runtime's assemblies that the
        /// runtime loads by name (its FDT version runtimes) are found there too.
        /// </summary>
        private System.Reflection.Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            System.Reflection.AssemblyName name = new System.Reflection.AssemblyName(args.Name);
            string file = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(AssemblyFile), name.Name + ".dll");
            if (System.IO.File.Exists(file)) return System.Reflection.Assembly.LoadFrom(file);
            return name.Name == "PresentationCore" ? GetPresentationCore(name) : null;
        }

        private static System.Reflection.Assembly s_PresentationCore = null;

        /// <summary>
        /// Mono has no WPF: the runtime's window interfaces (IEnvironmentDtmUiHostWpf) name
        /// System.Windows.UIElement, so the add-in's DTM windows load only where PresentationCore
        /// stands; where it does not, an empty one with that type is made in memory.
        /// </summary>
        private static System.Reflection.Assembly GetPresentationCore(System.Reflection.AssemblyName name)
        {
            lock (typeof(clsPWDOFDT))
            {
                if (s_PresentationCore != null) return s_PresentationCore;
                System.Reflection.Emit.AssemblyBuilder assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(name, System.Reflection.Emit.AssemblyBuilderAccess.Run);
                assembly.DefineDynamicModule(name.Name).DefineType("System.Windows.UIElement", System.Reflection.TypeAttributes.Public | System.Reflection.TypeAttributes.Class).CreateType();
                s_PresentationCore = assembly;
                return s_PresentationCore;
            }
        }

        public IAsyncResult BeginSetLanguage(int languageid, AsyncCallback callback, object state)
        {
            m_Language = languageid;
            return clsAsync.Completed(true, callback, state);
        }

        public bool EndSetLanguage(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// The add-in has no menu entries of its own; those of its devices come through their
        /// nodes (GetNodeMenu).
        /// </summary>
        public IAsyncResult BeginGetMenu(QuaneVelEnumMenuTyp typ, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            return clsAsync.Completed(new List<QuaneVelMenuItem>().AsReadOnly(), callback, state);
        }

        public ReadOnlyCollection<QuaneVelMenuItem> EndGetMenu(IAsyncResult asyncResult)
        {
            return clsAsync.End<ReadOnlyCollection<QuaneVelMenuItem>>(asyncResult);
        }

        public IAsyncResult BeginStartApplication(QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state)
        {
            return clsAsync.Completed("", callback, state);
        }

        public string EndStartApplication(IAsyncResult asyncResult)
        {
            return clsAsync.End<string>(asyncResult);
        }

        public IAsyncResult BeginTerminateApplication(string refid, AsyncCallback callback, object state)
        {
            return clsAsync.Completed(true, callback, state);
        }

        public bool EndTerminateApplication(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// Ends the FDT runtime; the kernel has released the devices before.
        /// </summary>
        public IAsyncResult BeginUnload(AsyncCallback callback, object state)
        {
            bool res = true;
            try
            {
                DetachKernel();
                AppDomain.CurrentDomain.AssemblyResolve -= CurrentDomain_AssemblyResolve;
                if (m_Runtime != null) m_Runtime.Stop();
                m_Runtime = null;
            }
            catch (Exception ex)
            {
                res = false;
                PWDebug.ShowException(ex);
            }
            return clsAsync.Completed(res, callback, state);
        }

        public bool EndUnload(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        #endregion

        #region IQuaneVelDeviceObjectInt: catalogue

        /// <summary>
        /// Updates the runtime's DTM catalog from the installed DTMs; its device types are the
        /// add-in's catalogue nodes.
        /// </summary>
        public IAsyncResult BeginScanDeviceCatalogue(string invokeid, CancellationToken canceltoken, AsyncCallback callback, object state)
        {
            try
            {
                if (!m_Runtime.UpdateCatalog(canceltoken)) throw new clsMessageException(enumMessage.CancelScanDtms, "");
                List<IQuaneVelCatalogueNode> nodes = new List<IQuaneVelCatalogueNode>();
                lock (m_CatalogueNodes)
                {
                    m_CatalogueNodes.Clear();
                    foreach (IDeviceTypeInfoEntry entry in m_Runtime.Catalog.DeviceTypeQuery("", ""))
                    {
                        clsCatalogueNode node = new clsCatalogueNode(this, entry);
                        m_CatalogueNodes[node.Id] = node;
                        nodes.Add(node);
                    }
                }
                return clsAsync.Completed(nodes.AsReadOnly(), callback, state);
            }
            catch (Exception ex)
            {
                clsMessageException error = ex as clsMessageException ?? new clsMessageException(enumMessage.ScanRequestRejected, ex);
                ShowMessage(error);
                return clsAsync.Failed<ReadOnlyCollection<IQuaneVelCatalogueNode>>(error, callback, state);
            }
        }

        public ReadOnlyCollection<IQuaneVelCatalogueNode> EndScanDeviceCatalogue(IAsyncResult asyncResult)
        {
            return clsAsync.End<ReadOnlyCollection<IQuaneVelCatalogueNode>>(asyncResult);
        }

        /// <summary>
        /// The device type of a catalogue id; after a restart read from the saved DTM catalog.
        /// </summary>
        private IDeviceTypeInfoEntry GetDeviceType(string catalogueid)
        {
            lock (m_CatalogueNodes)
            {
                clsCatalogueNode node;
                if (m_CatalogueNodes.TryGetValue(catalogueid ?? "", out node)) return node.Entry;
            }
            return m_Runtime.Catalog.DeviceTypeQuery("", "").FirstOrDefault(e => clsCatalogueNode.GetId(e) == catalogueid);
        }

        #endregion

        #region IQuaneVelDeviceObjectInt: load, unload

        /// <summary>
        /// A node new in the project gets a new DTM of its device type; a node from a project file
        /// or the clipboard gets its DTM back from its persistent data. The DTM goes under the DTM
        /// of the parent node, as far as the runtime's topology allows it.
        /// </summary>
        public IAsyncResult BeginLoadProjectNode(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            bool res = false;
            try
            {
                AttachKernel();
                string data = node.EndGetPersistentData(node.BeginGetPersistentData(invokeid, this, null, null));
                IFrameProject project = m_Runtime.Project;
                clsDevice parent = GetParentDevice(node);
                clsDevice device;
                if (string.IsNullOrEmpty(data))
                {
                    IDeviceTypeInfoEntry entry = GetDeviceType(node.CatalogueObject == null ? "" : node.CatalogueObject.Id);
                    if (entry == null) throw new clsMessageException(enumMessage.CatalogueEntryNotFound, node.DeviceName);
                    device = clsDevice.Create(node, project, m_Runtime.Frame.RuntimeFactory.CreateTypeInfoProvider(entry), parent);
                }
                else
                {
                    try
                    {
                        device = clsDevice.Import(node, project, data, parent);
                    }
                    catch (Exception ex) when (IsNotInstalled(ex))
                    {
                        throw new clsMessageException(enumMessage.DtmNotInstalled, node.DeviceName + ": " + ex.Message);
                    }
                }
                lock (m_Devices) { m_Devices[node.Id] = device; }
                node.TagnameEvent += Node_Tagname;
                SaveData(invokeid, device);
                res = true;
            }
            catch (clsMessageException ex)
            {
                ShowMessage(ex);
            }
            catch (Exception ex)
            {
                AddError(node, ex.Message);
            }
            return clsAsync.Completed(res, callback, state);
        }

        public bool EndLoadProjectNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// Deletes the DTM of a removed node; ends the DTM of a node whose project is closed (the
        /// runtime project ends with the last of them).
        /// </summary>
        public IAsyncResult BeginUnloadProjectNode(string invokeid, IQuaneVelProjectNode node, bool remove, AsyncCallback callback, object state)
        {
            bool res = true;
            clsDevice device = GetDevice(node);
            if (device != null)
            {
                try
                {
                    device.Unload(remove, GetParentDevice(node));
                }
                catch (Exception ex)
                {
                    res = false;
                    ShowMessage(new clsMessageException(remove ? enumMessage.DeleteDtmFailed : enumMessage.CloseUIFailed, node.Caption + ": " + ex.Message));
                }
                // A device whose project is closed is gone for the add-in even when its DTM failed to end.
                if (res || !remove)
                {
                    node.TagnameEvent -= Node_Tagname;
                    lock (m_Devices) { m_Devices.Remove(node.Id); }
                }
            }
            bool empty;
            lock (m_Devices) { empty = m_Devices.Count == 0; }
            if (empty && !remove && m_Runtime != null) m_Runtime.CloseProject();
            return clsAsync.Completed(res, callback, state);
        }

        public bool EndUnloadProjectNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        #endregion

        #region IQuaneVelDeviceObjectInt: online

        public IAsyncResult BeginConnectNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsync.Completed(DeviceAction(node, verbose, enumMessage.NoConnection, d => d.Connect()), callback, state);
        }

        public bool EndConnectNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        public IAsyncResult BeginDisconnectNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsync.Completed(DeviceAction(node, verbose, enumMessage.NoConnection, d => d.Disconnect()), callback, state);
        }

        public bool EndDisconnectNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// Reads the device's parameters into its DTM; the node keeps them.
        /// </summary>
        public IAsyncResult BeginUploadNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            bool res = DeviceAction(node, verbose, enumMessage.NoConnection, d => d.Upload() && SaveData(invokeid, d));
            return clsAsync.Completed(res, callback, state);
        }

        public bool EndUploadNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        public IAsyncResult BeginDownloadNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            return clsAsync.Completed(DeviceAction(node, verbose, enumMessage.NoConnection, d => d.Download()), callback, state);
        }

        public bool EndDownloadNode(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }

        public IAsyncResult BeginGetDiagnosis(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            try
            {
                clsDevice device = GetDevice(node);
                QuaneVelEnumProjectNodeDiagnosisState diagstate = device == null ? QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED : device.GetDiagnosis();
                return clsAsync.Completed(diagstate, callback, state);
            }
            catch (Exception ex)
            {
                return clsAsync.Failed<QuaneVelEnumProjectNodeDiagnosisState>(ex, callback, state);
            }
        }

        public QuaneVelEnumProjectNodeDiagnosisState EndGetDiagnosis(IAsyncResult asyncResult)
        {
            return clsAsync.End<QuaneVelEnumProjectNodeDiagnosisState>(asyncResult);
        }

        /// <summary>
        /// A device action; a device that fails gives the message, verbose to the user; a failure
        /// that the runtime names gives its own message.
        /// </summary>
        private bool DeviceAction(IQuaneVelProjectNode node, bool verbose, enumMessage message, Func<clsDevice, bool> action)
        {
            clsDevice device = GetDevice(node);
            bool res = false;
            Exception error = null;
            try
            {
                res = device != null && action(device);
            }
            catch (Exception ex)
            {
                error = new Exception(node.Caption + ": " + ex.Message, ex);
            }
            if (!res)
            {
                error = error ?? new clsMessageException(message, node.Caption);
                if (verbose) ShowMessage(error); else AddError(node, error.Message);
            }
            return res;
        }

        #endregion

        #region IQuaneVelDeviceObjectInt: menus, print

        /// <summary>
        /// The entries of a device's menus: its parameter window (device menu), the functions of
        /// its DTM (additional functions) and its reports (print).
        /// </summary>
        public IAsyncResult BeginGetNodeMenu(QuaneVelEnumMenuTyp typ, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            List<QuaneVelMenuItem> menu = new List<QuaneVelMenuItem>();
            try
            {
                clsDevice device = GetDevice(node);
                if (device != null)
                {
                    switch (typ)
                    {
                        case QuaneVelEnumMenuTyp.ID_MENU_DEVICE:
                            menu.Add(new QuaneVelMenuItem(true, "Parameter", false, true, null, null, QuaneVelEnumUserinterfaceType.PW_FRM_PARAMETER, ""));
                            break;
                        case QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL:
                            foreach (Fdt.Dtm.Functions.FunctionItem function in device.Proxy.DTMFunctions.FunctionItems ?? Enumerable.Empty<Fdt.Dtm.Functions.FunctionItem>())
                            {
                                Fdt.Dtm.Functions.ExecutableFunction executable = function as Fdt.Dtm.Functions.ExecutableFunction;
                                if (executable == null) continue;
                                menu.Add(new QuaneVelMenuItem(true, executable.Label, false, true, null, null, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED,
                                                              executable.FunctionId.ToString(System.Globalization.CultureInfo.InvariantCulture)));
                            }
                            break;
                        case QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT:
                            foreach (Fdt.Dtm.Reporting.ExecutableReport report in device.GetReports())
                            {
                                menu.Add(new QuaneVelMenuItem(true, report.Label, false, true, null, null, QuaneVelEnumUserinterfaceType.PW_FRM_PRINT,
                                                              report.ReportId.ToString(System.Globalization.CultureInfo.InvariantCulture)));
                            }
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                AddError(node, ex.Message);
            }
            return clsAsync.Completed(menu.AsReadOnly(), callback, state);
        }

        public ReadOnlyCollection<QuaneVelMenuItem> EndGetNodeMenu(IAsyncResult asyncResult)
        {
            return clsAsync.End<ReadOnlyCollection<QuaneVelMenuItem>>(asyncResult);
        }

        /// <summary>
        /// The print of a device is its DTM's report (the report id is the print type info; the
        /// first report for none, as in the print of the whole project).
        /// </summary>
        public IAsyncResult BeginGetPrintStream(string invokeid, IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state)
        {
            try
            {
                clsDevice device = GetDevice(node);
                int reportid;
                int? report = int.TryParse(typinfo, out reportid) ? reportid : (int?)null;
                return clsAsync.Completed(device == null ? "" : device.GetReport(report), callback, state);
            }
            catch (Exception ex)
            {
                return clsAsync.Failed<string>(ex, callback, state);
            }
        }

        public string EndGetPrintStream(IAsyncResult asyncResult)
        {
            return clsAsync.End<string>(asyncResult);
        }

        #endregion

        #region IQuaneVelControlInformation: the device's windows

        /// <summary>
        /// The parameter window, the edit window and the windows of the DTM's functions of a
        /// device are the add-in's ctrlDtmUi.
        /// </summary>
        public IAsyncResult BeginGetUserInterfaceInfo(QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state)
        {
            QuaneVelUserInterfaceInformation info = null;
            switch (typ)
            {
                case QuaneVelEnumUserinterfaceType.PW_FRM_EDIT:
                case QuaneVelEnumUserinterfaceType.PW_FRM_PARAMETER:
                case QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED:
                    info = new QuaneVelUserInterfaceInformation(AssemblyFile + "|" + typeof(ctrlDtmUi).FullName, QuaneVelEnumWindowDisplayTyp.ID_STANDARD);
                    break;
            }
            return clsAsync.Completed(info, callback, state);
        }

        public QuaneVelUserInterfaceInformation EndGetUserInterfaceInfo(IAsyncResult asyncResult)
        {
            return clsAsync.End<QuaneVelUserInterfaceInformation>(asyncResult);
        }

        /// <summary>
        /// Asks the DTM of the node for the user interface the control shows (GetControl): its
        /// default function, or the function whose id is the type info. False when the DTM hands
        /// none.
        /// </summary>
        internal bool OpenDeviceUi(ctrlDtmUi control, IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo)
        {
            clsDevice device = GetDevice(node);
            if (device == null) return false;
            lock (this)
            {
                m_ExecuteMode = enumExecuteFunctionMode.GetControl;
                m_PendingControl = control;
                try
                {
                    if (typ == QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED && !string.IsNullOrEmpty(typinfo))
                    {
                        Fdt.Dtm.Functions.FunctionItem function = device.Proxy.DTMFunctions.FunctionItems
                            .OfType<Fdt.Dtm.Functions.ExecutableFunction>()
                            .FirstOrDefault(f => f.FunctionId.ToString(System.Globalization.CultureInfo.InvariantCulture) == typinfo);
                        if (function == null) return false;
                        device.Proxy.ExecuteFunction(function);
                        // a function without user interface (a command) has done its work: no window
                        if (!(function is Fdt.Dtm.Functions.UiFunction)) return false;
                    }
                    else if (!device.Proxy.OpenGUI(false))
                    {
                        return false;
                    }
                    return clsFdtRuntime.Wait(() => control.Content != null, clsFdtRuntime.CUITIMEOUT);
                }
                finally
                {
                    m_ExecuteMode = enumExecuteFunctionMode.None;
                    m_PendingControl = null;
                }
            }
        }

        /// <summary>
        /// The runtime opens a window for a user interface of a DTM: the control that asked for it
        /// (GetControl), or else a window of the frame for the device's node (OpenWindow); a
        /// dialog is shown modal. Null (refused) for a DTM that is none of the add-in's devices.
        /// </summary>
        internal IEnvironmentWindow OpenDtmWindow(string dtmId, string caption, string functionId, bool modal, IEnvironmentWindowCallback callback)
        {
            clsDevice device = GetDeviceByDtm(dtmId);
            if (device == null) return null;
            ctrlDtmUi control;
            if (m_ExecuteMode == enumExecuteFunctionMode.GetControl && m_PendingControl != null)
            {
                control = m_PendingControl;
                control.Bind(callback);
            }
            else
            {
                m_ExecuteMode = enumExecuteFunctionMode.OpenWindow;
                control = new ctrlDtmUi(callback);
                if (!modal) m_UIKernel.BeginShowWindow(clsGuid.GetGuid(false), device.Node, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, functionId, control, null, null);
            }
            return modal ? new clsDtmUiDialog(control, caption) : new clsDtmUiWindow(control, caption);
        }

        #endregion

        #region Kernel events: move, tag name, save

        /// <summary>
        /// The add-in follows the frame's project: moves of its nodes and the saving of the project
        /// (the nodes get their devices' current data).
        /// </summary>
        private void AttachKernel()
        {
            if (m_Kernel != null || m_UIKernel == null || m_UIKernel.QuaneVelKernel == null) return;
            m_Kernel = m_UIKernel.QuaneVelKernel;
            m_Kernel.Project.MoveProjectNodeEvent += Project_MoveProjectNode;
            m_Kernel.Action.BeforeSaveProjectEvent += Action_BeforeSaveProject;
        }

        private void DetachKernel()
        {
            if (m_Kernel == null) return;
            m_Kernel.Project.MoveProjectNodeEvent -= Project_MoveProjectNode;
            m_Kernel.Action.BeforeSaveProjectEvent -= Action_BeforeSaveProject;
            m_Kernel = null;
        }

        /// <summary>
        /// A node moved in the frame's tree moves its DTM in the runtime's topology; where the
        /// topology does not allow it the node goes back.
        /// </summary>
        private void Project_MoveProjectNode(object sender, QuaneVelEventActionMoveProjectNodeArgs e)
        {
            clsDevice device = GetDevice(e.ProjectNode);
            if (device == null || m_MovingBack) return;
            try
            {
                device.Move(GetDevice(e.OldParentNode), GetDevice(e.NewParentNode));
            }
            catch (Exception ex)
            {
                ShowMessage(new clsMessageException(enumMessage.MoveDtmFailed, e.ProjectNode.Caption + ": " + ex.Message));
                m_MovingBack = true;
                try
                {
                    m_Kernel.Project.EndMoveProjectNode(m_Kernel.Project.BeginMoveProjectNode(e.InvokeId, e.ProjectNode.Id, e.OldParentNode == null ? "" : e.OldParentNode.Id, null, null));
                }
                finally
                {
                    m_MovingBack = false;
                }
            }
        }

        private void Node_Tagname(object sender, QuaneVelEventBaseArgs e)
        {
            IQuaneVelProjectNode node = sender as IQuaneVelProjectNode;
            clsDevice device = GetDevice(node);
            if (device == null) return;
            try
            {
                device.SetTagname(node.Tagname);
            }
            catch (Exception ex)
            {
                // a tag the DTM refuses leaves the node with its former one
                if (device.Tagname != node.Tagname) node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(false), device.Tagname, null, null));
                ShowMessage(new clsMessageException(enumMessage.UpdateTagNameFailed, node.Caption + ": " + ex.Message));
            }
        }

        private void Action_BeforeSaveProject(object sender, QuaneVelEventBeforeActionProjectSaveArgs e)
        {
            foreach (clsDevice device in Devices) SaveData(e.InvokeId, device);
        }

        /// <summary>
        /// Puts the device's current data into its node's persistent data.
        /// </summary>
        private bool SaveData(string invokeid, clsDevice device)
        {
            try
            {
                device.Node.EndSetPersistentData(device.Node.BeginSetPersistentData(invokeid, this, device.GetData(), null, null));
                return true;
            }
            catch (Exception ex)
            {
                AddError(device.Node, ex.Message);
                return false;
            }
        }

        #endregion

        #region Intern

        /// <summary>
        /// The add-in's file (its registry PATH).
        /// </summary>
        private string AssemblyFile
        {
            get { return new Uri(GetType().Assembly.CodeBase).LocalPath; }
        }

        private List<clsDevice> Devices
        {
            get { lock (m_Devices) { return m_Devices.Values.ToList(); } }
        }

        private clsDevice GetDevice(IQuaneVelProjectNode node)
        {
            if (node == null) return null;
            clsDevice device;
            lock (m_Devices) { m_Devices.TryGetValue(node.Id, out device); }
            return device;
        }

        private clsDevice GetDeviceByDtm(string dtmId)
        {
            return Devices.FirstOrDefault(d => string.Equals(d.DtmId, dtmId, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// The device of the nearest parent node that has one of the add-in's devices.
        /// </summary>
        private clsDevice GetParentDevice(IQuaneVelProjectNode node)
        {
            for (IQuaneVelProjectNode parent = node.Parents.FirstOrDefault(); parent != null; parent = parent.Parents.FirstOrDefault())
            {
                clsDevice device = GetDevice(parent);
                if (device != null) return device;
            }
            return null;
        }

        /// <summary>
        /// The runtime tells a DTM that is not installed by DTMNotInstalledException, also inside
        /// the exception of the failed import.
        /// </summary>
        private static bool IsNotInstalled(Exception ex)
        {
            for (Exception e = ex; e != null; e = e.InnerException)
            {
                if (e is DTMNotInstalledException) return true;
            }
            return false;
        }

        internal string GetTagname(string dtmId)
        {
            clsDevice device = GetDeviceByDtm(dtmId);
            return device == null ? "" : device.Node.Caption;
        }

        /// <summary>
        /// The add-in's messages: the repo holds no texts for them, so each is its own name,
        /// followed by what it is about.
        /// </summary>
        internal static string GetMessageText(enumMessage message, string detail)
        {
            return string.IsNullOrEmpty(detail) ? message.ToString() : message.ToString() + ": " + detail;
        }

        internal void ShowMessage(enumMessage message, string detail)
        {
            ShowMessage(new clsMessageException(message, detail));
        }

        private void ShowMessage(Exception error)
        {
            AddLog(QuaneVelEnumLogTyp.ID_LOG_ERROR, error.Message);
            ShowMessage(error.Message, CTITLE, QuaneVelEnumMessageTypes.ID_MSG_OKONLY | QuaneVelEnumMessageTypes.ID_MSG_EXCLAMATION);
        }

        internal QuaneVelEnumMessageReturn ShowMessage(string text, string title, QuaneVelEnumMessageTypes typ)
        {
            if (m_UIKernel == null) return QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL;
            IAsyncResult res = m_UIKernel.BeginShowMessageBox(clsGuid.GetGuid(false), this, text, title, typ, null, null);
            if (res == null) return QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL;
            return m_UIKernel.EndShowMessageBox(res);
        }

        /// <summary>
        /// Data of a DTM that reached the runtime's store are a change of the frame's project.
        /// </summary>
        internal void TriggerProjectChange()
        {
            IQuaneVelKernel kernel = m_UIKernel == null ? null : m_UIKernel.QuaneVelKernel;
            if (kernel != null) kernel.Project.BeginTriggerProjectChange(clsGuid.GetGuid(false), null, null);
        }

        internal void AddLog(QuaneVelEnumLogTyp typ, string text)
        {
            IQuaneVelKernel kernel = m_UIKernel == null ? null : m_UIKernel.QuaneVelKernel;
            if (kernel != null) kernel.Log.BeginAdd(clsGuid.GetGuid(false), this, null, typ, text, null, null);
        }

        private void AddError(IQuaneVelDescriptor src, string text)
        {
            IQuaneVelKernel kernel = m_UIKernel == null ? null : m_UIKernel.QuaneVelKernel;
            if (kernel != null) kernel.ErrorHandler.BeginAdd(clsGuid.GetGuid(false), src, text, null, null);
            AddLog(QuaneVelEnumLogTyp.ID_LOG_ERROR, text);
        }

        #endregion
    }
}
