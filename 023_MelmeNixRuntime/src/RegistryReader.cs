/*
 * Reads the ModificationFlag value of the FDT DTMCatalogUpdates key under
 * HKEY_LOCAL_MACHINE\SOFTWARE as a string. It returns an empty string when any key or the value is
 * missing, or when any exception occurs.
 */
namespace MelmeNix.Runtime
{
    using Microsoft.Win32;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using MelmeNix.Runtime.Utilities;

    internal class RegistryReader
    {
        public virtual string ReadDtmModificationFlag()
        {
            RegistryKey fdtKey = null;
            RegistryKey dtmKey = null;
            RegistryKey modificationFlagKey = null;
            try
            {
                fdtKey = Registry.LocalMachine.OpenSubKey("SOFTWARE");
                if (null == fdtKey)
                {
                    return string.Empty;
                }

                // In a 64-bit process the key is read through Wow6432Node, which is the 32-bit
                // registry view of the FDT key.
                dtmKey = fdtKey.OpenSubKey((EnvironmentHelper.Is64BitProcess) ? "Wow6432Node\\FDT" : "FDT");
                if (null == dtmKey)
                {
                    return string.Empty;
                }

                modificationFlagKey = dtmKey.OpenSubKey("DTMCatalogUpdates");
                if (null == modificationFlagKey)
                {
                    return string.Empty;
                }

                object modificationFlag = modificationFlagKey.GetValue("ModificationFlag");
                return (null == modificationFlag ? string.Empty : modificationFlag.ToString());
            }
            catch
            {
                return string.Empty;
            }
            finally
            {
                // Opened keys are closed innermost first, including on the early returns and after
                // an exception.
                if (null != modificationFlagKey)
                {
                    modificationFlagKey.Close();
                }

                if (null != dtmKey)
                {
                    dtmKey.Close();
                }

                if (null != fdtKey)
                {
                    fdtKey.Close();
                }
            }
        }
    }
}
