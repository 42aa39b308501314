/*
 * Routes each DTM object creation request to an object loader that a proxy manager picks, and
 * refuses it with a ClrExtensionException when no loader fits. Initialize must run first, because
 * it creates the proxy manager that every later call, including ChangeCulture and Dispose, goes
 * through. During Initialize, manifests are filtered to those whose proxy assembly supports a .NET
 * Standard version with the same major and minor as 2.0. Each create call builds a text
 * description of the lookup. That description is logged at Info level whether the lookup succeeds
 * or throws.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;

using Fdt.ClrExtension;
using Fdt.ClrExtension.Exceptions;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Utilities;

using MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
	internal class ClrExtensionManager : BaseAspectsFdt3, IClrExtensionManager, IObjectLoader, IDisposable
	{
		#region private fields
        /// <summary>
        /// Read from settings, with Suspended as the default. It is handed to the proxy manager
        /// factory and written into every lookup description.
        /// </summary>
        private readonly DTMThreadingModelEnum _dtmThreadingModel;
        /// <summary>
        /// Fixed at 2.0. Comparisons use only major and minor, so a manifest listing 2.0.1 still
        /// counts as a match.
        /// </summary>
        private readonly Version _version;
        private IProxyManager _proxyManager;
        /// <summary>
        /// Starts as the constructing thread's UI culture. Initialize passes the current value to
        /// the new proxy manager, so a later change must go through ChangeCulture to reach existing
        /// loaders.
        /// </summary>
        private CultureInfo _culture;
		#endregion

		#region constructor(s)
		public ClrExtensionManager(IBaseAspects baseAspects) : base(baseAspects)
		{
			_culture = Thread.CurrentThread.CurrentUICulture;
            _dtmThreadingModel = Settings.GetFdt3ThreadingModel(DTMThreadingModelEnum.Suspended);
            _version = new Version(2, 0);
		}
		#endregion

		#region clean ups

		#region IDisposable

		public void Dispose()
		{
			// Relies on Initialize having assigned the proxy manager.
			_proxyManager.Dispose();
		}

		#endregion
		#endregion

		#region public methods

		#region

		#region IObjectLoader

		IDtm3 IObjectLoader.CreateDtmProxy(DtmObjectLoadingInfo loadingInfo)
		{
			// DTM and static function requests ask for a non-temporary surrogate, and only the
			// info builder request asks for a temporary one. None of them asks to start it.
			// GetSurrogateTarget throws instead of returning null.
			var surrogateTarget = GetSurrogateTarget(loadingInfo, createTemporarySurrogate:false, start:false);

			return surrogateTarget.CreateDtmProxy(loadingInfo);
		}

        IDtmInfoBuilder2 IObjectLoader.CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo loadingInfo)
        {
			// Info builder requests are the only ones that ask for a temporary surrogate.
			var surrogateTarget = GetSurrogateTarget(loadingInfo, createTemporarySurrogate:true, start:false);

			return surrogateTarget.CreateDtmInfoBuilderProxy(loadingInfo);
        }

        IStaticFunction2 IObjectLoader.CreateStaticFunctionProxy(DtmObjectLoadingInfo loadingInfo)
        {
			var surrogateTarget = GetSurrogateTarget(loadingInfo, createTemporarySurrogate:false, start:false);

			return surrogateTarget.CreateStaticFunctionProxy(loadingInfo);
        }

        void IObjectLoader.ChangeCulture(CultureInfo culture)
		{
			// The culture is stored before it is forwarded, so the stored value and the proxy
			// manager stay in step.
			_culture = culture;

			_proxyManager.ChangeCulture(culture);
		}
        #endregion

        #region IClrExtensionManager

        public void Initialize(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
			// Must come before InitializeProxies, which calls into the manager created here.
			_proxyManager = ProxyManagerFactory.CreateProxyManager(this, _culture, _version, _dtmThreadingModel);

			InitializeProxies(childProcessManager, clrExtensionManifests);
        }
        #endregion

        #endregion

		#endregion

        #region private methods

        private void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests)
        {
			// The debug message records process bitness, OS bitness and the fixed version,
			// formatted with the invariant culture.
			var message = string.Format(CultureInfo.InvariantCulture,
										DtmRuntimeFdt3Resources.ClrErxtensionManagerCreateObjectLoadersBegin,
										EnvironmentHelper.Is64BitProcess,
										EnvironmentHelper.Is64BitOs,
										_version);

			LogEvent(LogEventTypeEnum.Debug, message);

			// Where is lazy, so CompareVersion runs only as the proxy manager enumerates the
			// manifests. A manifest listing 1.6 and 2.0 is kept, and one listing only 2.1 is
			// dropped.
			var filteredClrExtensions = clrExtensionManifests.Where(CompareVersion);

			_proxyManager.InitializeProxies(childProcessManager, filteredClrExtensions);
		}

		private bool CompareVersion(ClrExtensionManifest manifest)
		{
			// Any returns false on an empty list, so a manifest whose proxy assembly declares no
			// versions is filtered out.
			return manifest.ProxyAssembly.SupportedNetStandardVersions.Any(assemblyVersion => NetStandardVersionCompare.CompareNetStandardVersions(_version, assemblyVersion.NetStandardVersion));
		}

        private IObjectLoader GetSurrogateTarget(DtmObjectLoadingInfo loadingInfo, bool createTemporarySurrogate, bool start)
        {
			// Collects lookup details. The builder is also passed to the proxy manager, which may
			// append its own lines before everything is logged in the finally block.
			var dscBuilder = new StringBuilder();

			try
			{
				var assemblyInfo = loadingInfo.DtmObjectRef.AssemblyInfo;
				dscBuilder.AppendFormat("DtmAssemblyId: {0}\n", assemblyInfo.Name);

				dscBuilder.Append("Supported NetStandard Versions:\n");
                // Assumes the supported versions are stored as a List<TargetNetStandard>. Any
                // other collection type throws InvalidCastException, which the finally block still
                // logs.
                foreach (var netVersion in (List<TargetNetStandard>)assemblyInfo.SupportedNetStandardVersions)
				{
					dscBuilder.Append(netVersion.NetStandardVersion + "\n");
				}

				dscBuilder.AppendFormat("Temporary={0}, Start={1}, ThreadingModel={2}", createTemporarySurrogate, start, _dtmThreadingModel);
				dscBuilder.AppendLine();

				// A null result means no loader matched any version the DTM supports.
				var surrogate = _proxyManager.GetObjectLoader(loadingInfo, createTemporarySurrogate, start, dscBuilder);
				if (surrogate != null)
				{
					return surrogate;
				}

				// The exception text lists the versions the DTM declares, to show why no loader
				// matched.
				throw new ClrExtensionException(GetSupportedNetVersionsMessage(assemblyInfo));
			}
			finally
			{
				// Runs on success and on failure, so each lookup leaves exactly one Info entry.
				dscBuilder.AppendLine();

				LogEvent(LogEventTypeEnum.Info, dscBuilder.ToString());
			}
        }

        /// <summary>
        /// Lists the DTM's supported versions one per line, followed by a fixed note.
        /// </summary>
        private static string GetSupportedNetVersionsMessage(AssemblyInfo assemblyInfo)
        {
			var message = new StringBuilder();

			message.AppendLine("FDT build currently supports the following versions of Net Standard:");
			message.Append("Dtm: Net Standard versions ");

			foreach (var netVersion in (List<TargetNetStandard>)assemblyInfo.SupportedNetStandardVersions)
			{
				message.Append(netVersion.NetStandardVersion);
				message.Append("\n");
			}

			message.AppendLine();
			message.AppendLine("Note: To support from .Net Standard 2.0 the FDT build >= v4.2 (2024) is required.");

			return message.ToString();
        }
		#endregion
	}
}
