/*
 * Declares the host-process calls a client makes to set up the host, load DTM parts and create,
 * show and close their windows. As an IGenericInvocation, it also invokes members of, and
 * disposes, the objects those calls hand back as object references.
 */
using System;
using System.Globalization;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Deployment;
using Fdt.Dtm;

namespace Fdt.ClrExtension.Common.ObjectManagement.Interfaces
{
    /// <summary>
    /// The services of the host process that the frame application calls through the named pipe.
    /// </summary>
    internal interface ISurrogateManager : IGenericInvocation
    {
        void Initialize(string serializedInteractionManagerConfiguration, string appDomainExtensionConfiguration);

        void ChangeCulture(CultureInfo culture);

        /// <summary>
        /// The root path is passed by ref, so the host can hand back a path different from the one
        /// it received, as can the other Load methods.
        /// </summary>
        ObjectReference LoadDtm(ref string dtmRootPath, DynamicClassReference dtmRef);

        ObjectReference LoadDtmInfoBuilder(ref string dtmRootPath, DynamicClassReference dtmInfoRef);

        ObjectReference LoadDtmUi(ref string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo);

        ObjectReference LoadStaticFunction(ref string dtmRootPath, DynamicClassReference staticFunctionRef);

        /// <summary>
        /// The close handler, UI function and status arrive as object references into the managed
        /// object tables, not as the objects themselves.
        /// </summary>
        HostWindowReference CreateHostWindow(HostWindowConfiguration hostWindowConfiguration, ObjectReference closeRequestHandler, ObjectReference dtmUiFunctionRef, ObjectReference dtmUiStatus);

        IntPtr ShowHostWindow(HostWindowReference hostWindowReference);

        IntPtr CreateClientWindow(ObjectReference dtmUiFunctionRef);

        void CloseDtmUserInterface(HostWindowReference hostWindowReference);
    }
}
