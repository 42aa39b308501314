namespace Fdt.ClrExtension.Common.Proxy
{
    using System;
    using System.IO;

    /// <summary>
    /// The CLR extension proxy the FDT runtime loads from its manifest: each object loader it
    /// hands out runs its DTM objects in an own host process.
    /// </summary>
    public class ClrExtensionProxy : IClrExtensionProxy
    {
        private const string HostProcessFileName = "Fdt.ClrExtension.HostProcess.exe";

        /// <summary>
        /// The host process is the one built beside this assembly; it serves every CLR and platform
        /// target this build knows.
        /// </summary>
        public IObjectLoader GetObjectLoader(SurrogateTarget surrogateTarget, SurrogateConfiguration surrogateConfiguration)
        {
            if (surrogateConfiguration == null)
            {
                throw new ArgumentNullException("surrogateConfiguration");
            }

            string folder = Path.GetDirectoryName(typeof(ClrExtensionProxy).Assembly.Location);
            var surrogateProcess = new SurrogateProcess(
                Path.Combine(folder, HostProcessFileName),
                surrogateConfiguration.InteractionManagerConfiguration,
                surrogateConfiguration.AppDomainExtensionConfiguration)
                {
                    ChildProcessManager = surrogateConfiguration.ChildProcessManager
                };

            return new SurrogateObjectLoader(surrogateProcess);
        }
    }
}
