namespace Fdt.ClrExtension.Common.Proxy
{
    using System;
    using System.Globalization;
    using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies;
    using Fdt.Deployment;
    using Fdt.Dtm;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Ui;

    /// <summary>
    /// Loads DTM objects in the host process of a <see cref="SurrogateProcess"/>; the objects come
    /// back as remote proxies. The root path of each loading info is replaced by the one the host
    /// resolved.
    /// </summary>
    internal class SurrogateObjectLoader : IObjectLoader
    {
        private readonly SurrogateProcess _surrogateProcess;

        public SurrogateObjectLoader(SurrogateProcess surrogateProcess)
        {
            _surrogateProcess = surrogateProcess;
        }

        public IDtm CreateDtmProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            string dtmRootPath = dtmLoadingInfo.DtmRootPath;
            IDtm dtm = _surrogateProcess.LoadDtm(ref dtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            return dtm;
        }

        public IDtmInfoBuilder CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            string dtmRootPath = dtmLoadingInfo.DtmRootPath;
            IDtmInfoBuilder dtmInfoBuilder = _surrogateProcess.CreateDtmInfoBuilder(ref dtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            return dtmInfoBuilder;
        }

        /// <summary>
        /// The host loads a UI function from its assembly and class name.
        /// </summary>
        public IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            string dtmRootPath = dtmLoadingInfo.DtmRootPath;
            var uiFunctionInfo = new UiControlFunctionInfo { ClassName = dtmLoadingInfo.DtmObjectRef.ClassName };
            IDtmUiFunction dtmUiFunction = _surrogateProcess.LoadDtmUi(ref dtmRootPath, dtmLoadingInfo.DtmObjectRef.AssemblyInfo, uiFunctionInfo);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            return dtmUiFunction;
        }

        public IStaticFunction CreateStaticFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            string dtmRootPath = dtmLoadingInfo.DtmRootPath;
            IStaticFunction staticFunction = _surrogateProcess.LoadStaticFunction(ref dtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = dtmRootPath;
            return staticFunction;
        }

        /// <summary>
        /// The host process serves no second version of static functions.
        /// </summary>
        public IStaticFunction2 CreateStaticFunction2Proxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The control is a child window the host process creates; its handle is returned.
        /// </summary>
        public object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            var remoteProxy = dtmUiFunction as RemoteProxyBase;
            if (remoteProxy == null)
            {
                throw new ArgumentException("The UI Function should be a Remote Proxy here.", "dtmUiFunction");
            }

            return _surrogateProcess.CreateClientWindow(remoteProxy.ObjectReference);
        }

        /// <summary>
        /// The client window belongs to the UI function in the host process and goes with it.
        /// </summary>
        public void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
        }

        public void ChangeCulture(CultureInfo culture)
        {
            _surrogateProcess.ChangeCulture(culture);
        }

        public void Dispose()
        {
            _surrogateProcess.Dispose();
        }
    }
}
