/*
 * Contract through which the main AppDomain drives the loader in another domain; since calls cross
 * a remoting boundary, results are marshaller wrappers or a raw window handle, not loaded objects.
 * Initialize comes first, each Create method returns the resolved root path through its ref
 * parameter, and Close releases a window made by CreateClientWindow.
 */
namespace AppDomainExtension.ObjectLoader
{
    using System;
    using Carriers.Parameter;
    using Fdt.Deployment;
    using Fdt.Dtm;
    using Fdt.InteractionManagement.Configuration;

    // IMPORTANT: this interface is the key to allow appdomain ojects to be called from the main appdomain
    internal interface IAppDomainObjectLoader : IDisposable
    {
        void Initialize(ParameterCarrier<InteractionManagerConfiguration> configuration);

        IDtmUiFunctionRemoteable CreateDtmUiFunctionMarshaller(
            ref string dtmRootPath,
            ParameterCarrier<DynamicClassReference> uiFunctionRef
            );

        IDtmRemoteable CreateDtmMarshaller(ref string dtmRootPath, ParameterCarrier<DynamicClassReference> dtmRef);

        IDtmInfoBuilderRemoteable CreateDtmInfoBuilderMarshaller(
            ref string dtmRootPath,
            ParameterCarrier<DynamicClassReference> dtmInfoRef);

        IStaticFunctionRemoteable CreateStaticFunctionMarshaller(
            ref string dtmRootPath,
            ParameterCarrier<DynamicClassReference> staticFunctionRef);

        nint CreateClientWindow(IDtmUiControlFunctionRemoteable dtmUiControlFunction);

        void Close(IDtmUiFunctionRemoteable marshaller);
    }
}
