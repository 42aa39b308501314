/*
 * Serves as the base for type information readers. Create chooses the concrete reader from the
 * FDTVersion: IsFdt2X selects Fdt2TypeInfoProvider, otherwise IsFdt12X selects
 * Fdt12XTypeInfoProvider. The new instance reads itself from the stream before it is returned, so
 * callers always receive a populated provider.
 */
using System;
using System.IO;
using System.Runtime.Serialization;

using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version300.TypeInfoProviders
{
    internal abstract class TypeInfoProvider
    {
        #region public methods
        public abstract void Serialize(IFormatter formatter, Stream stream);

        public abstract void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream);
        #endregion

        #region public properties
        public DtmCategory DtmType { get; protected set; }
        public FDTVersion SupportedFdtVersion { get; protected set; }
        #endregion

        #region public static
        public static TypeInfoProvider Create(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
        {
            // IsFdt2X is tested first, so a version reporting both flags gets the
            // Fdt2TypeInfoProvider reader.
            if(fdtVersion.IsFdt2X)
            {
                var typeInfoProvider = new Fdt2TypeInfoProvider();
                typeInfoProvider.Deserialize(fdtVersion, formatter, stream);
                return typeInfoProvider;
            }
            if (fdtVersion.IsFdt12X)
            {
                var typeInfoProvider = new Fdt12XTypeInfoProvider();
                typeInfoProvider.Deserialize(fdtVersion, formatter, stream);
                return typeInfoProvider;
            }
            // A version matching neither flag is rejected before anything is read from the stream.
            throw new NotSupportedException(string.Format("Not supported FDT version {0}", fdtVersion));
        }
        #endregion

        #region c'tor
        /// <summary>
        /// The protected constructor means instances come only from subclasses, normally through
        /// Create.
        /// </summary>
        protected TypeInfoProvider()
        {
        }
        #endregion
    }
}
