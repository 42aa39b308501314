using System;
using Fdt.ClrExtension;
using System.Collections.ObjectModel;
using System.Linq;
using Fdt.Communication;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using Fdt.Frame;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.Runtime.Utilities;

using MelmeNix.DtmRuntime.Fdt3.Frame.Proxies;
using MelmeNix.DtmRuntime.Fdt3.Frame;
using MelmeNix.DtmRuntime.Fdt3.Registration;

namespace MelmeNix.DtmRuntime.Fdt3
{
	internal static class InternalFactoryFdt3
	{
		#region Methods

		/// <summary>
		/// Maps runtime roles onto the three FDT levels; Administrator, Operator and Maintenance
		/// all map to Experienced, Observer to Beginner and SupervisorDev to Advanced.
		/// </summary>
		internal static Fdt.UserInfo CreateFdtUserInfo(UserInformation userInformation, string userId)
		{
			Fdt.UserInfo.UserLevel level;

			// convert from internal runtime user level to fdt user level
			switch (userInformation.UserRole)
			{
				case UserRoleEnum.Administrator:
					level = Fdt.UserInfo.UserLevel.Experienced;
					break;

				case UserRoleEnum.Operator:
					level = Fdt.UserInfo.UserLevel.Experienced;
					break;

				case UserRoleEnum.Maintenance:
					level = Fdt.UserInfo.UserLevel.Experienced;
					break;

				case UserRoleEnum.Observer:
					level = Fdt.UserInfo.UserLevel.Beginner;
					break;

				case UserRoleEnum.SupervisorDev:
					level = Fdt.UserInfo.UserLevel.Advanced;
					break;

				default:
					// A role added to UserRoleEnum without a case here throws at the point of use.
					throw new System.InvalidOperationException(MelmeNix.DtmRuntime.Fdt3.Resources.DtmRuntimeFdt3Resources.InvalidOperationExceptionInvalidUserRoleValue);
			}

			return new Fdt.UserInfo(userInformation.UserName, level, userId);
		}

		/// <summary>
		/// maps the trace level from the settings read from registry to the trace level of type <see cref="Fdt.Frame.TraceEventType"/>.
		/// </summary>
		/// <param name="settings">The settings object and </param>
		/// <param name="defaultFdt3TraceLevel">Trace level to apply if requested fdt3 trace level wasn't defined in settings.</param>
		/// <returns>appropriate Fdt 3 trace level</returns>
		internal static Fdt.Frame.TraceEventType GetFdt3TraceLevel(MelmeNix.Runtime.IRuntimeFrameSettings settings, Fdt.Frame.TraceEventType defaultFdt3TraceLevel)
		{
			if (settings == null)
				throw new ArgumentNullException("settings");
			// The setting is stored as an int and cast without a range check, so a value outside
			// the enum passes through unvalidated.
			return (Fdt.Frame.TraceEventType)settings.GetSetting("TraceLevel", (int)defaultFdt3TraceLevel);
		}

		/// <summary>
		/// Initializes the CLR Object Loader.
		/// </summary>
		internal static void InitializeClrExtension(MelmeNix.Runtime.IBaseAspects aspects)
		{
			MelmeNix.Runtime.IIocContainer container = aspects.IocContainer;

			// Guards against a second initialisation: once the object loader is registered, later
			// calls do nothing.
			if (container.IsRegistered<Fdt.ClrExtension.IObjectLoader>() == false)
			{
				ClrExtensionManifestReaderFdt3 readerFdt3 = new ClrExtensionManifestReaderFdt3(aspects);
				ReadOnlyCollection<Fdt.ClrExtension.ClrExtensionManifest> clrExtensionManifestList = readerFdt3.GetClrExtensionManifests();

				Fdt.ClrExtension.IClrExtensionManager clrExtensionManager = container.Resolve<Fdt.ClrExtension.IClrExtensionManager>(true);
				IChildProcessManager childProcessManager = container.Resolve<IChildProcessManager>(true);

				clrExtensionManager.Initialize(childProcessManager, clrExtensionManifestList);
				// The manager itself is registered as the object loader, so it must be initialised
				// before anyone can resolve it.
				container.RegisterInstance<Fdt.ClrExtension.IObjectLoader>(clrExtensionManager);
			}
		}

