/*
 * Declares an offline dataset session, derived from DatasetSessionOfflineMenuContainer, that adds
 * a single public parameter container set up when the object is created.
 */
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder;
using CoDIA.DataTypes.DataFormat.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.DataTypes.EDDDataTypes;
using CoDIA.CIParadigm.ObjectModel;
using CoDIA.Extension.Interfaces.EDD.Transaction;
using CoDIA.Extension.Frameworks.DeviceApplicationModules;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Framework;
using CoDIA.Extension.EDD.EDDDataContainers.Methods;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.DeviceApplicationModuleFramework;
using CoDIA.Extension.EDD.EDDDataContainers.Variables;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Extension.Frameworks.DataObjects.DataTypes.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.DataTypes.EDDDataTypes.VariableDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Variables;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.Communication;

using CoDIA.Extension.EDDDataTypes;
using CoDIA.DataTypes.DataFormat.Factories;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public class OfflineDeviceModelDatasetSession : DatasetSessionOfflineMenuContainer
    {
        /// <summary>
        /// Built by the field initializer, before the constructor body runs, with
        /// CommonContainerAttrProviders.NoAttribute as its attribute provider; readonly fixes the
        /// reference for the object's lifetime, though callers can still change the container's
        /// contents.
        /// </summary>
        public readonly DatasetParameterContainer Parameters = 
                new DatasetParameterContainer(CommonContainerAttrProviders.NoAttribute);
        /// <summary>
        /// Left empty because Parameters is already set by its initializer; the base class's
        /// parameterless constructor is called implicitly.
        /// </summary>
        public OfflineDeviceModelDatasetSession()
        {
        }
    }
}
