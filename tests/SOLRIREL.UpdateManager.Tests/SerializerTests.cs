/*
 * These tests read the fixture's install description through the XmlSerializer-based classes, save
 * it to a second file and read that file again. AssertItems checks every value of the description,
 * and it runs on both reads so that any loss on writing shows up. A further test removes the DTM
 * items by type and checks that the other items stay. Each instance works in its own temp folder,
 * which is made in the constructor and deleted in Dispose.
 */
using System;
using System.IO;
using System.Linq;

using JALREFEN.Enumerations;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataFile;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;
using Xunit;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// The XmlSerializer model of the .pwupd format (part 018) on the install description that
    /// the update server hands out.
    /// </summary>
    public class SerializerTests : IDisposable
    {
        /// <summary>
        /// The Guid gives each test instance, and so each test, its own folder.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "SerializerTests" + Guid.NewGuid().ToString("N"));

        public SerializerTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            try { Directory.Delete(m_Dir, true); } catch (IOException) { }
        }

        /// <summary>
        /// Each Single() here also fails if an item was duplicated or lost on the way through a
        /// save.
        /// </summary>
        private static void AssertItems(clsDataFileInstallItem file)
        {
            clsDataItemInstallItem item = file.GetItems<clsDataItemInstallItem>().Single();
            Assert.Equal(new object[] { "Demo DTM", "QuaneVel", new DateTime(2024, 5, 6, 7, 8, 9) }, new object[] { item.Caption, item.Vendor, item.LastUpdate });
            // The VERSION Date is date-only in the source, so it reads as midnight.
            Assert.Equal(new object[] { "1.2.0", new DateTime(2024, 5, 6) }, new object[] { item.Version.Version, item.Version.Date });
            Assert.Equal(enumCheckType.REGKEY, item.Version.GetItem<clsDataItemVersionInfoVersion>().CheckType);
            clsDataItemDtm dtm = item.GetItems<clsDataItemDtm>().Single();
            Assert.Equal(new object[] { "{DEMO-DTM}", "1.2.0", new DateTime(2024, 5, 6) }, new object[] { dtm.DtmId, dtm.Version, dtm.Date });
            clsDataItemComponent component = item.GetItems<clsDataItemComponent>().Single();
            Assert.Equal(new object[] { clsUpdateFixture.CPACKAGEID, QuaneVelEnumUpdateInfoType.ID_DTM }, new object[] { component.Id, component.Type });
            clsDataItemDescription description = item.GetItems<clsDataItemDescription>().Single();
            Assert.Equal("Demo DTM 1.2", description.GetItems<clsDataItemText>().Single().Text);
            Assert.Equal("http://127.0.0.1:1/quanevel/demo.html", description.GetItems<clsDataItemFile>().Single().Address);
            // The REGKEY check sits inside UPDATECHECK, so it is reached through that item.
            clsDataItemCheckRegKey check = item.GetItems<clsDataItemUpdateCheck>().Single().GetItems<clsDataItemCheckRegKey>().Single();
            Assert.Equal(new object[] { "HKEY_CURRENT_USER\\Software\\QuaneVel\\DemoDtm", "Version", enumCompareType.VERSION, "1.2.0" },
                new object[] { check.Key, check.Item, check.CompareType, check.Value });
            clsDataItemInstall install = item.GetItems<clsDataItemInstall>().Single();
            // CmdLine comes back with its &quot; entities as plain quotes and with $(PATH) still
            // unexpanded. Only this second argument comes from the InstallDescription call.
            Assert.Equal(new object[] { enumInstallFileType.Zip, enumYesNo.No, enumYesNo.Yes, "/bin/sh", "\"$(PATH)/install.sh\" \"/tmp/installed.txt\"", "http://127.0.0.1:1/quanevel/demo.zip" },
                new object[] { install.InstallFileType, install.RequiresAdminRights, install.RequiresQuaneVelClose, install.Stub, install.CmdLine, install.File.Address });
        }

        [Fact]
        public void InstallDescription_ReadWrittenAndReadAgain_KeepsItsItems()
        {
            string source = Path.Combine(m_Dir, "demo.pwupd");
            // These addresses are only compared as text; nothing is requested from them.
            File.WriteAllText(source, clsUpdateFixture.InstallDescription("http://127.0.0.1:1/", "/tmp/installed.txt"));

            // FactoryLoadFromFile both creates the file object of the given type and loads the
            // path into it.
            clsDataFileInstallItem read = clsDataFileBase.FactoryLoadFromFile<clsDataFileInstallItem>(source);
            AssertItems(read);
            string copy = Path.Combine(m_Dir, "copy.pwupd");
            // Unlike the data-file classes in the other test class, SaveDataToFile here takes the
            // full target path.
            read.SaveDataToFile(copy);

            AssertItems(clsDataFileBase.FactoryLoadFromFile<clsDataFileInstallItem>(copy));
            // The source lists Version before Date, but the saved copy has Date before Version.
            // The writer therefore orders attributes by its own model, and it keeps the date-only
            // form.
            Assert.Contains("<DTM DtmId=\"{DEMO-DTM}\" Date=\"2024-05-06\" Version=\"1.2.0\" />", File.ReadAllText(copy));
        }

        [Fact]
        public void DeleteItem_WithoutAName_RemovesEveryItemOfThatType()
        {
            string source = Path.Combine(m_Dir, "demo.pwupd");
            File.WriteAllText(source, clsUpdateFixture.InstallDescription("http://127.0.0.1:1/", "/tmp/installed.txt"));
            clsDataItemInstallItem item = clsDataFileBase.FactoryLoadFromFile<clsDataFileInstallItem>(source).GetItems<clsDataItemInstallItem>().Single();

            // No name is given, so every DTM item is removed; the component check below shows that
            // other item types are left alone.
            item.DeleteItem<clsDataItemDtm>();

            Assert.Empty(item.GetItems<clsDataItemDtm>());
            Assert.Single(item.GetItems<clsDataItemComponent>());
        }
    }
}
