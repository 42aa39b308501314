// Stand-in FDT 1.2 DTMs: registers them as an FDT 1.2 DTM setup registers its COM classes.
using System;
using Microsoft.Win32;

namespace SimDtmFdt1
{
    /// <summary>
    /// Registers the stand-in DTMs where the FDT 1.2 runtime's catalog looks for FDT 1.2 DTMs: each class's CLSID key
    /// with its ProgID and its component categories (FDT DTM, and FDT communication for the communication DTM; control
    /// for the device DTM's ActiveX control), the
    /// ProgID key with its CLSID, and InprocServer32 as a .NET COM registration writes it (Class, Assembly, CodeBase).
    /// A 64-bit process keeps them below Wow6432Node, where it reads 32-bit COM classes. Under Mono the registry is
    /// kept as files (below MONO_REGISTRY_PATH when set).
    /// </summary>
    public static class SimDtmFdt1Deployment
    {
        public const string CategoryFdtDtm = "{036D1490-387B-11D4-86E1-00E0987270B9}";
        public const string CategoryFdtCommunication = "{036D1494-387B-11D4-86E1-00E0987270B9}";
        public const string CategoryControl = "{40FC6ED4-2438-11CF-A3DB-080036F12502}";

        /// <summary>Registers both DTMs and the device DTM's control; returns the registry key of the classes.</summary>
        public static string Deploy()
        {
            var classes = Environment.Is64BitProcess ? Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Wow6432Node\Classes") : Registry.ClassesRoot;
            Register(classes, typeof(SimBusFdt1Dtm), SimBusFdt1Dtm.ProgIdName, CategoryFdtDtm, CategoryFdtCommunication);
            Register(classes, typeof(SimDeviceFdt1Dtm), SimDeviceFdt1Dtm.ProgIdName, CategoryFdtDtm);
            Register(classes, typeof(SimDeviceFdt1Ui), SimDeviceFdt1Ui.ProgIdName, CategoryControl);
            return classes.Name;
        }

        private static void Register(RegistryKey classes, Type type, string progId, params string[] categories)
        {
            var clsid = type.GUID.ToString("B").ToUpperInvariant();
            using (var key = classes.CreateSubKey(@"CLSID\" + clsid))
            {
                key.SetValue(null, type.Name);
                using (var progIdKey = key.CreateSubKey("ProgID"))
                {
                    progIdKey.SetValue(null, progId);
                }
                using (var server = key.CreateSubKey("InprocServer32"))
                {
                    server.SetValue(null, "mscoree.dll");
                    server.SetValue("Class", type.FullName);
                    server.SetValue("Assembly", type.Assembly.FullName);
                    server.SetValue("CodeBase", new Uri(type.Assembly.Location).AbsoluteUri);
                }
                foreach (var category in categories)
                {
                    key.CreateSubKey(@"Implemented Categories\" + category).Close();
                }
            }
            using (var key = classes.CreateSubKey(progId + @"\CLSID"))
            {
                key.SetValue(null, clsid);
            }
        }
    }
}
