namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    using Fdt.ClrExtension;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Text;

    /// <summary>
    /// This interface encapsulates proxies' associated with CLR extension objects (Frame, DtmMetaData, Device).<para/>
    /// - The GetObjectLoader() method allows for DTM selective loading of objects and observation of such.<para/>
    /// - CLR extension objects in child processes (detecting their request to close the hosting window) are accompanied by naming a DTM that intends to close windows for such as well allowing for DTM childs not to block their parent DTMs from closing.
    /// </summary>
    internal interface IProxyManager : IDisposable // PRQA S 4035
    {
        /// <summary>
        /// Issues CLR extension objects loading in child processes.
        /// </summary>
        /// <param name="childProcessManager">Manages a collection of child processes to be used to run CLR extensions in.</param>
        /// <param name="clrExtensionManifests">A list of CLR extensions to be made available.</param>
        void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests);

        /// <summary>
        /// Gets an <see cref="IObjectLoader"/> object to be used to load CLR extension objects
        /// </summary>
        /// <param name="objectLoadingInfo">Defines which objects need to get instantiated</param>
        /// <param name="temporary">Tells it the intended use will be limited in time - avoid unnecessary overhead in this case!</param>
        /// <param name="isUiObject">This is a hint for choosing the target child process to load objects in</param>
        /// <param name="traceInfo">To be used to output additional tracing information to</param>
        /// <returns>A proxy to the DTM GUI</returns>
        IObjectLoader GetObjectLoader(DtmObjectLoadingInfo objectLoadingInfo, bool temporary, bool isUiObject, StringBuilder traceInfo);

        /// <summary>
        /// Propagates the <see cref="CultureInfo"/> to be effective for instantiation of the DTM UI
        /// </summary>
        /// <param name="culture"></param>
        void ChangeCulture(CultureInfo culture);
    }
}
