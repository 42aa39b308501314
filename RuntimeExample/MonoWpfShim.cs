using System;
using System.Reflection;
using System.Reflection.Emit;

namespace RuntimeExample
{
    /// <summary>
    /// Platform shim for running the runtime on Mono (Linux), which has no WPF: the runtime's window interfaces
    /// (IEnvironmentWindow : IEnvironmentDtmUiHostWpf) name System.Windows.UIElement in a method signature, so a
    /// class implementing them cannot be loaded without PresentationCore. When PresentationCore cannot be found,
    /// an empty stand-in with that type is made in memory. Where WPF is installed (Windows) the real assembly loads
    /// and this does nothing.
    /// </summary>
    internal static class MonoWpfShim
    {
        private static readonly object Sync = new object();
        private static Assembly presentationCore;
        private static bool installed;

        public static void Install()
        {
            lock (Sync)
            {
                if (installed)
                {
                    return;
                }

                AppDomain.CurrentDomain.AssemblyResolve += Resolve;
                installed = true;
            }
        }

        private static Assembly Resolve(object sender, ResolveEventArgs args)
        {
            var name = new AssemblyName(args.Name);
            if (name.Name != "PresentationCore")
            {
                return null;
            }

            lock (Sync)
            {
                if (presentationCore == null)
                {
                    AssemblyBuilder assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(name, AssemblyBuilderAccess.Run);
                    ModuleBuilder module = assembly.DefineDynamicModule("PresentationCore");
                    module.DefineType("System.Windows.UIElement", TypeAttributes.Public | TypeAttributes.Class).CreateType();
                    presentationCore = assembly;
                }

                return presentationCore;
            }
        }
    }
}
