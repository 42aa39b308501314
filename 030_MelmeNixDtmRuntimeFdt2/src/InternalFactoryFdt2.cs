using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using AppDomainExtension.Configuration;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Frame;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.DtmRuntime.Fdt2.Frame.Proxies;
using MelmeNix.DtmRuntime.Fdt2.Registration;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using AppDomainCreationMode = AppDomainExtension.Configuration.AppDomainCreationMode;

namespace MelmeNix.DtmRuntime.Fdt2;

/// <summary>
/// Factory functions that cannot be implemented in "DtmRuntimeFdt2".
/// </summary>
internal static class InternalFactoryFdt2
{
    /// <summary>
    /// Creates a FDT1.2 UserInfo instance from the <paramref name="userInformation"/> and <paramref name="dtmId"/>.
    /// </summary>
    /// <param name="userInformation">Provides information about the user (for Graph5 the UiWrapper).</param>
    /// <param name="dtmId">The Id of the Dtm.</param>
    /// <returns>The new instance.</returns>
    internal static UserInfo CreateFdtUserInfo(UserInformation userInformation, string dtmId)
    {
        UserInfo.UserLevel userLevel;
        // Three field roles share StartupEngineer. Simulation maps to Operator and Service maps to
        // Maintenance. Any other role throws InvalidOperationException.
        switch (userInformation.UserRole)
        {
            case UserRoleEnum.FieldEngineer:
                userLevel = UserInfo.UserLevel.StartupEngineer;
                break;
            case UserRoleEnum.FieldProcessEngineer:
                userLevel = UserInfo.UserLevel.StartupEngineer;
                break;
            case UserRoleEnum.ProcessSpecialist:
                userLevel = UserInfo.UserLevel.StartupEngineer;
                break;
            case UserRoleEnum.Simulation:
                userLevel = UserInfo.UserLevel.Operator;
                break;
            case UserRoleEnum.Service:
                userLevel = UserInfo.UserLevel.Maintenance;
                break;
            default:
                throw new InvalidOperationException(DtmRuntimeFdt2Resources.InvalidOperationExceptionInvalidUserRoleValue);
        }
        var info = new UserInfo(userInformation.UserName, userLevel, dtmId);
        return info;
    }
    
    /// <summary>
    /// Reads the FDT2-TraceLevel configuration setting and returns it as Fdt2 type.
    /// </summary>
    /// <param name="settings">Is used to read the FDT2-TraceLevel configuration setting.</param>
    /// <param name="defaultTraceLevel">The trace level that shall be returned if the settings do not contain the configuration setting.</param>
    /// <returns>Value of the FDT2-TraceLevel configuration setting converted to Fdt2 type.</returns>
    internal static TraceEventType GetFdt2TraceLevel(IRuntimeFrameSettings settings, TraceEventType defaultTraceLevel)
    {
        if (settings == null)
        {
            throw new ArgumentNullException(nameof(settings));
        }
        // The setting is stored as an int and cast without range checks. For example, 8 becomes
        // the TraceEventType value 8, and any unlisted int passes through unchanged.
        var fdt2TraceLevel = settings.GetSetting("FDT2-TraceLevel", (int)defaultTraceLevel);
        return (TraceEventType)fdt2TraceLevel;
    }

    /// <summary>
    /// Gets the AppDomain configuration.
    /// </summary>
    /// <param name="aspects">Is used to get/set system settings.</param>
    /// <returns>An instance of the AppDomainExtensionConfiguration which provides the AppDomain configuration.</returns>
    internal static AppDomainExtensionConfiguration GetAppDomainConfiguration(IBaseAspects aspects)
    {
        // A missing setting yields the shared AppDomain mode.
        var appDomainCreationMode = aspects.Settings.GetEnumSetting(DllSettingConstants.AppDomainCreationMode, AppDomainCreationMode.SharedAppDomain);
        var configuration = new AppDomainExtensionConfiguration { AppDomainCreationMode = appDomainCreationMode };
        return configuration;
    }

