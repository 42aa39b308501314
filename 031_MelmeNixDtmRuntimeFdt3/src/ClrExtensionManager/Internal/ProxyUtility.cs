/*
 * Loads a proxy assembly from the folder described by an AssemblyInfo and instantiates the named
 * class as an IClrExtensionProxy. Every failure is rethrown as a RuntimeFrameException that names
 * the assembly and the class, with the original exception as its inner exception. Failures include
 * a non-file URI, a missing file, a load error, a bad cast or an unknown class name.
 */
using System;
using System.Globalization;
using System.IO;
using System.Reflection;

using Fdt.ClrExtension;
using Fdt.Deployment;

using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal static class ProxyUtility
    {
        internal static IClrExtensionProxy CreateClrExtensionProxy(IBaseAspects baseAspects, AssemblyInfo assemblyInfo, string proxyClassName)
        {
            try
            {
                // Path errors are thrown as RuntimeFrameException here and then wrapped again by
                // the catch below. The caller sees the generic load message, with the specific
                // reason as the inner exception.
                var proxyPath = GetProxyPath(baseAspects, assemblyInfo);
                // LoadFrom failures or a bad cast throw here; a class name that is not found
                // makes CreateInstance return null, which is reported as a TypeLoadException.
                var assembly = Assembly.LoadFrom(proxyPath);

                if (assembly == null)
                {
                    return null;
                }

                var proxy = (IClrExtensionProxy)assembly.CreateInstance(proxyClassName);
                if (proxy == null)
                {
                    throw new TypeLoadException(proxyClassName);
                }
                return proxy;
            }
            catch (Exception ex)
            {
                // Formatted with the invariant culture, so the message text does not depend on the
                // thread's culture.
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ErrorMessageFailedToLoadClrExtensionProxyAssembly, assemblyInfo.Name, proxyClassName);
                throw new RuntimeFrameException(baseAspects, message, ex);
            }
        }

        /// <summary>
        /// The path is treated as a folder and the assembly name is appended to it. A folder
        /// C:\Proxies with the name Ext.Proxy gives C:\Proxies\Ext.Proxy.dll. The name Ext.DLL is
        /// kept as is, because the extension check ignores case.
        /// </summary>
        private static string GetProxyPath(IBaseAspects baseAspects, AssemblyInfo assemblyInfo)
        {
            var path = assemblyInfo.Path;

            // Relative URIs and absolute file URIs are accepted. Any other absolute scheme is
            // rejected.
            if (!path.IsAbsoluteUri || path.IsFile)
            {
                // An absolute file URI uses LocalPath to get an OS path with escapes decoded,
                // while a relative URI is used exactly as written.
                var proxyFolderPath = path.IsAbsoluteUri ? path.LocalPath : path.OriginalString;

                proxyFolderPath = Path.Combine(proxyFolderPath, assemblyInfo.Name);

                if (string.Compare(Path.GetExtension(proxyFolderPath), ".dll", true, CultureInfo.InvariantCulture) != 0)
                {
                    proxyFolderPath += ".dll";
                }

                // Checking existence here gives a message that names the missing file, instead of
                // a generic load failure.
                if (!File.Exists(proxyFolderPath))
                {
                    throw new RuntimeFrameException(baseAspects, string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.RuntimeFrameExceptionFileDoesNotExist, proxyFolderPath));
                }

                return proxyFolderPath;
            }

            throw new RuntimeFrameException(baseAspects, DtmRuntimeFdt3Resources.RuntimeFrameExceptionAssemblyPathNotFileType);
        }
    }
}
