using System;
using System.Runtime.InteropServices;
using MelmeNix.DtmRuntime.Fdt1.Persistence;
using Ralronex.COMInterop;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>The persistence of an FDT 1.2 DTM's data (its IPersistStreamInit stream) by the runtime's formatter.</summary>
    [Collection(Fdt1RuntimeCollection.Name)]
    public class PersistenceTests
    {
        /// <summary>
        /// One runtime frame, started once and shared by every test class of the collection; the
        /// formatter needs its aspects.
        /// </summary>
        private readonly Fdt1RuntimeFixture fixture;

        public PersistenceTests(Fdt1RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void StreamPersistedDtmData_IsLoadedBackIntoANewInstance()
        {
            var formatter = new DtmBinaryFormatter(fixture.Aspects);
            // Saved as a length byte followed by the bytes, so these 4 data bytes make a 5-byte
            // stream.
            var saved = new StreamPersistedDtm { Data = new byte[] { 1, 2, 3, 250 } };

            byte[] buffer = formatter.Serialize(saved, out DtmPersistenceFormat format);
            // A new instance whose Data stays null until Deserialize makes Load fill it from the
            // buffer.
            var loaded = new StreamPersistedDtm();
            formatter.Deserialize(loaded, buffer);

            Assert.Equal(DtmPersistenceFormat.PersistStream, format);
            Assert.Equal(saved.Data, loaded.Data);
        }

        [Fact]
        public void PropertyBagPersistedDtmData_IsLoadedBackIntoANewInstance()
        {
            var formatter = new DtmBinaryFormatter(fixture.Aspects);
            // Address is boxed as an int and Ranges as a double array when saved. Load casts them
            // back to exactly those types, so the bag must return each value with its type
            // unchanged.
            var saved = new PropertyBagPersistedDtm { Tag = "TT-101", Address = 7, Ranges = new[] { 0.5, 99.5 } };

            byte[] buffer = formatter.Serialize(saved, out DtmPersistenceFormat format);
            var loaded = new PropertyBagPersistedDtm();
            formatter.Deserialize(loaded, buffer);

            Assert.Equal(DtmPersistenceFormat.PersistPropertyBag, format);
            Assert.Equal("TT-101", loaded.Tag);
            Assert.Equal(7, loaded.Address);
            Assert.Equal(saved.Ranges, loaded.Ranges);
        }

        [Fact]
        public void StreamSize_IsTheWrittenDataLength_WhenTheStreamGrowsWhileSaving()
        {
            var dtm = new SizeReadingDtm { Data = new byte[] { 1, 2, 3, 250 } };

            new DtmBinaryFormatter(fixture.Aspects).Serialize(dtm, out DtmPersistenceFormat _);

            Assert.Equal(5, dtm.SavedSize);
            Assert.Equal(5, dtm.ClonedSize);
        }

        [Fact]
        public void AClonedStream_TakesDataWrittenPastItsEnd()
        {
            // Save writes 3 bytes (the length 2, then 1 and 2). The clone then appends one byte at
            // the end, so it must report 4, one more than the 3 that GetSizeMax gives.
            var dtm = new CloneWritingDtm { Data = new byte[] { 1, 2 } };

            new DtmBinaryFormatter(fixture.Aspects).Serialize(dtm, out DtmPersistenceFormat _);

            Assert.Equal(4, dtm.ClonedSize);
        }

        [Fact]
        public void DtmWithoutPersistenceInterface_IsRefused()
        {
            var formatter = new DtmBinaryFormatter(fixture.Aspects);

            // DtmWithoutPersistence implements only IDtm, with neither persistence interface, so
            // the test expects Serialize to throw.
            Assert.Throws<MelmeNix.Runtime.Exceptions.RuntimeFrameException>(() => formatter.Serialize(new DtmWithoutPersistence(), out DtmPersistenceFormat _));
        }

        /// <summary>An FDT 1.2 DTM (its COM object) that keeps its data in an IPersistStreamInit stream.</summary>
        private class StreamPersistedDtm : DtmWithoutPersistence, UCOMIPersistStreamInit
        {
            /// <summary>
            /// Held in memory only. Save and Load move it to and from the stream as a length byte
            /// followed by the bytes.
            /// </summary>
            public byte[] Data { get; set; }

            public void GetClassID(out Guid pClassID)
            {
                pClassID = Guid.Empty;
            }

            public int IsDirty()
            {
                return 0;
            }

            public void Load(UCOMIStream pStm)
            {
                // The first byte holds the data length, so Load reads it before sizing Data. A
                // length byte of 0 leaves Data as an empty array.
                var length = new byte[1];
                pStm.Read(length, 1, IntPtr.Zero);
                Data = new byte[length[0]];
                pStm.Read(Data, Data.Length, IntPtr.Zero);
            }

            public void Save(UCOMIStream pStm, bool fClearDirty)
            {
                // The length goes into a single byte, so this layout fits data of at most 255
                // bytes.
                pStm.Write(new[] { (byte)Data.Length }, 1, IntPtr.Zero);
                pStm.Write(Data, Data.Length, IntPtr.Zero);
            }

            public void GetSizeMax(out long pCbSize)
            {
                // One length byte plus the data: 5 for the 4-byte array of the first test, 3 for
                // the 2-byte array of the clone test.
                pCbSize = Data.Length + 1;
            }

            public void InitNew()
            {
            }
        }

        /// <summary>A stream-persisted DTM that gives no size ahead and asks the stream and its clone for their size after saving.</summary>
        private class SizeReadingDtm : StreamPersistedDtm, UCOMIPersistStreamInit
        {
            public long SavedSize { get; private set; }

            public long ClonedSize { get; private set; }

            /// <summary>
            /// The class re-declares the interface, so calls through it land here. The unqualified
            /// Save below is the base class's public method, which writes the data.
            /// </summary>
            void UCOMIPersistStreamInit.Save(UCOMIStream pStm, bool fClearDirty)
            {
                Save(pStm, fClearDirty);
                pStm.Clone(out UCOMIStream clone);
                // Flag 1 is STATFLAG_NONAME: only the sizes are wanted, not the stream's name.
                pStm.Stat(out STATSTG stat, 1);
                clone.Stat(out STATSTG cloneStat, 1);
                SavedSize = stat.cbSize;
                ClonedSize = cloneStat.cbSize;
            }

            void UCOMIPersistStreamInit.GetSizeMax(out long pCbSize)
            {
                // A size of 0 is less than the 5 bytes Save writes, so the stream has to grow past
                // any size taken from here.
                pCbSize = 0;
            }
        }

        /// <summary>A stream-persisted DTM that appends a byte to a clone of its stream after saving.</summary>
        private class CloneWritingDtm : StreamPersistedDtm, UCOMIPersistStreamInit
        {
            public long ClonedSize { get; private set; }

            void UCOMIPersistStreamInit.Save(UCOMIStream pStm, bool fClearDirty)
            {
                Save(pStm, fClearDirty);
                pStm.Clone(out UCOMIStream clone);
                // Origin 2 is STREAM_SEEK_END, which places the clone at the end of the written
                // data before it appends.
                clone.Seek(0, 2, IntPtr.Zero);
                clone.Write(new byte[] { 9 }, 1, IntPtr.Zero);
                clone.Stat(out STATSTG stat, 1);
                ClonedSize = stat.cbSize;
            }
        }

        /// <summary>An FDT 1.2 DTM (its COM object) that keeps its data in a property bag.</summary>
        private class PropertyBagPersistedDtm : DtmWithoutPersistence, MelmeNix.Interop.UCOMIPersistPropertyBag
        {
            public string Tag { get; set; }

            public int Address { get; set; }

            public double[] Ranges { get; set; }

            public void GetClassID(out Guid pClassID)
            {
                pClassID = Guid.Empty;
            }

            public void InitNew()
            {
            }

            public void Load(MelmeNix.Interop.UCOMIPropertyBag pPropBag, MelmeNix.Interop.UCOMIErrorLog pErrorLog)
            {
                // The names match those that Save writes. Each value comes back as an object and
                // is cast to the type it was saved with.
                pPropBag.Read("tag", out object tag, pErrorLog);
                pPropBag.Read("address", out object address, pErrorLog);
                pPropBag.Read("ranges", out object ranges, pErrorLog);
                Tag = (string)tag;
                Address = (int)address;
                Ranges = (double[])ranges;
            }

            public void Save(MelmeNix.Interop.UCOMIPropertyBag pPropBag, bool fClearDirty, bool fSaveAllProperties)
            {
                // The property bag's Write takes each value by reference as an object, so each
                // property is boxed into a local first.
                object tag = Tag, address = Address, ranges = Ranges;
                pPropBag.Write("tag", ref tag);
                pPropBag.Write("address", ref address);
                pPropBag.Write("ranges", ref ranges);
            }
        }

        /// <summary>An FDT 1.2 DTM (its COM object) that offers no persistence interface.</summary>
        private class DtmWithoutPersistence : Ralronex.Fdt100.IDtm
        {
            public bool Environment(string systemTag, Ralronex.Fdt100.IFdtContainer container) => true;
            public bool InitNew(string deviceType) => true;
            public bool Config(string userInfo) => true;
            public bool SetCommunication(Ralronex.Fdt100.IFdtCommunication communication) => true;
            public bool PrepareToRelease() => true;
            public bool PrepareToReleaseCommunication() => true;
            public bool ReleaseCommunication() => true;
            public bool PrepareToDelete() => true;
            public bool SetLanguage(int languageId) => true;
            public string GetFunctions(string operationState) => string.Empty;
            public bool InvokeFunctionRequest(string invokeId, string functionCall) => true;
            public bool PrivateDialogEnabled(bool enabled) => true;
        }
    }
}