    /// <summary>
    /// Assures that the .NET to COM Bridge (CLR Extension) is initialized.
    /// </summary>
    /// <param name="aspects">The current base aspects.</param>
    internal static void InitializeClrExtension(IBaseAspects aspects)
    {
        IIocContainer iocContainer = aspects.IocContainer;

        //do not initialize multiple times
        if (iocContainer.IsRegistered<IObjectLoader>())
        {
            return;
        }

        var reader = new ClrExtensionManifestReaderFdt2(aspects);
        ReadOnlyCollection<ClrExtensionManifest> manifests = reader.GetClrExtensionManifests();
        var loader = iocContainer.Resolve<IClrExtensionManager>();
        loader.Initialize(manifests);
        // Registration happens only after Initialize succeeds, so a failed initialization is
        // retried on the next call.
        iocContainer.RegisterInstance<IObjectLoader>(loader);
    }

    /// <summary>
    /// Creates a TypeInfoProviderFdt2 with the specified parameters <paramref name="typeInfo"/> and parent <paramref name="parentProvider"/>.
    /// </summary>
    /// <param name="typeInfo">Is used to provide access to precast TypeInfo data types which are derived from IFdtDatatype.</param>
    /// <param name="parentProvider">The parent provider of this TypeInfoProviderFdt2.</param>
    /// <returns>
    /// A new TypeInfoProviderFdt2 instance.
    /// </returns>
    internal static ITypeInfoProviderFdt2 CreateTypeInfoProvider(TypeInfo typeInfo, ITypeInfoProviderFdt2 parentProvider = null)
    {
        if (typeInfo == null)
        {
            throw new ArgumentNullException(nameof(typeInfo));
        }
        var infoProvider = new TypeInfoProviderFdt2(typeInfo, parentProvider);
        return infoProvider;
    }
    
    /// <summary>
    /// Creates a TypeInfoProviderFdt2 with the specified parameters <paramref name="dtmNode"/>.
    /// </summary>
    /// <param name="dtmNode">Provides access to Fdt2 nodes when exchanging device configuration in frame context.</param>
    /// <returns>
    /// A new TypeInfoProviderFdt2 instance.
    /// </returns>
    internal static ITypeInfoProviderFdt2 CreateTypeInfoProvider(Fdt.Frame.ImportExport.Fdt2DtmNode dtmNode)
    {
        var infoProvider = new TypeInfoProviderFdt2(dtmNode);
        return infoProvider;
    }
    
    /// <summary>
    /// Creates a TypeInfoProviderFdt2 with the specified parameters <paramref name="infoEntry"/>.
    /// </summary>
    /// <param name="infoEntry">Device Type Info entry is used to create TypeInfoProviderFdt2.</param>
    /// <returns>
    /// A new TypeInfoProviderFdt2 instance.
    /// </returns>
    internal static ITypeInfoProviderFdt2 CreateTypeInfoProvider(IDeviceTypeInfoEntry infoEntry)
    {
        if (infoEntry == null)
        {
            throw new ArgumentNullException(nameof(infoEntry));
        }
        var infoProvider = new TypeInfoProviderFdt2(infoEntry);
        return infoProvider;
    }

    /// <summary>
    /// Creates a instance of a FDT1.2 IDtmProxy.
    /// </summary>
    /// <param name="dtmAccess">Interface with functions that are used by this wrapper class.</param>
    /// <param name="dtmInstanceId">InstanceId of the DTM instance program (a prior CreateInstance() call solely assigns an invoke id).</param>
    /// <returns>New IDtmProxy instance.</returns>
    internal static IDtmProxy CreateDtmProxy(IDtmContainerFdt2 dtmAccess, Guid dtmInstanceId)
    {
        var proxy = new FrameDtmProxy(dtmAccess, dtmInstanceId);
        return proxy;
    }

