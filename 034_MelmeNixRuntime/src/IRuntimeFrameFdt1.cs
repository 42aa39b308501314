using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Entry point of the runtime frame for older-generation DTMs.
    /// </summary>
    public interface IRuntimeFrameFdt1
    {
        /// <summary>
        /// Returns a reference to the factory object.
        /// </summary>
        IRuntimeFactoryFdt1 RuntimeFactoryFdt1
        {
            get;
        }

        /// <summary>
        /// Changes the path to the FDT schemata folder.
        /// </summary>
        /// <param name="schemataSourcePath">Full path to the schemata directory, e.g. file:///C:/Program Files/fdt/1.2.1/schemata</param>
        void UpdateFdtSchemaPath(Uri schemataSourcePath);

        /// <summary>
        /// Allows to register the private interface ICustomDTMInterface with the given iid.
        /// </summary>
        /// <param name="iid">Interface Identifier of custom interface.</param>
        void RegisterPrivateInterface(Guid iid);
    }
}
