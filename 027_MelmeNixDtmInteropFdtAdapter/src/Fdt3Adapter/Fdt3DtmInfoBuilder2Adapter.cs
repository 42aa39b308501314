/*
 * Extends the DTM information adapter with the builder members of IDtmInfoBuilder2. Assembly info
 * and static function information are wrapped lazily and cached on first read. Dispose forwards to
 * the wrapped builder, and Init is not supported.
 */
namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    using System;

    using Fdt.Dtm.Functions;
    using Fdt.Frame;

    internal partial class Fdt3DtmInfoBuilder2Adapter : Fdt3DtmInformationAdapter, Fdt.Dtm.IDtmInfoBuilder2
    {
        public Fdt.Dtm.IDtmAssemblyInfo DtmAssemblyInfo
        {
            get
            {
                _dtmAssemblyInfo ??= new Lazy<Fdt.Dtm.IDtmAssemblyInfo>(DtmAssemblyInfoCreate);

                return _dtmAssemblyInfo.Value;
            }
        }

        public IStaticFunctionInformation StaticFunctions
        {
            get
            {
                _staticFunctions ??= new Lazy<IStaticFunctionInformation>(StaticFunctionsCreate);

                return _staticFunctions.Value;
            }
        }


        /// <summary>
        /// Always throws NotSupportedException; the version, language and trace arguments are never
        /// read.
        /// </summary>
        public void Init(string version, string language, ITrace trace)
        {
            throw new NotSupportedException();
        }


        /// <summary>
        /// Disposes only the wrapped builder; the adapters cached in the Lazy fields are left as
        /// they are.
        /// </summary>
        public void Dispose()
        {
            _fdt3DtmInfoBuilder.Dispose();
        }


        private Fdt.Dtm.IDtmAssemblyInfo DtmAssemblyInfoCreate()
        {
            if (_fdt3DtmInfoBuilder.DtmAssemblyInfo is not null)
            {
                return new Fdt3DtmAssemblyInfoAdapter(_fdt3DtmInfoBuilder.DtmAssemblyInfo);
            }
            return null;
        }

        private IStaticFunctionInformation StaticFunctionsCreate()
        {
            if (_fdt3DtmInfoBuilder.StaticFunctions is not null)
            {
                return new Fdt3StaticFunctionInformationAdapter(_fdt3DtmInfoBuilder.StaticFunctions);
            }
            return null;
        }
    }
}