    /// <summary>
    /// Creates a DeviceIdentInfoManagerFdt2/ 
    /// </summary>
    /// <param name="aspects">Is used to get/set system settings.</param>
    /// <param name="manifests">Provides access to the different DTM versions.</param>
    /// <returns>A new DeviceIdentInfoManagerFdt2 instance..</returns>
    internal static IDeviceIdentInfoManagerFdt2 CreateDeviceIdentInfoManager(IBaseAspects aspects, IDTMCatalog manifests)
    {
        var manager = new DeviceIdentInfoManagerFdt2(aspects, manifests);
        return manager;
    }


    /// <summary>
    /// New ctor because we need special solution for Fdt1.2 regular expressions.
    /// RegularExpressions are symbol Names prefixed with "SYMB_NAME1_" - nevertheless they are defined without prefix here.
    /// </summary>
    /// <param name="regularExpressionList">Is Appended With Prefix "(.*[","]).*" To Corresponding Symbole Name.</param>
    /// <returns>New Runtime.RegExpIdentAttribute instance.</returns>
    internal static RegExpIdentAttribute BuildRegExpIdentAttribute(FdtList<RegularExpression> regularExpressionList)
    {
        // Each expression's text is wrapped in the same fixed pattern using invariant culture. For
        // a text of "X", the result is "(.*[D][,])X([D][,].*|$)".
        return new RegExpIdentAttribute(
            regularExpressionList.Select(r => String.Format(CultureInfo.InvariantCulture, "(.*[D][,]){0}([D][,].*|$)", r.Text)).ToArray());
    }

    #region DataTypes FactoryMethods

    /// <summary>
    /// Maps a child node mapping (old node to new node of an import) to the FDT 2 topology nodes the DTM is handed; the
    /// stand-in FDT components have one topology node type for both, so the mapping is copied as it is.
    /// </summary>
    internal static Dictionary<TopologyNode, TopologyNode> Map(Dictionary<TopologyNode, TopologyNode> nodeMapping)
    {
        return nodeMapping == null ? null : new Dictionary<TopologyNode, TopologyNode>(nodeMapping);
    }

    /// <summary>
    /// Maps a child node mapping of FDT 2 topology nodes back to the topology nodes of the runtime (see <see cref="Map(Dictionary{TopologyNode, TopologyNode})"/>).
    /// </summary>
    internal static Dictionary<TopologyNode, TopologyNode> CreateFdt2Nodes(Dictionary<TopologyNode, TopologyNode> nodeMapping)
    {
        return Map(nodeMapping);
    }

    /// <summary>
    /// Creates a Fdt2 Early Simulation ScanRequest.
    /// </summary>
    /// <param name="earlyScanRequestBasic">Provides the Early Simulation Scan Request.</param>
    /// <returns>New a ScanRequest instance.</returns>
    internal static Fdt.Communication.ScanRequest Map(ScanRequestBasic earlyScanRequestBasic)
    {
        var scanMode = DataMapper.MapValue<Fdt.Communication.ScanMode>(earlyScanRequestBasic.ScanMode);
        var fdt2ScanRequest = new Fdt.Communication.ScanRequest(earlyScanRequestBasic.ProtocolId, scanMode);
        return fdt2ScanRequest;
    }

    /// <summary>
    /// Validates the specified <paramref name="list"/> concerning null value or count 0.
    /// </summary>
    /// <param name="list">Is used for the validation check.</param>
    /// <typeparam name="T">Specifies the type of the list data.</typeparam>
    /// <returns>Return null if <paramref name="list"/> is empty otherwise the untouched validated list.</returns>
    internal static FdtList<T> GetValidListFdt3<T>(FdtList<T> list)
        where T : FdtDatatype<T>
    {
        // Collapses both null and empty lists to null, so callers need only one check.
        return list is not { Count: > 0 } ? null : list;
    }

    #endregion
}
