/*
 * Round-trip tests for the project file. Each test builds project content through the kernel
 * fixture, saves it, clears the project with New and opens the file again, then compares what
 * comes back. Clearing before reopening makes sure values are read from disk and not left over in
 * memory. Node Ids, tagnames, sort keys, persistent data, child order, plant nodes and persistent
 * objects must all survive this cycle. A file that is not a project must be refused without
 * touching the loaded project. xUnit builds a new instance for every test, so each test gets its
 * own fixture, kernel and temporary folder.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil5;
using Xunit;

namespace SOLRIREL.Tests
{
    /// <summary>
    /// The rules of the project file the kernel writes and reads back.
    /// </summary>
    public class ProjectFileTests : IDisposable
    {
        /// <summary>
        /// A fresh kernel, device-object double and temporary data folder for this test; Dispose
        /// below stops the kernel and removes the folder.
        /// </summary>
        private readonly clsKernelFixture f = new clsKernelFixture();

        public void Dispose() { f.Dispose(); }

        /// <summary>
        /// Saves to rules.PW6, starts a new empty project and opens the file again, asserting that
        /// each step succeeded. The node is then looked up by its old Id, so every caller also
        /// requires Ids to be kept in the file.
        /// </summary>
        private IQuaneVelProjectNode SaveAndReopen(IQuaneVelProjectNode node)
        {
            string file = f.File("rules.PW6");
            Assert.True(f.Save(file));
            Assert.True(f.New());
            Assert.True(f.Open(file));
            return f.Kernel.Project.GetProjectNode(node.Id);
        }

        [Fact]
        public void NodeData_WithMarkupLineBreaksAndSpaces_ReadsBackUnchanged()
        {
            // The tagname holds angle brackets, an ampersand and quotes, so it must be escaped on
            // save and restored exactly.
            IQuaneVelProjectNode node = f.AddDevice(null, "HART Modem", "<MODEM & \"1\">");
            clsDescriptorDouble descriptor = new clsDescriptorDouble("{OTHER}");
            // Leading and trailing spaces, a CRLF, a tab and markup characters: any trimming,
            // line-end change or lost escaping on save makes the comparison below fail.
            string data = "  <dataset a=\"1\">\r\n\tline 2 & more</dataset>\n ";
            // The data is written through this descriptor object and read back below through the
            // same object.
            node.EndSetPersistentData(node.BeginSetPersistentData(clsGuid.GetGuid(false), descriptor, data, null, null));
            node.EndSetSortKey(node.BeginSetSortKey(clsGuid.GetGuid(false), "Tag", null, null));

            IQuaneVelProjectNode read = SaveAndReopen(node);

            Assert.Equal(data, read.EndGetPersistentData(read.BeginGetPersistentData(clsGuid.GetGuid(false), descriptor, null, null)));
            Assert.Equal("<MODEM & \"1\">", read.Tagname);
            Assert.Equal("Tag", read.SortKey);
            // CreationDate is compared with the value from before saving, so it must come from the
            // file and not be set anew when the file is opened.
            Assert.Equal(node.CreationDate, read.CreationDate);
        }

        [Fact]
        public void NodeOrder_KeepsTheSortedOrderOfSiblings()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            f.AddDevice(modem, "Flowmeter", "FT-3");
            f.AddDevice(modem, "Flowmeter", "FT-1");
            f.AddDevice(modem, "Flowmeter", "FT-2");
            f.Kernel.Project.EndSortProjectNodes(f.Kernel.Project.BeginSortProjectNodes(clsGuid.GetGuid(false), modem.Id, false, null, null));

            IQuaneVelProjectNode read = SaveAndReopen(modem);

            // The devices were added as FT-3, FT-1, FT-2. After sorting with the flag false, the
            // expected order is FT-3, FT-2, FT-1, which is descending by tagname, and it must be
            // the order read back from the file.
            Assert.Equal(new[] { "FT-3", "FT-2", "FT-1" }, read.Children.Select(n => n.Tagname));
        }

        [Fact]
        public void FileThatIsNoProject_IsRefusedAndTheProjectStays()
        {
            f.AddDevice(null, "HART Modem", "MODEM1");
            string other = f.File("other.PW6");
            // Well-formed XML, but with a root element of another kind.
            File.WriteAllText(other, "<?xml version=\"1.0\"?><Something/>");
            string broken = f.File("broken.PW6");
            // The elements are never closed, so this text cannot be parsed as XML.
            File.WriteAllText(broken, "<QuaneVelProject><ProjectNodes>");

            Assert.False(f.Open(other));
            Assert.False(f.Open(broken));

            // Two error entries with this text are expected for the two refused opens, and the
            // device added before must still be the only project node.
            Assert.Equal(2, f.Kernel.ErrorHandler.Collection.Count(e => e.Description.Contains("keine QuaneVel Projektdatei")));
            Assert.Equal("MODEM1", f.Kernel.Project.Collection.Single().Tagname);
        }

        [Fact]
        public void Template_IsSavedWithoutRenamingAndOpensAsUnnamedProject()
        {
            string project = f.File("project.PW6");
            string template = f.File("template.TP6");
            // Saving first gives the project a name, the file path, which saving the template
            // below must leave as it is.
            f.Save(project);
            f.AddDevice(null, "HART Modem", "MODEM1");

            // Saving a template keeps both the project name and the change flag that AddDevice
            // set.
            Assert.True(f.Action.EndSaveTemplate(f.Action.BeginSaveTemplate(clsGuid.GetGuid(false), template, null, null)));
            Assert.Equal(project, f.Kernel.Project.Name);
            Assert.True(f.Kernel.Project.Changed);

            // Opened with ID_SAVE_NO. The result must be a project with an empty name that still
            // holds the template's device.
            Assert.True(f.Action.EndOpenTemplate(f.Action.BeginOpenTemplate(clsGuid.GetGuid(false), template, QuaneVelEnumSaveMode.ID_SAVE_NO, null, null)));
            Assert.Equal("", f.Kernel.Project.Name);
            Assert.Equal("MODEM1", f.Kernel.Project.Collection.Single().Tagname);
        }

        [Fact]
        public void PlantNodes_KeepTheirTreeIconAndProjectNode()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            IQuaneVelPlant plant = f.Kernel.Plant;
            // A top-level area with a system icon, so the test checks that an icon is written and
            // read back.
            IQuaneVelPlantNode area = plant.EndAddPlantNode(plant.BeginAddPlantNode(clsGuid.GetGuid(false), null, null, "Area 1", SystemIcons.Information, null, null, null));
            // A child of the area that refers to the modem project node.
            plant.EndAddPlantNode(plant.BeginAddPlantNode(clsGuid.GetGuid(false), area, area, "Pump", null, modem, null, null));
            Assert.True(plant.Changed);

            // The returned node is not used. The plant reference taken before is read afterwards,
            // so the test relies on the kernel refilling that same object from the file.
            SaveAndReopen(modem);

            IQuaneVelPlantNode read = plant.Collection.First();
            // Loading must leave the plant unchanged, although adding nodes set Changed above.
            Assert.False(plant.Changed);
            Assert.Equal("Area 1", read.Caption);
            Assert.NotNull(read.Icon);
            Assert.Equal("Pump", read.Children.Single().Caption);
            // The link must resolve to the very node object the reopened project returns, not to a
            // copy.
            Assert.Same(f.Kernel.Project.GetProjectNode(modem.Id), read.Children.Single().ProjectNode);
        }

        [Fact]
        public void PersistentObjects_KeepTheirItemTreeAndEmptyValues()
        {
            IQuaneVelDatabase db = f.Kernel.Database;
            // A persistent object with its own descriptor, outside the project tree. The item
            // reference is kept through New and Open.
            IQuaneVelPersistentDataItem item = db.EndAddPersistentObject(db.BeginAddPersistentObject(new clsDescriptorDouble("{SETTINGS}"), null, null));
            // Builds Window=left with a child Size=42, and a sibling Empty whose value is null.
            item.AddItem("Window", "left").AddItem("Size", 42);
            item.AddItem("Empty", null);

            f.Save(f.File("objects.PW6"));
            f.New();
            // New empties this same object's items, so its tree must be rebuilt from the file when
            // it is opened.
            Assert.Empty(item.Items);
            f.Open(f.File("objects.PW6"));

            Assert.Null(item.Value);
            Assert.Equal("left", item.GetItem("Window").Value);
            // The integer 42 comes back as the string "42", so values are read back as text.
            Assert.Equal("42", item.GetItem("Window").GetItem("Size").Value);
            // A null value must stay null and not turn into an empty string.
            Assert.Null(item.GetItem("Empty").Value);
        }

        [Fact]
        public void NodeOfAMissingDeviceObject_StaysInTheProjectNotLoaded()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, "HART Modem", "MODEM1");
            string file = f.File("missingaddin.PW6");
            f.Save(file);
            // Empties the add-in list, stops the kernel, deletes DeviceCatalogue.xml and starts a
            // fresh kernel. Unlike the fixture constructor, this does not scan the catalogue.
            f.UIKernel.Addins.Clear();
            f.Stop();
            File.Delete(Path.Combine(f.DataPath, "DeviceCatalogue.xml"));
            f.Kernel = f.Start();

            // Opening still succeeds. The node keeps its device name from the file but is not
            // loaded, and an error entry names the node as its source.
            Assert.True(f.Open(file));

            IQuaneVelProjectNode read = f.Kernel.Project.GetProjectNode(modem.Id);
            Assert.False(read.Loaded);
            Assert.Null(read.CatalogueObject);
            Assert.Equal("HART Modem", read.DeviceName);
            Assert.Contains(f.Kernel.ErrorHandler.Collection, e => e.Source == read);
        }
    }
}
