/*
 * Builds one runtime factory for each FDT major version from 0 to 3 and forwards catalog, verifier
 * and scope creation to all of them. The results come back in version order, so index n belongs to
 * version n. The enabled versions are read once from a setting during construction. Disabled
 * versions and version 0 get a DtmRuntimeFactoryNullObject, while each enabled factory is loaded
 * by reflection and checked to report the expected version.
 */
namespace MelmeNix.Runtime.FdtVersioning
{
    using FdtInterop;
    using FdtInterop.LoggingExtensions;
    using MelmeNix.DtmRuntime;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.Linq;

    /// <summary>
    /// Dtm factory creator.
    /// </summary>
    [SuppressMessage("Reliability", "CA2000:Objekte verwerfen, bevor Bereich verloren geht", Justification = "Wird zurückgegeben")]
    internal class DtmRuntimeFactories : IDtmRuntimeFactories
    {
        /// <summary>
        /// Entry n-1 names the factory type and assembly for version n.
        /// </summary>
        private static readonly Tuple<string, string>[] FdtRuntimeFactoryNames =
        {
            Tuple.Create("MelmeNix.DtmRuntime.Fdt1.DtmRuntimeFactoryFdt1", "RuntimeFrame.DtmRuntime.FdtVersions.Fdt1"),
            Tuple.Create("MelmeNix.DtmRuntime.Fdt2.DtmRuntimeFactoryFdt2", "RuntimeFrame.DtmRuntime.FdtVersions.Fdt2"),
            Tuple.Create("MelmeNix.DtmRuntime.Fdt3.DtmRuntimeFactoryFdt3", "RuntimeFrame.DtmRuntime.FdtVersions.Fdt3"),
        };

        /// <summary>
        /// Used when the setting is empty or cannot be parsed, and also as the set of allowed
        /// versions.
        /// </summary>
        private static readonly int[] DefaultEnabledFdtVersions = { 1, 2, 3 };

        private readonly List<IDtmRuntimeFactory> factories;

        private readonly int[] enabledFdtVersions;

        [SuppressMessage("Design", "CA1062:Argumente von öffentlichen Methoden überprüfen", Justification = "Der Parameter ist immer gesetzt.")]
        public DtmRuntimeFactories(IBaseAspects diagAspects)
        {
            if (diagAspects == null)
            {
                throw new ArgumentNullException(nameof(diagAspects));
            }

            this.enabledFdtVersions = EvaluateEnabledFdtVersions(diagAspects);
            // Created in order 0 to 3, so the list index equals the version. Version 0 is never
            // enabled, because the enabled set is either the default or its intersection with {1,
            // 2, 3}.
            this.factories = new List<IDtmRuntimeFactory> { CreateFactory(0), CreateFactory(1), CreateFactory(2), CreateFactory(3) };
            // Registration runs on every factory, null objects included.
            this.factories.ForEach(i => i.RegisterDtmRuntimeTypes(diagAspects));
        }

        /// <inheritdoc />
        public List<IDtmRuntimeCatalog> CreateRuntimeCatalogs(IBaseAspects diagAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset catalogSettingsData)
        {
            // The list index equals the FDT major version.
            return this.factories.Select(i => i.CreateRuntimeCatalog(diagAspects, dtmCatalog, catalogSettingsData)).ToList();
        }

        /// <inheritdoc />
        public List<ICatalogVerifier> CreateCatalogVerifier(IBaseAspects diagAspects)
        {
            return this.factories.Select(i => i.CreateCatalogVerifier(diagAspects)).ToList();
        }

        /// <inheritdoc />
        public IDtmRuntimeFactoryFrameScope[] CreateFrameScopeFactories(IBaseAspects diagAspects, IDtmRuntimeFrame defaultFrameScope)
        {
            return this.factories.Select(i => i.CreateFrameScopeFactory(diagAspects, defaultFrameScope)).ToArray();
        }

        /// <inheritdoc />
        public IDtmRuntimeFactoryProjectScope[] CreateProjectScopeFactories(IBaseAspects diagAspects, IDtmRuntimeProject defaultProjectScope)
        {
            return this.factories.Select(i => i.CreateProjectScopeFactory(diagAspects, defaultProjectScope)).ToArray();
        }

