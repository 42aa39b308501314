/*
 * These tests feed .pwupd XML to the data-file classes, write it back into a temp folder and read
 * it again, checking which values survive the round trip and which are dropped or defaulted. Each
 * test instance makes its own folder in the constructor and removes it in Dispose. The
 * LocalInstallItem helper loads an in-memory document with one LOCALINSTALLITEM and returns the
 * parsed item. The round-trip tests then put that item into a new file with SetItem, set the
 * file's name and save.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;

using JALREFEN.Enumerations;
using SOLRIREL.UpdateManager.Classes.Data.DataFile;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using Xunit;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// The rules by which the update manager reads and writes its .pwupd files.
    /// </summary>
    public class PwupdFileTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance for each test, and the Guid in "N" form gives each instance
        /// its own folder, so no test sees another's files.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "PwupdFileTests" + Guid.NewGuid().ToString("N"));

        public PwupdFileTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            // The delete is recursive. An IOException, such as a file still being open, is
            // swallowed so that cleanup cannot fail a test that passed.
            try { Directory.Delete(m_Dir, true); } catch (IOException) { }
        }

        /// <summary>
        /// The item always gets Id 1234, plus whatever attributes are passed in. Single() fails the
        /// test if the loader yields no item or more than one.
        /// </summary>
        private clsDataItemLocalInstallItem LocalInstallItem(string attributes)
        {
            clsDataFileLocalInstallItem file = new clsDataFileLocalInstallItem(null);
            // The two-argument LoadData takes a file name and the XML text itself, so nothing is
            // read from disk here.
            file.LoadData("1234.pwupd", "<PWUPDATEMANAGER><LOCALINSTALLITEM Id=\"1234\" " + attributes + " /></PWUPDATEMANAGER>");
            return file.GetItems<clsDataItemLocalInstallItem>().Single();
        }

        /// <summary>
        /// The minute-only form is read with zero seconds and the date-only form at midnight. The
        /// dotted day-first form is not an accepted format, so Date stays null instead of the load
        /// throwing.
        /// </summary>
        [Theory]
        [InlineData("2020-01-02 10:30:15", "2020-01-02 10:30:15")]
        [InlineData("2020-01-02 10:30", "2020-01-02 10:30:00")]
        [InlineData("2020-01-02", "2020-01-02 00:00:00")]
        [InlineData("02.01.2020", null)]
        public void DateAttribute_ReadInItsFormats(string text, string expected)
        {
            DateTime? date = LocalInstallItem("Date=\"" + text + "\"").Date;

            // Formatting to one fixed pattern, with null standing for "no value", lets a single
            // assertion cover both the parsed and the unparsed cases.
            Assert.Equal(expected, date.HasValue ? date.Value.ToString("yyyy-MM-dd HH:mm:ss") : null);
        }

        [Fact]
        public void LocalInstallItem_WrittenAndReadBack_KeepsItsStateWhereValuesParse()
        {
            // State is given in lower case and LocalFileSize as "12x", which is not a number.
            // ErrorDate has no seconds. The expectations below show that each value is parsed or
            // defaulted on its own.
            clsDataItemLocalInstallItem item = LocalInstallItem("Caption=\"Demo\" State=\"id_paused\" LocalFile=\"1234.tmp\" LocalFileSize=\"12x\" Error=\"Timeout\" ErrorDate=\"2020-01-02 10:30\"");
            clsDataFileLocalInstallItem file = new clsDataFileLocalInstallItem(null);
            file.Filename = "1234.pwupd";
            file.SetItem(item, item.Id);

            file.SaveDataToFile(m_Dir);
            clsDataFileLocalInstallItem read = new clsDataFileLocalInstallItem(null);
            read.LoadData(Path.Combine(m_Dir, "1234.pwupd"));

            clsDataItemLocalInstallItem back = read.GetItems<clsDataItemLocalInstallItem>().Single();
            // LocalFileSize falls back to 0 because "12x" does not parse. 0L is written as a long
            // because boxed values compare by type as well as by value.
            Assert.Equal(new object[] { "1234", "Demo", QuaneVelEnumUpdateInfoDownloadState.ID_PAUSED, "1234.tmp", 0L, "Timeout", new DateTime(2020, 1, 2, 10, 30, 0) },
                new object[] { back.Id, back.Caption, back.State, back.LocalFile, back.LocalFileSize, back.Error, back.ErrorDate });
            // The enum read from "id_paused" is written back in its upper-case form.
            Assert.Contains("State=\"ID_PAUSED\"", File.ReadAllText(Path.Combine(m_Dir, "1234.pwupd")));
        }

        [Fact]
        public void LocalInstallItem_WrittenUnderACultureWithAnotherTimeSeparator_KeepsItsDate()
        {
            clsDataItemLocalInstallItem item = LocalInstallItem("Caption=\"Demo\" Error=\"Timeout\" ErrorDate=\"2020-01-02 10:30:15\"");
            clsDataFileLocalInstallItem file = new clsDataFileLocalInstallItem(null);
            file.Filename = "1234.pwupd";
            file.SetItem(item, item.Id);
            // Custom date patterns replace ":" with the current culture's time separator. Under
            // this culture, an unguarded writer would therefore produce a time with dots, which
            // the reader would not take back.
            CultureInfo culture = (CultureInfo)CultureInfo.InvariantCulture.Clone();
            culture.DateTimeFormat.TimeSeparator = ".";
            // The culture changes only around the save and is restored in finally, so the read
            // below and later tests run under the original culture.
            CultureInfo saved = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = culture;
            try
            {
                file.SaveDataToFile(m_Dir);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = saved;
            }
            clsDataFileLocalInstallItem read = new clsDataFileLocalInstallItem(null);
            read.LoadData(Path.Combine(m_Dir, "1234.pwupd"));

            Assert.Equal(new DateTime(2020, 1, 2, 10, 30, 15), read.GetItems<clsDataItemLocalInstallItem>().Single().ErrorDate);
        }

        [Fact]
        public void DescriptionText_WithMarkupCharacters_ReadAndWrittenUnchanged()
        {
            // The text holds &amp;, &lt; and &gt; entities. Reading them decoded after a save and
            // reload shows that the writer escapes them again instead of writing raw markup.
            clsDataFileInstallItem file = new clsDataFileInstallItem(null);
            file.LoadData("demo.pwupd", "<PWUPDATEMANAGER><INSTALLITEM Id=\"DEMO\"><DESCRIPTION><TEXT>R&amp;D &lt;beta&gt;</TEXT></DESCRIPTION></INSTALLITEM></PWUPDATEMANAGER>");
            file.SaveDataToFile(m_Dir);
            clsDataFileInstallItem read = new clsDataFileInstallItem(null);
            read.LoadData(Path.Combine(m_Dir, "demo.pwupd"));

            Assert.Equal("R&D <beta>", read.GetItems<clsDataItemInstallItem>().Single().GetItem<clsDataItemDescription>().GetItem<clsDataItemText>().Text);
        }

        [Fact]
        public void ServerFile_KeepsTheFirstItemOfAnIdAndSkipsUnknownElements()
        {
            clsDataFileServer file = new clsDataFileServer(null);
            // Both SERVER elements without an Id are meant to collide on the same default Id, and
            // MIRROR is an element the server file does not know.
            file.LoadData("quanevel.pwupd", "<PWUPDATEMANAGER><SERVER Id=\"A\" Caption=\"first\"><FILE Address=\"http://127.0.0.1/a.pwupd\" /></SERVER>" +
                "<SERVER Caption=\"no id\" /><SERVER Caption=\"no id again\" /><MIRROR Id=\"B\" /></PWUPDATEMANAGER>");

            // An item without an Id takes its element name as Id. The second id-less SERVER
            // therefore duplicates "SERVER" and is dropped, leaving the first one.
            Assert.Equal(new[] { "A:first", "SERVER:no id" }, file.GetItems<clsDataItemServer>().Select(s => s.Id + ":" + s.Caption));

            file.SaveDataToFile(m_Dir);

            string written = File.ReadAllText(Path.Combine(m_Dir, "quanevel.pwupd"));
            Assert.Contains("<SERVER Id=\"A\" Caption=\"first\">", written);
            Assert.Contains("<FILE Address=\"http://127.0.0.1/a.pwupd\" />", written);
            // The defaulted Id is not written back as an attribute, and the unknown MIRROR element
            // is not written at all.
            Assert.Contains("<SERVER Caption=\"no id\" />", written);
            Assert.DoesNotContain("MIRROR", written);
        }
    }
}
