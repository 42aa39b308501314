/*
 * Keeps COM property bags as byte buffers, provides an in-memory COM stream, creates COM objects
 * in process or through a surrogate, and wraps FDT channel calls for DTM proxies. A property bag
 * buffer is either a "1.0" header followed by JSON, or an older binary-formatted sorted list that
 * is upgraded to the same property list on load. Both bag wrappers hand every call to one shared
 * implementation, which owns a COM variant formatter that Write and the loading constructor use on
 * each property. The channel proxy base logs each call and turns channel failures into DTM
 * exceptions, with null reported separately.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Persistence {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using Ralronex.COMInterop;
    using MmSoftware.BinarySerialization;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.Serialization.Json;
    using System.Text;
    /// <summary>
    /// Holds the named properties behind both property bag wrappers and converts them to and from
    /// the persisted byte buffer; after Dispose its fields are null, so no member may be used
    /// afterwards.
    /// </summary>
    internal sealed class UComPropertyBagImpl  : IDisposable
    {
        /// <summary>
        /// Insertion-ordered list; ImportProperty keeps one entry per name for properties added
        /// through it, replacing rather than duplicating.
        /// </summary>
        private List<UComProperty> _propertyList;
        private StringBuilder _errorLog;
        /// <summary>
        /// COM formatter created once per instance and passed to every property's Serialize or
        /// Deserialize call; Dispose releases it.
        /// </summary>
        private global::Interop.NativeUtilities.IComVariantFormatter _variantFormatter;

        public UComPropertyBagImpl()
        {
            this._propertyList = new List<UComProperty>();
            this._errorLog = new StringBuilder();
            this._variantFormatter = NativeUtilities.CreateComVariantFormatter();
        }

        /// <summary>
        /// Chooses the load path from the first bytes: a buffer starting with the Version1 header
        /// is read as JSON, any other buffer goes to the legacy binary reader; a null buffer fails
        /// with NullReferenceException inside HasHeader.
        /// </summary>
        public UComPropertyBagImpl(byte[] dataBuffer)
            : this()
        {
            if (HasHeader(dataBuffer))
            {
                // The stream starts after the header, so for a buffer whose first three bytes are
                // the header, JSON reading begins at offset 3 and covers the remaining Length - 3
                // bytes.
                using (var stream = new MemoryStream(dataBuffer, Version1.Length, dataBuffer.Length - Version1.Length))
                {
                    var serializer = new DataContractJsonSerializer(typeof(List<UComProperty>));
                    this._propertyList = (List<UComProperty>)serializer.ReadObject(stream);
                    foreach (var property in this._propertyList)
                    {
                        // Properties are serialized by Write before they are stored, so each one
                        // read back from JSON is deserialized with the same formatter.
                        property.Deserialize(this._variantFormatter);
                    }
                    // Returning here keeps the JSON path from falling into the legacy block below,
                    // which would try to read the same bytes as binary.
                    return;
                }
            }
            {
                // Legacy properties are built from the key and value directly; no Serialize call
                // happens on this path.
                var old = new Legacy(dataBuffer);
                this._propertyList = old.UpgradeToMm32();
            }
        }

        #region Serialization

        /// <summary>
        ///    Data is stored in different ways over the time.
        ///    * Version 0: The byte array was written by the MmBinaryFormatter. It is still read, restricted to trusted assemblies, and upgraded.
        ///    * Version 1: The data is serialized as JSON. To enable an internal upgrade this Json serialization starts with a mark.
        /// </summary>
        private static readonly byte[] Version1 = System.Text.Encoding.UTF8.GetBytes("1.0");
        #endregion

        /// <summary>
        /// Finalizer path: releases the formatter without touching managed state, and swallows any
        /// exception so finalization never throws.
        /// </summary>
        ~UComPropertyBagImpl()
        {
            try
            {
                this.Dispose(false);
            }
            catch (Exception)
            {
                // Any exceptions that may be thrown here will be ignored.
            }
        }

        /// <summary>
        /// Produces a new array on each get: the header bytes followed by the JSON of the whole
        /// list, which the buffer constructor reads back through its header path.
        /// </summary>
        public byte[] Buffer
        {
            get
            {
                using (var buffer = new MemoryStream())
                {
                    // The header must come first; without it HasHeader returns false and a reload
                    // would try the legacy binary path.
                    buffer.Write(Version1, 0, Version1.Length);
                    var serializer = new DataContractJsonSerializer(typeof(List<UComProperty>));
                    serializer.WriteObject(buffer, this._propertyList);

                    return buffer.ToArray();
                }
            }
        }

        public int PropertyCount { get => this._propertyList.Count; }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Index is zero-based up to PropertyCount - 1; an index outside that range throws
        /// ArgumentOutOfRangeException from the list indexer.
        /// </summary>
        public UComProperty GetProperty(int index)
        {
            return this._propertyList[index];
        }

        /// <summary>
        /// Builds a property from raw bytes plus its variant type and info, deserializes it with
        /// the shared formatter, then adds it or replaces the entry with the same name.
        /// </summary>
        public void ImportNewProperty(byte[] dataBuffer, string comVariantType, ushort comVariantInfo)
        {
            var property = new UComProperty(comVariantType, dataBuffer, comVariantInfo);
            property.Deserialize(this._variantFormatter);
            this.ImportProperty(property);
        }

        /// <summary>
        /// Returns true and the stored variant when a property with that exact name exists;
        /// otherwise sets variant to null and returns false instead of throwing.
        /// </summary>
        public bool ReadProperty(string propertyName, out object variant)
        {
            // String equality here is ordinal and case-sensitive, so "Tag" and "tag" are different
            // properties.
            var entry = this._propertyList.FirstOrDefault(x => x.Name == propertyName);
            if (entry != null)
            {
                variant = entry.ValueVariant;
                return true;
            }

            variant = null;
            return false;
        }

        /// <summary>
        /// Wraps the value in a new property, serializes it with the shared formatter, and stores
        /// it under the name, replacing any existing entry of that name.
        /// </summary>
        public void Write(string propertyName, object variant)
        {
            var property = new UComProperty(propertyName, variant);
            property.Serialize(this._variantFormatter);
            this.ImportProperty(property);
        }

        /// <summary>
        /// Builds the error info a bag passes to the caller's error log when a property is missing;
        /// the message is formatted with the invariant culture.
        /// </summary>
        public EXCEPINFO BuildReadException(string propertyName)
        {
            var message = string.Format(System.Globalization.CultureInfo.InvariantCulture, Resources.DtmContainerResources.DTMBinaryFormatter001, propertyName);
            return new EXCEPINFO { bstrDescription = message, bstrSource = "DTM BinaryFormatter Read." };
        }

        /// <summary>
        /// Appends one line per error in the form name:description followed by a newline, e.g.
        /// Speed:not found\n.
        /// </summary>
        public void AddError(string propertyName, EXCEPINFO exceptionInfo)
        {
            this._errorLog.Append(propertyName).Append(":").Append(exceptionInfo.bstrDescription).Append("\n");
        }

        public string GetErrorLogs()
        {
            return this._errorLog.ToString();
        }
        #region Helper/Local Implementation
        /// <summary>
        /// Byte-wise prefix check against the Version1 header bytes.
        /// </summary>
        private static bool HasHeader(byte[] dataBuffer)
        {
            var headerSize = Version1.Length;
            // The buffer must be strictly longer than the header, so a buffer that holds only the
            // three header bytes counts as headerless and goes to the legacy reader.
            if (dataBuffer.Length <= headerSize)
            {
                return false;
            }

            for (int i = 0; i < headerSize; i++)
            {
                if (dataBuffer[i] != Version1[i])
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// managedDisposal is true from Dispose and false from the finalizer; in both cases the
        /// list and formatter references end up null.
        /// </summary>
        private void Dispose(bool managedDisposal)
        {
            if (managedDisposal)
            {
                if (this._propertyList != null)
                {
                    this._propertyList.Clear();
                    this._propertyList = null;
                }

                if (this._variantFormatter != null)
                {
                    ComObjectHelper.ReleaseComObject(this._variantFormatter);
                    this._variantFormatter = null;
                }
            }
            else
            {
                this._propertyList = null;
                ComObjectHelper.ReleaseComObject(this._variantFormatter);
                this._variantFormatter = null;
            }

            // Cleared on both paths, so AddError and GetErrorLogs fail after disposal.
            this._errorLog = null;
        }

        /// <summary>
        /// Linear search by name: the first match is overwritten in place, keeping its position;
        /// with no match the item is appended at the end.
        /// </summary>
        private void ImportProperty(UComProperty newitem)
        {
            var flagFound = false;
            for (var i = 0; i < this._propertyList.Count; i++)
            {
                if (this._propertyList[i].Name == newitem.Name)
                {
                    this._propertyList[i] = newitem;
                    flagFound = true;
                    break;
                }
            }

            if (!flagFound)
            {
                this._propertyList.Add(newitem);
            }
        }

        /// <summary>
        /// Reader for the old buffer format, a SortedList of name to value written by
        /// MmBinaryFormatter.
        /// </summary>
        private sealed class Legacy
        {
            private readonly System.Collections.SortedList memberList;

            public Legacy(byte[] dataBuffer)
            {
                using (var stream = new MemoryStream(dataBuffer))
                {
                    var formatter = new MmBinaryFormatter();
                    // Deserialization accepts types only from the assemblies registered here: the
                    // one holding FdtDatatype<>, mscorlib and System.
                    formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
                    formatter.TypeWhiteList.AddTrustedAssembly("mscorlib", true, true);
                    formatter.TypeWhiteList.AddTrustedAssembly("System", true, true);
                    // The root object must be a SortedList; any other root type ends in
                    // InvalidCastException.
                    this.memberList = (System.Collections.SortedList)formatter.Deserialize(stream);
                }
            }

            /// <summary>
            /// Turns each sorted-list entry into a property, in the list's key order.
            /// </summary>
            internal List<UComProperty> UpgradeToMm32()
            {
                var retValue = new List<UComProperty>();

                for (int i = 0; i < this.memberList.Count; ++i)
                {
                    // Keys are cast to string, so a non-string key throws InvalidCastException and
                    // stops the whole load.
                    retValue.Add(new UComProperty((string)this.memberList.GetKey(i), this.memberList.GetByIndex(i)));
                }

                return retValue;
            }
        }

        #endregion
    }

    /// <summary>
    /// Exposes the shared implementation through the COM property bag and error log interfaces used
    /// by the Ralronex interop types.
    /// </summary>
    internal sealed class UComPropertyBagRalroNex : UCOMIErrorLog, UCOMIPropertyBag, IDisposable
    {
        private readonly UComPropertyBagImpl _impl;

        public UComPropertyBagRalroNex()
        {
            this._impl = new UComPropertyBagImpl();
        }

        public UComPropertyBagRalroNex(byte[] dataBuffer)
        {
            this._impl = new UComPropertyBagImpl(dataBuffer);
        }

        public byte[] Buffer
        {
            get { return this._impl.Buffer; }
        }

        public void Dispose()
        {
            this._impl.Dispose();
        }

        /// <summary>
        /// A missing property is not an exception: variant comes back null and, if the caller gave
        /// an error log, one error entry naming the property is added to it.
        /// </summary>
        public void Read(string propertyName, out object variant, UCOMIErrorLog errorLog)
        {
            if (!this._impl.ReadProperty(propertyName, out variant))
            {
                if (errorLog != null)
                {
                    var exceptionInfo = this._impl.BuildReadException(propertyName);
                    errorLog.AddError(propertyName, exceptionInfo);
                }
            }
        }

        /// <summary>
        /// The value is read but never changed; ref only matches the interface signature.
        /// </summary>
        public void Write(string propertyName, ref object variant)
        {
            this._impl.Write(propertyName, variant);
        }

        /// <summary>
        /// Because the bag is also an error log, it can be passed to its own Read, and errors then
        /// collect in the shared log.
        /// </summary>
        public void AddError(string propertyName, EXCEPINFO exceptionInfo)
        {
            this._impl.AddError(propertyName, exceptionInfo);
        }
    }

    /// <summary>
    /// Same behaviour as the other wrapper, but implements the Interop namespace's property bag and
    /// error log interfaces.
    /// </summary>
    internal sealed class UComPropertyBagPrivate : IDisposable, Interop.UCOMIPropertyBag, Interop.UCOMIErrorLog
    {
        private readonly UComPropertyBagImpl _impl;

        public UComPropertyBagPrivate()
        {
            this._impl = new UComPropertyBagImpl();
        }

        public UComPropertyBagPrivate(byte[] dataBuffer)
        {
            this._impl = new UComPropertyBagImpl(dataBuffer);
        }

        public byte[] Buffer
        {
            get { return this._impl.Buffer; }
        }

        public void Dispose()
        {
            this._impl.Dispose();
        }

        /// <summary>
        /// Missing properties produce a null variant and, when an error log is given, one error
        /// entry rather than an exception.
        /// </summary>
        public void Read(string propertyName, out object variant, Interop.UCOMIErrorLog errorLog)
        {
            if (!this._impl.ReadProperty(propertyName, out variant))
            {
                if (errorLog != null)
                {
                    var exceptionInfo = this._impl.BuildReadException(propertyName);
                    errorLog.AddError(propertyName, exceptionInfo);
                }
            }
        }

        public void Write(string propertyName, ref object variant)
        {
            this._impl.Write(propertyName, variant);
        }

        public void AddError(string propertyName, System.Runtime.InteropServices.EXCEPINFO exceptionInfo)
        {
            this._impl.AddError(propertyName, exceptionInfo);
        }
       
    }

    /// <summary>
    /// COM stream over a MemoryStream in which the reported stream size (_effectiveLength) is
    /// tracked apart from the backing stream's length, which is padded with zeros in large chunks.
    /// </summary>
    internal sealed class UComStream : System.Runtime.InteropServices.UCOMIStream, IDisposable
    {
        /// <summary>
        /// Its Length and Capacity can exceed the effective length because of zero padding, so
        /// sizes reported to callers come from _effectiveLength.
        /// </summary>
        private MemoryStream _workingStream;

        /// <summary>
        /// Logical size of the stream; it only grows through SetSize, which Seek and Write call
        /// when they move past it.
        /// </summary>
        private int _effectiveLength = 0;

        #region Construction & Destruction
        /// <summary>
        /// A positive capacity makes the stream start that many zero bytes long, so for 100 the
        /// effective length is 100 and Stat reports 100.
        /// </summary>
        public UComStream(Int32 initialCapacity)
        {
            this._workingStream = new MemoryStream(initialCapacity);

            if (initialCapacity > 0)
            {
                // Set to a known size, because it is the only way to make the Capacity value to 'stick' 
                this._workingStream.SetLength(initialCapacity); // Pad the stream with zeros.
            }

            this._effectiveLength = initialCapacity;
        }

        /// <summary>
        /// Copies the bytes into a fresh backing stream and rewinds it, so reads start at offset 0
        /// and the effective length equals the data length.
        /// </summary>
        public UComStream(byte[] initialData)
        {
            this._workingStream = new MemoryStream(initialData.Length);
            this._workingStream.Write(initialData, 0, initialData.Length);
            this._workingStream.Position = 0;
            this._effectiveLength = initialData.Length;
        }

        /// <summary>
        /// Finalizer; swallows exceptions so finalization never throws.
        /// </summary>
        ~UComStream()
        {
            try
            {
                this.Dispose(false);
            }
            catch (Exception)
            {
                // No exceptions are expected to go through the destructor here
            }
        }
        #endregion

        /// <summary>
        /// Trims length and capacity to the effective length before copying, so padding is not
        /// returned; e.g. effective length 10 in a 5 MB backing stream yields a 10-byte array.
        /// </summary>
        public byte[] ToArray()
        {
            if (this._workingStream.Capacity != this._effectiveLength)
            {
                this._workingStream.SetLength(this._effectiveLength);
                this._workingStream.Capacity = this._effectiveLength;
            }

            // The stream is closed first, and MemoryStream.ToArray still works after Close, but
            // any later call on this instance, including another ToArray, fails because the stream
            // is closed.
            this._workingStream.Close();
            return this._workingStream.ToArray();
        }

        #region IDisposable
        public void Dispose()
        {

            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region IStream
        /// <summary>
        /// Maps the COM origin codes 0, 1 and 2 to Begin, Current and an end computed from the
        /// effective length, then writes the new position if a pointer is given.
        /// </summary>
        public void Seek(long offset, int origin, IntPtr newPosition)
        {
            SeekOrigin orgin = SeekOrigin.Begin;

            switch (origin)
            {
                case 0:
                    orgin = SeekOrigin.Begin;
                    break;
                case 1:
                    orgin = SeekOrigin.Current;
                    break;
                // End is computed from the effective length because the backing stream's own end
                // includes zero padding; offset -4 on a 10-byte stream seeks to position 6.
                case 2:
                    orgin = SeekOrigin.Begin;
                    offset = this._effectiveLength + offset;
                    break;
                default:
                    // Any origin other than 0, 1 or 2 throws the same COM error HRESULT used for a
                    // failed seek.
                    throw Marshal.GetExceptionForHR(unchecked( (int) 0x80030001 ));
            }

            // Argument and IO failures from the MemoryStream, such as a negative target position,
            // are all reported as that one HRESULT.
            try
            {
                // seek
                this._workingStream.Seek(offset, orgin);
            }
            catch (ArgumentOutOfRangeException)
            {
                throw Marshal.GetExceptionForHR(unchecked ( (int) 0x80030001 ));
            }
            catch (ArgumentException)
            {
                throw Marshal.GetExceptionForHR(unchecked ( (int) 0x80030001 ));
            }
            catch (IOException)
            {
                throw Marshal.GetExceptionForHR(unchecked ( (int) 0x80030001 ));
            }

            // write new position
            if (newPosition != IntPtr.Zero)
            {
                // The position is written as a 64-bit value to the caller's pointer.
                Marshal.WriteInt64(newPosition, this._workingStream.Position);
            }

            // Seeking past the logical end makes the stream that much bigger, like a COM stream
            // whose size follows its position.
            if (this._workingStream.Position > this._effectiveLength)
            {
                this.SetSize(this._workingStream.Position);
            }

        }

        /// <summary>
        /// Sets the logical size; when it exceeds the backing capacity, capacity grows once by a 5
        /// MB chunk and the backing length is padded with zeros up to it.
        /// </summary>
        public void SetSize(long newSize)
        {
            // The size is cast to int, so values above int.MaxValue do not keep their value.
            this._effectiveLength = (int)newSize;

            if (this._effectiveLength > this._workingStream.Capacity)
            {
                // 0x500 * 0x400 * 0x4 = 5,242,880 bytes; with capacity 1024 and a new size of
                // 2000, capacity becomes 5,243,904.
                this._workingStream.Capacity = this._workingStream.Capacity + (0x500*0x400*0x4); // Chunk size = 5 MB
                this._workingStream.SetLength(this._workingStream.Capacity); // Pad the stream with zeros.
            }
        }

        /// <summary>
        /// Reads up to countToCopy bytes from the current position into a temporary array and
        /// writes them to the target stream.
        /// </summary>
        public void CopyTo(System.Runtime.InteropServices.UCOMIStream toUCOmStrm, Int64 countToCopy, IntPtr pCountCopied, IntPtr bytesWritten)
        {
            var data = new byte[countToCopy];
            var read = this._workingStream.Read(data, 0, (int)countToCopy);
            // The count passed to the target is the number of bytes actually read, which can be
            // less than countToCopy near the end of the backing stream.
            toUCOmStrm.Write(data, read, bytesWritten);
            
            if (pCountCopied != IntPtr.Zero)
            {
                // Reports the bytes read as a 64-bit value when the caller supplies a pointer.
                Marshal.WriteInt64(pCountCopied, read);
            }
        }

        /// <summary>
        /// Commit and Revert do nothing: all data lives in memory and changes take effect as soon
        /// as they are written.
        /// </summary>
        public void Commit(int dwCommitFlags)
        {
        }

        public void Revert()
        {
        }

        /// <summary>
        /// Region locking throws a COM exception for the given HRESULT on every call.
        /// </summary>
        public void LockRegion(Int64 offset, Int64 bytesToLock, int lockType)
        {
            // not currently supported
            ThrowException(0x80030001);
        }

        public void UnlockRegion(Int64 offset, Int64 bytesToUnlock, int lockType)
        {
            // not currently supported
            ThrowException(0x80030001);
        }

        /// <summary>
        /// Only the type (stream) and the size (effective length) are filled in; name, CLSID, mode,
        /// lock and time fields are zero or null.
        /// </summary>
        public void Stat(out System.Runtime.InteropServices.STATSTG statstg, int dwStatStgflag)
        {
            // create structure
            statstg = new System.Runtime.InteropServices.STATSTG();
            // assign values
            statstg.type = (int) System.Runtime.InteropServices.STGTY.STGTY_STREAM;
            statstg.cbSize = this._effectiveLength;
            statstg.clsid = new System.Guid();
            statstg.pwcsName = null;
            statstg.grfLocksSupported = 0;
            statstg.grfStateBits = 0;
            statstg.grfMode = 0;
            statstg.ctime.dwLowDateTime = 0;
            statstg.ctime.dwHighDateTime = 0;
            statstg.mtime.dwLowDateTime = 0;
            statstg.mtime.dwHighDateTime = 0;
            statstg.atime.dwLowDateTime = 0;
            statstg.atime.dwHighDateTime = 0;
        }
    
        /// <summary>
        /// The clone gets its own copy of the first _effectiveLength bytes and starts at position
        /// 0, whatever the current position here is.
        /// </summary>
        public void Clone(out System.Runtime.InteropServices.UCOMIStream newClone)
        {
            newClone = new UComStream(this._workingStream.ToArray().Take(this._effectiveLength).ToArray());
        }

        /// <summary>
        /// Reads into buf from offset 0 and reports the count as a 32-bit value when a pointer is
        /// given; the count may be below bytesToRead at the end of the backing stream.
        /// </summary>
        public void Read(byte[] buf, int bytesToRead, IntPtr bytesRead)
        { 
            var readBytes =  this._workingStream.Read(buf, 0, bytesToRead);
            if (bytesRead != IntPtr.Zero)
            {
                Marshal.WriteInt32(bytesRead, readBytes);
            }
        }
        /// <summary>
        /// Grows the logical size to cover position + bytesToWrite before writing; e.g. at position
        /// 8 with 4 bytes and size 10, the size becomes 12.
        /// </summary>
        public void Write(byte[] buf, int bytesToWrite, IntPtr bytesWritten)
        {
            var targetposition = this._workingStream.Position + bytesToWrite;

            // The size is grown from the requested count, before that count is cut back for a null
            // or short buffer below.
            if (targetposition > this._effectiveLength)
            {
                this.SetSize(targetposition);
            }

            if (buf == null)
            {
                bytesToWrite = 0;
            }
            else
            {
                // A count larger than the buffer is cut back to buf.Length so the MemoryStream
                // write does not run past the array.
                if (bytesToWrite > buf.Length) // IndexOutOfRange
                {
                    bytesToWrite = buf.Length;
                }
                this._workingStream.Write(buf, 0, bytesToWrite);
            }
            if (bytesWritten != IntPtr.Zero)
            {
                // Reports the bytes actually written as a 32-bit value: 0 for a null buffer,
                // otherwise the possibly reduced count.
                Marshal.WriteInt32(bytesWritten, bytesToWrite);
            }
        }
        #endregion
       
        #region Helper/Local Implementation
        /// <summary>
        /// Turns an HRESULT into its matching .NET exception and throws it.
        /// </summary>
        static void ThrowException(uint hResult)
        {
            Marshal.ThrowExceptionForHR(unchecked ( (int) hResult));
        }

        /// <summary>
        /// Errors while closing are rethrown only on the Dispose path; from the finalizer they are
        /// swallowed.
        /// </summary>
        private void Dispose(bool managedDisposal)
        {

            try
            {
                this._workingStream.Close();
                this._workingStream.Dispose();
                this._workingStream = null;

            }
            catch (Exception)
            {
                if (managedDisposal)
                {
                    throw;
                }
            }
        }
        #endregion


    }
}
namespace MelmeNix.DtmRuntime.Fdt1.PlatformDependent {
    using System;
    using System.Runtime.InteropServices;
    using Ralronex.Fdt100;
    using MelmeNix.DtmInterop;
    using Utilities;
    /// <summary>
    /// Creates COM objects inside the current process from their ProgIDs.
    /// </summary>
    internal class LocalComFactory : IComFactory {
        #region Construction
        public LocalComFactory() {
        }
        #endregion

        #region StandardImplementation
        /// <summary>
        /// A null ProgID throws ArgumentNullException and an empty one ArgumentException; a ProgID
        /// with no registered type throws COMException.
        /// </summary>
        public object CreateInstance(string progId) {
            if (string.IsNullOrEmpty(progId)) {
                if (progId == null) {
                    throw new ArgumentNullException(nameof(progId));
                } else {
                    throw new ArgumentException("progId must not be empty", nameof(progId));
                }
            }

            var type = Runtime.Utilities.Fdt1.NativeUtilities.GetTypeFromProgID(progId);
            if (type == null)
                throw new COMException(String.Format("Unable to create a COM instance for prog-Id: {0}", progId));

            // Activator.CreateInstance on a COM type creates the object in this process.
            return Activator.CreateInstance(type);
        }

        #endregion


        
    }
    
    /// <summary>
    /// Factory for in-process COM creation; it holds nothing, so Dispose has nothing to release.
    /// </summary>
    internal class PlatformFactoryLocal : IDisposable, IPlatformFactory {
        #region Construction
        public PlatformFactoryLocal() {
        }
        #endregion
        #region IProcessFactory
        public IComFactory ComFactory {
            // Returns a new stateless LocalComFactory on each get.
            get { return new LocalComFactory(); }
        }
       
        public void Dispose() {

        }
        #endregion
    }

    /// <summary>
    /// Factory that creates COM objects through a surrogate process; the surrogate factory is
    /// created on first use and released on Dispose.
    /// </summary>
    internal class PlatformFactoryRemote : IDisposable, IPlatformFactory {
        #region Dependencies
        private readonly Runtime.IIocContainer _container;
        #endregion

        private SurrogateComFactory _surrogateComFactory;
        #region Construction
        public PlatformFactoryRemote(Runtime.IIocContainer container) {
            this._container = container;
        }
        #endregion
        #region IProcessFactory
        public IComFactory ComFactory {
            // Lazily created and cached, so every get until Dispose returns the same
            // SurrogateComFactory; after Dispose the next get creates a new one.
            get { return this._surrogateComFactory ?? (this._surrogateComFactory = new SurrogateComFactory(this._container)); }
        }

        
        /// <summary>
        /// Disposes the cached surrogate factory once and clears it, so repeated Dispose calls do
        /// nothing.
        /// </summary>
        public void Dispose() {
            if (this._surrogateComFactory != null) {
                this._surrogateComFactory.Dispose();
                this._surrogateComFactory = null;
            }
        }

        #endregion
    }
    
    internal partial class SurrogateComFactory : IComFactory {
        /// <summary>
        /// Surrogate process whose controller creates COM objects; null after Dispose, after which
        /// CreateInstance throws NullReferenceException.
        /// </summary>
        private MelmeNix.DtmRuntime.Surrogate.IFdt1SurrogateProcess _surrogate;
        #region Construction
        /// <summary>
        /// Each instance gets its own surrogate from the surrogate process factory resolved from
        /// the container.
        /// </summary>
        public SurrogateComFactory(Runtime.IIocContainer container) {
            this._surrogate = container.Resolve<Project.IFdt1SurrogateProcessFactory>(true).CreateFdt1Surrogate();
        }
        #endregion
        #region IDisposable
        /// <summary>
        /// Fully releases the surrogate's controller COM object and drops the reference; a second
        /// call finds null and does nothing.
        /// </summary>
        public void Dispose() {
            if (this._surrogate != null) {
                // Release the surrogate object
                Runtime.Utilities.ComObjectHelper.FinalReleaseComObject(this._surrogate.SurrogateController);
                this._surrogate = null;
            }
        }

        #endregion
        #region StandardImplementation
        /// <summary>
        /// Checks the ProgID the same way as LocalComFactory, then has the surrogate's controller
        /// create the object, so it lives in that process.
        /// </summary>
        public object CreateInstance(string progId) {
            if (string.IsNullOrEmpty(progId)) {
                if (progId == null) {
                    throw new ArgumentNullException(nameof(progId));
                } else {
                    throw new ArgumentException("progId must not be empty", nameof(progId));
                }
            }

            return this._surrogate.SurrogateController.CreateInstance(progId);
        }

        #endregion
    }
    
}

namespace MelmeNix.DtmRuntime.Fdt1.Project {
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Runtime.InteropServices;
    using System.Xml;
    using Ralronex.Fdt100;
    using Runtime;
    using Runtime.Exceptions;
    using Runtime.Utilities;
    using Runtime.Utilities.Fdt1;

    internal abstract partial class ChannelProxyBaseFdt1:BaseAspectsFdt1   {
        /// <summary>
        /// Supported protocols in the text form that XmlFunctions.GetBusProtocolsAs reads; when
        /// empty, GetSupportedProtocols fills it from the channel on first call.
        /// </summary>
        private string _busProtocols;
        private int _channelType;
        private string _id;
        private IFdtChannel _channel;
        private IDtmContainerFdt1 _dtmContainer;
        /// <summary>
        /// The protocol string may be supplied here; if it is non-empty, the channel is never asked
        /// for its protocols.
        /// </summary>
        protected ChannelProxyBaseFdt1(IDtmContainerFdt1 dtmContainer, IFdtChannel channel, string channelId, string supportedProtocols, IBaseAspects baseAspects):base(baseAspects) {       
            this.DtmContainerFdt1 = dtmContainer;
            this.FdtChannel = channel;
            this.ChannelId = channelId;
            this._busProtocols = supportedProtocols;
        }

        /// <summary>
        /// Read side of ChannelType, used only by IsType; the type is set from inside the assembly
        /// through the write-only ChannelType property.
        /// </summary>
        private int ChannelTypeValue {
            get { return this._channelType; }
        }

        internal int ChannelType {
            set { this._channelType = value; }
        }

        protected  string ChannelId {
            get { return this._id; }
            private set { this._id = value; }
        }

        protected IFdtChannel FdtChannel {
            get { return this._channel; }
            private set { this._channel = value; }
        }

        protected IDtmContainerFdt1 DtmContainerFdt1 {
            get { return this._dtmContainer; }
            private set { this._dtmContainer = value; }
        }

        /// <summary>
        /// Logs a trace entry, then returns the channel's path; a null channel throws
        /// DTMFunctionNotSupportedException, and any failure of the channel call is wrapped in a
        /// DTMException with the original as inner exception.
        /// </summary>
        protected string ChannelPath {
            get {
                var message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase003,this.ChannelId);
                LogDtmEvent(LogEventTypeEnum.Trace, message);
                var channel = this.FdtChannel;
                if (channel == null) {
                    message =  string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ProcessChannelProxy004, this.ChannelId);

                    throw new DTMFunctionNotSupportedException(this, this.DtmContainerFdt1.DtmId, message);
                }
                try 
                {
                    return channel.GetChannelPath();
                } catch (Exception ex) {
                    message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase002, this.ChannelId);
                    throw new DTMException(this, this.DtmContainerFdt1.DtmId, message, ex);
                }
            }
        }

        /// <summary>
        /// Tests the stored channel type value against the given channel type through XmlFunctions;
        /// the value is whatever ChannelType last set, 0 by default.
        /// </summary>
        internal bool IsType(Runtime.Utilities.Fdt1.ChannelTypes channelType)
        {
            return XmlFunctions.IsChannelType(this.ChannelTypeValue, channelType);
        }

        /// <summary>
        /// Fetches all channel parameters matching the filter and validates the returned XML before
        /// passing it on.
        /// </summary>
        protected string GetChannelParameters(string parameterFilter)
        {
            var message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase005,this.ChannelId);
            LogDtmEvent(LogEventTypeEnum.Trace, message);
            var channel = this.FdtChannel;
            if (channel == null) {
                message =  string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ProcessChannelProxy004, this.ChannelId);

                throw new DTMFunctionNotSupportedException(this, this.DtmContainerFdt1.DtmId, message);
            }

            try {
                // Validation runs inside the same try, so an invalid XML document is also reported
                // as a DTMException with the validator's exception inside.
                var retValue = channel.GetChannelParameters(FdtConstants.FDT_GET_ALL_PARAMETERS,parameterFilter);

                XmlNamespaceManager nsManager;
                // Only the validation outcome matters here; the namespace manager it returns is
                // not used.
                this.IocContainer.Resolve<IFdt1Validator>(true).ValidateXmlDataDocument(retValue, out nsManager);

                return retValue;
            } catch(Exception e) {
                message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase004, this.ChannelId);
                throw new DTMException(this, this.DtmContainerFdt1.DtmId, message, e);
            }
        }

        /// <summary>
        /// Sends the input XML to the channel; a null channel throws
        /// DTMFunctionNotSupportedException, and both a thrown exception and a false result become
        /// DTMException.
        /// </summary>
        protected  void SetChannelParameters(string input, string output)
        {
            var message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase007, this.ChannelId);
            LogDtmEvent(LogEventTypeEnum.Trace, message);
            var channel = this.FdtChannel;
            if (channel == null) {
                message =  string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ProcessChannelProxy004, this.ChannelId);

                throw new DTMFunctionNotSupportedException(this, this.DtmContainerFdt1.DtmId, message);
            }
            var result = false;
            try {
                result = channel.SetChannelParameters(FdtConstants.FDT_GET_ALL_PARAMETERS,input,output);
            } catch(Exception ex) {
                message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase006, this.ChannelId);
                throw new DTMException(this, this.DtmContainerFdt1.DtmId, message, ex);
            }
            // A false result from the channel is an error too, reported with the same message as a
            // thrown one but without an inner exception.
            if (result) {
                return ;
            }

            message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase006, this.ChannelId);
            throw new DTMException(this, this.DtmContainerFdt1.DtmId, message);
        }

        /// <summary>
        /// Returns the supported protocols parsed from the protocol string, or null on any failure;
        /// errors are logged, not thrown.
        /// </summary>
        protected  IReadOnlyCollection<BusProtocol> GetSupportedProtocols()
        {
            try {
                var message = string.Format(CultureInfo.InvariantCulture, Resources.RuntimeFrameResources.IFdtCommunicationGetSupportedProtocolsCall,this.ChannelId);
                LogDtmEvent(LogEventTypeEnum.Trace, message);
                
                // If the channel does not implement IFdtCommunication the cast throws, and the
                // catch below turns that into a logged error and a null result.
                IFdtCommunication commChannel = (IFdtCommunication)this.FdtChannel;
                // The string is fetched from the channel only once and cached, so later calls
                // parse the cached value.
                if (string.IsNullOrEmpty(_busProtocols)) {
                    _busProtocols = commChannel.GetSupportedProtocols();
                }
                
                return XmlFunctions.GetBusProtocolsAs(_busProtocols);
            } catch (Exception e) {
                var message = string.Format(CultureInfo.InvariantCulture, Resources.FrameProjectResources.ChannelProxyBase001, this.ChannelId);
                // The log text is the formatted message, the blank-string resource, then the
                // exception's message.
                message = message + Resources.FrameProjectResources.FrameProjectBlankString + e.Message;
                LogDtmEvent(LogEventTypeEnum.Error, message);
            }

            return null;
        }

        /// <summary>
        /// Releases the channel COM object and clears it; with the channel already null it returns
        /// at once, so calling it twice is harmless.
        /// </summary>
        protected void DisposeInternal()
        {
            if (this.FdtChannel == null) {
                return;
            }
            ComObjectHelper.ReleaseComObject(this.FdtChannel);
            this.FdtChannel = null;
        }

        /// <summary>
        /// Forwards to the DTM container's logger, so all entries from this proxy go to its
        /// container.
        /// </summary>
        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] args)
        {
            this.DtmContainerFdt1.LogDtmEvent(eventType, message, args);
        }
    }
}
