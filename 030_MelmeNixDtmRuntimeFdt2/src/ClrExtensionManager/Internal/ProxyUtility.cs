/*
 * Loads a CLR extension proxy assembly from the location given in its manifest and creates the
 * named proxy class by reflection. GetAssemblyPath resolves and checks the file path.
 * CreateClrExtensionProxy wraps every failure, from path resolution, loading or casting, in a
 * RuntimeFrameException that names the assembly and the class.
 */
using System;
using System.IO;
using System.Reflection;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using Fdt.ClrExtension;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal static class ProxyUtility
    {
        internal static IClrExtensionProxy CreateClrExtensionProxy(IBaseAspects aspects, AssemblyInfo assemblyInfo, string proxyClassName)
        {
            try
            {
                var assemblyFilePath = GetAssemblyPath(aspects, assemblyInfo);
                var assembly = Assembly.LoadFrom(assemblyFilePath);
                // CreateInstance returns null for an unknown class name, which is reported as a
                // TypeLoadException, and a type that does not implement the interface throws
                // InvalidCastException. Both exceptions are wrapped below.
                var proxy = assembly == default(Assembly) ? null : (IClrExtensionProxy)assembly.CreateInstance(proxyClassName);
                if (proxy == null)
                {
                    throw new TypeLoadException(proxyClassName);
                }
                return proxy;
            }
            catch (Exception e)
            {
                var message = String.Format(System.Globalization.CultureInfo.InvariantCulture, "Cannot load CLR Extension proxy '{0}' using it's class '{1}'.", assemblyInfo.Name, proxyClassName);
                throw new RuntimeFrameException(aspects, message, e); 
            }
        }

        static string GetAssemblyPath(IBaseAspects aspects, AssemblyInfo info)
        {
            var assemblyLocation = info.Path;
            if (assemblyLocation.IsAbsoluteUri && !assemblyLocation.IsFile)
            {
                throw new RuntimeFrameException(aspects,
                                     DtmRuntimeFdt2Resources.RuntimeFrameExceptionAssemblyPathNotFileType);
            }

            // A relative path is kept as written, so File.Exists and Assembly.LoadFrom resolve it
            // against the current directory.
            var path = assemblyLocation.IsAbsoluteUri ? assemblyLocation.LocalPath : assemblyLocation.OriginalString;
            path = Path.Combine(path, info.Name);

            if (String.Compare(Path.GetExtension(path), ".dll", true, System.Globalization.CultureInfo.InvariantCulture) != 0)
            {
                path += ".dll";
            }

            if (!File.Exists(path))
            {
                // The error reports the full computed path, including any .dll that was appended.
                throw new RuntimeFrameException(aspects, String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                     DtmRuntimeFdt2Resources.RuntimeFrameExceptionFileDoesNotExist,
                                     path));
            }
            return path;
        }
    }
}
