/*
 * Drives the kernel through the jobs the frame's menus start: save, open and new project,
 * catalogue scan, clipboard, connect and disconnect, upload and download, sort, move, remove and
 * diagnosis. Each test checks both the resulting project tree and the calls that reach the device
 * object. Its Calls list records those calls as strings such as "Load <id> <data>", in call order.
 * Every job runs as a Begin/End pair with an id from clsGuid.GetGuid(false), and End returns the
 * outcome, so each assertion sees the finished job. xUnit builds a new instance, and with it a new
 * fixture, for every test, and Dispose shuts that fixture down.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using Xunit;

namespace SOLRIREL.Tests
{
    /// <summary>
    /// The kernel's jobs as the frame's menus call them.
    /// </summary>
    public class KernelJobTests : IDisposable
    {
        private readonly clsKernelFixture f = new clsKernelFixture();

        public void Dispose() { f.Dispose(); }

        /// <summary>
        /// Reads the data a node holds for one owner, which here is the device object, through the
        /// node's Begin/End pair.
        /// </summary>
        private static string Data(IQuaneVelProjectNode node, IQuaneVelDescriptor descriptor)
        {
            return node.EndGetPersistentData(node.BeginGetPersistentData(clsGuid.GetGuid(false), descriptor, null, null));
        }

        [Fact]
        public void NewProjectWithNodes_SavedClosedOpened_GivesSameTreeAndData()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, "Flowmeter", "FT-101");
            IQuaneVelProjectNode ft102 = f.AddDevice(modem, "Flowmeter", "FT-102");
            IQuaneVelDatabase db = f.Kernel.Database;
            // A persistent item outside the project tree. BeforeSaveEvent fills it only at save
            // time, so after New it must be null again, and after Open its value must come back
            // from the file.
            IQuaneVelPersistentDataItem profiles = db.EndAddPersistentObject(db.BeginAddPersistentObject(new clsDescriptorDouble("{PROFILES}"), null, null));
            db.BeforeSaveEvent += (s, e) => profiles.Value = "profile data";
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            Assert.Equal(file, f.Kernel.Project.Name);
            Assert.False(f.Kernel.Project.Changed);
            Assert.True(f.New());
            Assert.Empty(f.Kernel.Project.Collection);
            Assert.Null(profiles.Value);
            Assert.True(f.Open(file));

            // After Open the nodes are new objects, so they are matched by Id and tag name rather
            // than by reference. The root is the only node without parents. The catalogue node, by
            // contrast, must be the very same instance as before.
            IQuaneVelProjectNode root = Assert.Single(f.Kernel.Project.Collection, n => n.Parents.Count == 0);
            Assert.Equal(new[] { modem.Id, "MODEM1" }, new[] { root.Id, root.Caption });
            Assert.Equal(new[] { ft101.Id, ft102.Id }, root.Children.Select(n => n.Id));
            Assert.Equal(new[] { "FT-101", "FT-102" }, root.Children.Select(n => n.Tagname));
            Assert.Equal("device Flowmeter", Data(root.Children[0], f.DeviceObject));
            Assert.Same(f.CatalogueNode("Flowmeter"), root.Children[0].CatalogueObject);
            Assert.True(root.Children[0].Loaded);
            // Opening hands each device's saved data back to the device object through a Load
            // call.
            Assert.Contains("Load " + ft101.Id + " device Flowmeter", f.DeviceObject.Calls);
            Assert.Equal("profile data", profiles.Value);
            // Loading a file must not count as a change to the project.
            Assert.False(f.Kernel.Project.Changed);
        }

        [Fact]
        public void OpenProject_FileMissing_GivesTheKernelsErrorAndKeepsTheProject()
        {
            f.AddDevice(null, "HART Modem", "MODEM1");
            string missing = f.File("missing.PW6");

            // In the default error mode a failed open is reported twice, as a message box text and
            // as an error handler entry. The project that was open stays in place with its one
            // node.
            Assert.False(f.Open(missing));
            Assert.Contains(f.UIKernel.Messages, m => m.Contains(missing));
            Assert.Contains(f.Kernel.ErrorHandler.Collection, e => e.Description.Contains(missing));
            Assert.Single(f.Kernel.Project.Collection);

            // The same open with ID_THROW reports the failure from End as an exception instead, so
            // the error mode passed to Begin decides how End reports.
            IAsyncResult res = f.Action.BeginOpenProject(clsGuid.GetGuid(false), missing, QuaneVelEnumSaveMode.ID_SAVE_NO, QuaneVelEnumErrorMode.ID_THROW, null, null);
            Assert.Throws<QuaneVelExceptionUserMessage>(() => f.Action.EndOpenProject(res));
        }

        [Fact]
        public void ScanDeviceCatalogue_FillsCatalogueFromDeviceObject_KeptOverRestart()
        {
            // Collects the Success flag of every scan event; one scan must raise exactly one
            // event.
            List<bool> scans = new List<bool>();
            f.Action.ScanDeviceCatalogueEvent += (s, e) => scans.Add(e.Success);
            Assert.True(f.Action.EndScanDeviceCatalogue(f.Action.BeginScanDeviceCatalogue(clsGuid.GetGuid(false), null, null)));

            IQuaneVelCatalogueNode flowmeter = f.CatalogueNode("Flowmeter");
            Assert.Equal(new[] { true }, scans);
            Assert.Equal(2, f.Kernel.Catalogue.Collection.Count);
            Assert.Equal("HART", flowmeter.RequiredProtocols.Single().Id);
            Assert.True(flowmeter.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_UPLOAD));
            Assert.False(flowmeter.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_IS_GENERIC));
            Assert.Same(f.DeviceObject, flowmeter.DeviceObject);

            // Hides the flowmeter and saves the catalogue; Stop and Start then replace the kernel.
            flowmeter.EndSetVisible(flowmeter.BeginSetVisible(clsGuid.GetGuid(false), false, null, null));
            ((IQuaneVelKernelInt)f.Kernel).BeginSaveDeviceCatalogue(null, null);
            f.Stop();
            f.Kernel = f.Start();

            // The new kernel must restore from the saved catalogue the visibility, vendor,
            // protocols and use cases, and link the entry to the same device object instance.
            IQuaneVelCatalogueNode restored = f.CatalogueNode("Flowmeter");
            Assert.False(restored.Visible);
            Assert.Equal("Sample Instruments", restored.Vendor);
            Assert.Equal("HART", restored.RequiredProtocols.Single().Name);
            Assert.True(restored.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_CONNECT));
            Assert.Same(f.DeviceObject, restored.DeviceObject);
        }

        [Fact]
        public void ClipboardCutPaste_MovesCopyWithDataUnderNewParent()
        {
            IQuaneVelProjectNode modem1 = f.AddDevice(null, "HART Modem", "MODEM1");
            IQuaneVelProjectNode modem2 = f.AddDevice(null, "HART Modem", "MODEM2");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem1, "Flowmeter", "FT-101");
            IQuaneVelClipboard clipboard = f.Kernel.Clipboard;

            // The clipboard takes a copy of FT-101, and that copy becomes the selected clipboard
            // node. Removing the original then deletes its device data, which shows as a Delete
            // call.
            string clipid = clipboard.EndAddProjectNode(clipboard.BeginAddProjectNode(clsGuid.GetGuid(false), ft101, null, null));
            Assert.True(f.Kernel.Project.EndRemoveProjectNode(f.Kernel.Project.BeginRemoveProjectNode(clsGuid.GetGuid(false), ft101.Id, null, null)));
            Assert.Equal(clipid, f.Kernel.SelectedClipboardNode.Id);
            // Pasting under MODEM2 creates a node with a new id that keeps the tag name. The
            // device object loads it with the copied data, as the Load call with the pasted id
            // shows.
            string pasted = f.Kernel.Project.EndAddProjectNodeFromClipboard(f.Kernel.Project.BeginAddProjectNodeFromClipboard(clsGuid.GetGuid(false), modem2.Id, f.Kernel.SelectedClipboardNode.Id, null, null));

            IQuaneVelProjectNode node = f.Kernel.Project.GetProjectNode(pasted);
            Assert.NotEqual(ft101.Id, pasted);
            Assert.Empty(modem1.Children);
            Assert.Same(modem2, node.Parents.Single());
            Assert.Equal("FT-101", node.Tagname);
            Assert.Contains("Delete " + ft101.Id, f.DeviceObject.Calls);
            Assert.Contains("Load " + pasted + " device Flowmeter", f.DeviceObject.Calls);
        }

        [Fact]
        public void Log_ReceivesTheKernelsMessages()
        {
            List<QuaneVelLogDescriptor> entries = new List<QuaneVelLogDescriptor>();
            // A successful save must log a trace entry naming the file, and a failed open must log
            // an error naming the missing file. Every entry's source is the kernel itself.
            f.Kernel.Log.LogEvent += (s, e) => entries.Add(e.Log);

            f.Save(f.File("logged.PW6"));
            f.Open(f.File("missing.PW6"));

            Assert.Contains(entries, e => e.Typ == QuaneVelEnumLogTyp.ID_LOG_TRACE && e.Description.Contains("logged.PW6"));
            Assert.Contains(entries, e => e.Typ == QuaneVelEnumLogTyp.ID_LOG_ERROR && e.Description.Contains("missing.PW6"));
            Assert.All(entries, e => Assert.Same(f.Kernel, e.Source));
        }

        [Fact]
        public void InitialiseTerminate_JoinsPWDebugAndReleasesTheDevices()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");

            // An error reported through the static PWDebug helper must land in the running
            // kernel's error handler.
            PWDebug.ShowError(null, "reported through PWDebug");
            Assert.Contains(f.Kernel.ErrorHandler.Collection, e => e.Description == "reported through PWDebug");
            // Terminating the kernel must unload the project's devices, which shows as an Unload
            // call for the modem.
            f.Stop();
            f.Kernel = null;

            Assert.Contains("Unload " + modem.Id, f.DeviceObject.Calls);
        }

        [Fact]
        public void NewProject_OnChangedProject_AsksAndKeepsItOnCancel()
        {
            f.AddDevice(null, "HART Modem", "MODEM1");
            Assert.True(f.Kernel.Project.Changed);

            // On a changed project, ID_SAVE_ASK asks one question. Cancel aborts New and keeps the
            // node. No discards the changes and leaves an empty project that is not marked
            // changed.
            f.UIKernel.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL;
            Assert.False(f.Action.EndNewProject(f.Action.BeginNewProject(clsGuid.GetGuid(false), "", QuaneVelEnumSaveMode.ID_SAVE_ASK, null, null)));
            Assert.Single(f.Kernel.Project.Collection);
            Assert.Single(f.UIKernel.Messages);

            f.UIKernel.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO;
            Assert.True(f.Action.EndNewProject(f.Action.BeginNewProject(clsGuid.GetGuid(false), "", QuaneVelEnumSaveMode.ID_SAVE_ASK, null, null)));
            Assert.Empty(f.Kernel.Project.Collection);
            Assert.False(f.Kernel.Project.Changed);
        }

        [Fact]
        public void OpenProject_WithSaveModeYes_SavesTheChangedProjectFirst()
        {
            string first = f.File("first.PW6");
            string second = f.File("second.PW6");
            // For example, second.PW6 and then first.PW6 are saved empty, which leaves first.PW6
            // as the project's file. After MODEM1 is added, opening second with ID_SAVE_YES first
            // saves the change into first.PW6 without asking, and reopening first.PW6 proves it.
            f.Save(second);
            f.Save(first);
            f.AddDevice(null, "HART Modem", "MODEM1");

            Assert.True(f.Action.EndOpenProject(f.Action.BeginOpenProject(clsGuid.GetGuid(false), second, QuaneVelEnumSaveMode.ID_SAVE_YES, null, null)));
            Assert.Empty(f.Kernel.Project.Collection);
            Assert.True(f.Open(first));
            Assert.Equal("MODEM1", f.Kernel.Project.Collection.Single().Tagname);
        }

        [Fact]
        public void ConnectDisconnect_HandOnToTheDeviceObjectAndSetOnlineState()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, "Flowmeter", "FT-101");
            IQuaneVelProject project = f.Kernel.Project;
            List<string> connected = new List<string>();
            // Connecting the modem also connects FT-101, parent before child, and the child ends
            // up online. A disconnect with an empty id reaches both nodes, child before parent.
            project.ConnectNodeEvent += (s, e) => connected.Add(e.ProjectNode.Id);

            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), modem.Id, true, true, null, null)));
            Assert.Equal(new[] { modem.Id, ft101.Id }, connected);
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE, ft101.OnlineState);

            Assert.True(project.EndDisconnectNode(project.BeginDisconnectNode(clsGuid.GetGuid(false), "", true, null, null)));
            Assert.Equal(new[] { "Disconnect " + ft101.Id, "Disconnect " + modem.Id }, f.DeviceObject.Calls.Where(c => c.StartsWith("Disconnect")));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION, modem.OnlineState);

            // Once the device object refuses to connect, End returns false and the modem stays
            // without a connection.
            f.DeviceObject.ConnectResult = false;
            Assert.False(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), modem.Id, false, true, null, null)));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION, modem.OnlineState);
        }

        [Fact]
        public void UploadDownloadAll_HandEveryNodeOnParentsFirst()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, "Flowmeter", "FT-101");
            IQuaneVelProject project = f.Kernel.Project;

            // An empty id uploads every node, parents before children. A download given FT-101
            // reaches only that node.
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), "", true, true, null, null)));
            Assert.True(project.EndDownloadNode(project.BeginDownloadNode(clsGuid.GetGuid(false), ft101.Id, false, true, null, null)));

            Assert.Equal(new[] { "Upload " + modem.Id, "Upload " + ft101.Id, "Download " + ft101.Id },
                         f.DeviceObject.Calls.Where(c => c.StartsWith("Upload") || c.StartsWith("Download")));
        }

        [Fact]
        public void RemoveMoveSort_ChangeTheTree()
        {
            IQuaneVelProjectNode modemB = f.AddDevice(null, "HART Modem", "B-MODEM");
            IQuaneVelProjectNode modemA = f.AddDevice(null, "HART Modem", "A-MODEM");
            IQuaneVelProjectNode ft101 = f.AddDevice(modemB, "Flowmeter", "FT-101");
            IQuaneVelProject project = f.Kernel.Project;
            // B-MODEM is selected; after its sibling A-MODEM is removed, the selection must still
            // be B-MODEM.
            f.Kernel.EndSetSelectedProjectNode(f.Kernel.BeginSetSelectedProjectNode(clsGuid.GetGuid(false), modemB, null, null));

            // Sorting by tag name makes SortedCollection give A-MODEM, B-MODEM, then FT-101.
            Assert.True(project.EndSortProjectNodes(project.BeginSortProjectNodes(clsGuid.GetGuid(false), "", true, null, null)));
            Assert.Equal(new[] { "A-MODEM", "B-MODEM", "FT-101" }, project.SortedCollection.Select(n => n.Tagname));
            // Moving a node under its own child is refused, while moving FT-101 to A-MODEM
            // succeeds.
            Assert.False(project.EndMoveProjectNode(project.BeginMoveProjectNode(clsGuid.GetGuid(false), modemB.Id, ft101.Id, null, null)));
            Assert.True(project.EndMoveProjectNode(project.BeginMoveProjectNode(clsGuid.GetGuid(false), ft101.Id, modemA.Id, null, null)));
            Assert.Same(modemA, ft101.Parents.Single());

            // Removing A-MODEM deletes its child first and then the modem itself from the device
            // object.
            Assert.True(project.EndRemoveProjectNode(project.BeginRemoveProjectNode(clsGuid.GetGuid(false), modemA.Id, null, null)));
            Assert.Equal(new[] { "Delete " + ft101.Id, "Delete " + modemA.Id }, f.DeviceObject.Calls.Where(c => c.StartsWith("Delete")));
            Assert.Equal(new[] { modemB.Id }, project.Collection.Select(n => n.Id));
            Assert.Same(modemB, f.Kernel.SelectedProjectNode);
        }

        [Fact]
        public void DiagnosisUpdate_ReadsTheDeviceStates()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            List<QuaneVelDiagnosisDataItem> items = new List<QuaneVelDiagnosisDataItem>();
            f.Kernel.Diagnosis.ProjectNodeDiagnosisUpdateEvent += (s, e) => items.Add(e.DataItem);

            // One update over the project's nodes raises one event carrying the device state,
            // stores that state on the node, and leaves Diagnosis inactive afterwards.
            Assert.True(f.Kernel.Diagnosis.EndDiagnosisUpdate(f.Kernel.Diagnosis.BeginDiagnosisUpdate(clsGuid.GetGuid(false), f.Kernel.Project.Collection, false, 0, null, null)));

            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED, items.Single().State);
            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED, ((IQuaneVelProjectNodeDiagnosis)modem).State);
            Assert.False(f.Kernel.Diagnosis.Active);
        }

        [Fact]
        public void OpenProject_StartsTheRegisteredLoadActions()
        {
            string file = f.File("autoconnect.PW6");
            f.Save(file);
            clsActionProviderDouble provider = new clsActionProviderDouble();
            // After a load action is registered, opening a project must pass exactly one
            // collection holding exactly this provider to the UI kernel to start.
            f.Kernel.LoadAction.BeginAddActionProvider(clsGuid.GetGuid(false), provider, null, null);

            f.Open(file);

            Assert.Same(provider, f.UIKernel.StartedActions.Single().Single());
        }
    }

    /// <summary>
    /// A load action of the frame, such as its automatic connect (clsProfileConnectHelper).
    /// </summary>
    internal class clsActionProviderDouble : IQuaneVelAsyncActionProvider
    {
        /// <summary>
        /// Only identity and caption are answered; starting or cancelling throws, so the test
        /// depends on the provider being handed on, not run.
        /// </summary>
        public string Id { get { return "{ACTION}"; } }
        public string Version { get { return "1"; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_OTHERS; } }
        public string Caption { get { return "Connect"; } }
        public event EventHandler<QuaneVelEventMessageArgs> MessageEvent;
        public IAsyncResult BeginStartAction(AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndStartAction(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public void CancelAction(IAsyncResult asyncResult) { throw new NotImplementedException(); }
    }
}
