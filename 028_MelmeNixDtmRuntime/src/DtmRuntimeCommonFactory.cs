using FDTCommon.Settings;
using MelmeNix.DtmRuntime.DtmLifeTimeManagement;
using MelmeNix.Runtime;
using System;
using Fdt.Dtm;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Factory for the FDT Framework services
    /// </summary>
    public static class DtmRuntimeCommonFactory
    {
        #region Module API
        /// <summary>
        /// Registers the lifetime services of this module and initializes the device type comparison settings.
        /// </summary>
        /// <param name="baseAspects"></param>
        public static void RegisterTypeInModule(IBaseAspects baseAspects)
        {
            if (baseAspects == null)
            {
                throw new ArgumentNullException("baseAspects");
            }
            IIocContainer iocContainer = baseAspects.IocContainer;

            // Register DtmLifeTimeController
            if (!iocContainer.IsRegistered<IDtmLifeTimeController>())
            {
                iocContainer.RegisterType(typeof(IDtmLifeTimeController), typeof(DtmLifeTimeController));
            }

            // Register DtmLifeTimeManager
            if (!iocContainer.IsRegistered<IDtmLifeTimeManager>())
            {
                iocContainer.RegisterType(typeof(IDtmLifeTimeManager), typeof(DtmLifeTimeManager));
            }

            TypeInfoProvider.InitializeVersionSensitiveForDeviceType(baseAspects.Settings.GetSetting("VersionSensitiveForDeviceType", true));
        }
        #endregion
    }
}