        /// <summary>
        /// Checks if the FDT major version is enabled in the settings.
        /// </summary>
        /// <param name="fdtMajorVersion">The major version to check.</param>
        /// <returns>True if it is enabled, otherwise false.</returns>
        public bool IsFdtVersionEnabled(int fdtMajorVersion)
        {
            return this.enabledFdtVersions.Contains(fdtMajorVersion);
        }

        private static int[] EvaluateEnabledFdtVersions(IBaseAspects diagAspects)
        {
            var setting = diagAspects.Settings.GetSetting(SettingNames.Fdt_Interoperability_Types, null);
            int[] enabledVersions = null;

            // Any parse failure, such as a non-numeric token raising FormatException, is swallowed
            // and leaves enabledVersions null, which then selects the defaults. The debug line is
            // logged only when parsing succeeds.
            try
            {
                enabledVersions = ParseSetting(setting);
                MelmeNix.Runtime.InternalModuleInfo.LogEvent(diagAspects, LogEventTypeEnum.DebugMessage, "Setting: " + setting + ".");
            }
            catch (Exception)
            {
            }

            // Examples: "2/3" gives [2, 3] and passes this check. An empty setting or "x" leaves
            // null, so [1, 2, 3] is used.
            if (enabledVersions == null || enabledVersions.Length == 0)
            {
                MelmeNix.Runtime.InternalModuleInfo.LogEvent(diagAspects, LogEventTypeEnum.DebugMessage, "Setting: " + setting + " -> No valid tokens found! Thus using hard coded default: " + FormatSettingString(DefaultEnabledFdtVersions) + ", separator is space or comma or slash");
                return DefaultEnabledFdtVersions;
            }

            // This may be empty: "4" parses to [4], and the intersection with the defaults is [],
            // which disables every version instead of falling back to the defaults.
            var intersection = CheckEnabledVersions(enabledVersions);

            MelmeNix.Runtime.InternalModuleInfo.LogEvent(diagAspects, LogEventTypeEnum.DebugMessage, "Setting -> Final setting algorithm was " + FormatSettingString(intersection) + ".");
            return intersection;
        }

        private static int[] ParseSetting(string setting)
        {
            if (string.IsNullOrEmpty(setting))
            {
                return null;
            }

            // Comma, slash and space all separate tokens, and the empty tokens left by
            // neighbouring separators are dropped: "1, 3" gives "1", "", "3" and then [1, 3]. The
            // list is sorted ascending, and duplicates are kept here.
            var versions = setting.Split(new char[] { ',', '/', ' ' })
                .Where(i => !string.IsNullOrWhiteSpace(i))
                .Select(int.Parse).ToList();
            versions.Sort();

            return versions.ToArray();
        }

        private static int[] CheckEnabledVersions(IEnumerable<int> versions)
        {
            // Intersect keeps the order of the input, drops duplicates and drops values outside 1
            // to 3: [1, 3, 3, 7] gives [1, 3].
            return versions.Intersect(DefaultEnabledFdtVersions).ToArray();
        }

        private static string FormatSettingString(IEnumerable<int> enabledFdtVersions)
        {
            return string.Join(" ", enabledFdtVersions.Select(i => i.ToString()));
        }

        private IDtmRuntimeFactory CreateFactory(int fdtVersion)
        {
            // Always true for version 0, so no table entry is ever looked up for it.
            if (!this.IsFdtVersionEnabled(fdtVersion))
            {
                return new DtmRuntimeFactoryNullObject(fdtVersion);
            }

            (var factoryTypeName, var assemblyName) = FdtRuntimeFactoryNames[fdtVersion - 1];
            var factory = RuntimeFrameReflectionFactory.CreateRuntimeInstance<IDtmRuntimeFactory>(factoryTypeName, assemblyName);
            var reportedFdtVersion = factory.SupportedFdtVersion;

            // A mismatch throws and aborts the constructor, so no list ever holds a factory under
            // the wrong version index.
            if (reportedFdtVersion != fdtVersion)
            {
                throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "Expected FDT version {0} but reported was {1} from factory of type {2}", fdtVersion, reportedFdtVersion, factory.GetType().AssemblyQualifiedName));
            }

            return factory;
        }
    }
}