		/// <summary>
		/// Creates an <see cref="ITypeInfoProviderFdt3"/> interface wrapping a specified <see cref="Fdt.Dtm.TypeInfo"/> object.
		/// Using the parameter <paramref name="mergeTypeInfoProvider"/> it is possible to wrap several <see cref="Fdt.Dtm.TypeInfo"/>
		///  packages. In this case the <see cref="Fdt.QueryBaseResult"/> of all classes i merged to one instance. 
		/// </summary>
		/// <param name="typeInfo">The type info package to wraps.</param>
		/// <param name="mergeTypeInfoProvider">(optional) An additional <see cref="ITypeInfoProviderFdt3"/> that shall be integrated.</param>
		/// <returns>The new <see cref="ITypeInfoProviderFdt3"/> object.</returns>
		internal static ITypeInfoProviderFdt3 CreateTypeInfoProvider(Fdt.Dtm.TypeInfo typeInfo, ITypeInfoProviderFdt3 mergeTypeInfoProvider = null)
		{
			if (typeInfo == null)
				throw new ArgumentNullException("typeInfo");
			return new TypeInfoProviderFdt3(typeInfo, mergeTypeInfoProvider);
		}

		/// <summary>
		/// Creates an <see cref="ITypeInfoProviderFdt3"/> interface wrapping a specified <see cref="Fdt.Frame.ImportExport.Fdt3DtmNode"/>
		/// object (a DTM). Using the parameter <paramref name="dtm"/> it is possible to wrap a whole DTM and use for all ist protocols.
		/// <remarks> The <c>protocolId</c> where the hardware type of the DTM has been published, is taken from the given <c>dtm</c>.</remarks>
		/// </summary>
		/// <param name="dtm">the dtm object, that containes all informations such as <c>TypeInformation</c>, <c>CommunicationDescription</c>, \b DtmName, \b PDICollection which contains second level device types.</param>
		/// <returns>The new <see cref="ITypeInfoProviderFdt3"/> object.</returns>
		internal static ITypeInfoProviderFdt3 CreateTypeInfoProvider(Fdt.Frame.ImportExport.Fdt3DtmNode dtm)
		{
			return new TypeInfoProviderFdt3(dtm);
		}

		/// <summary>
		/// Creates a <see cref="ITypeInfoProviderFdt3"/> from the given IDeviceTypeInfoEntry. Note that for FDT3.0 a communication description is 
		/// required to create type information. If the devicetype is published by a DTM, the DTMs informations was used, otherwise the communication
		/// description of the upper device type will be used.
		/// </summary>
		/// <param name="deviceTypeInfoEntry">the device type for creating the type info provider.</param>
		/// <returns>The new <see cref="ITypeInfoProviderFdt3"/> object.</returns>
		internal static ITypeInfoProviderFdt3 CreateTypeInfoProvider(MelmeNix.Runtime.IDeviceTypeInfoEntry deviceTypeInfoEntry)
		{
			if (deviceTypeInfoEntry == null)
				throw new ArgumentNullException("deviceTypeInfoEntry");
			return new TypeInfoProviderFdt3(deviceTypeInfoEntry);
		}

		internal static Fdt.Frame.IDtmProxy CreateDtmProxy(IDtmContainerFdt3 dtmContainer, Guid id)
		{
			return new FrameDtmProxy(dtmContainer, id);
		}

		internal static IDeviceIdentInfoManagerFdt3 CreateDeviceIdentInfoManager(MelmeNix.Runtime.IBaseAspects aspects, MelmeNix.Runtime.IDTMCatalog catalog)
		{
			return new DeviceIdentInfoManagerFdt3(aspects, catalog);
		}

		internal static MelmeNix.Runtime.RegExpIdentAttribute BuildRegExpIdentAttribute(Fdt.FdtList<Fdt.Dtm.RegularExpression> regularExpressions)
		{
			// Each pattern is anchored to match the whole value; for example "AB.*" becomes
			// "^AB.*$". A null list throws when enumerated.
			return new MelmeNix.Runtime.RegExpIdentAttribute(
				regularExpressions.Select(z
					   => String.Format(System.Globalization.CultureInfo.InvariantCulture, @"^{0}$", z.Text)).ToArray());
		}

		internal static ScanRequest Map(ScanRequestBasic scanRequest)
		{
			return new ScanRequest(scanRequest.ProtocolId, (global::Fdt.Communication.ScanMode)scanRequest.ScanMode);
		}

		#endregion
	}
}
