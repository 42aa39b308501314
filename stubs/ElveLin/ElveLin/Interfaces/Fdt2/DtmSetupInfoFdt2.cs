// Stand-in for ElveLin.Interfaces.Fdt2: a DTM setup found on this machine (its setup manifest).
using System;
using Fdt.Deployment;

namespace ElveLin.Interfaces.Fdt2
{
    public class DtmSetupInfoFdt2
    {
        public DtmSetupInfoFdt2(SetupManifest setupManifest, Exception readError)
        {
            SetupManifest = setupManifest;
            ReadError = readError;
        }

        public SetupManifest SetupManifest { get; }

        /// <summary>Why the setup manifest could not be read completely; null when it was.</summary>
        public Exception ReadError { get; }
    }
}
