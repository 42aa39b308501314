/*
 * Declares the partial class RemedyInformation_ENUM32 as an implementation of
 * IEDDEnumerationListProvider and gives it a public parameterless constructor that sets no state
 * of its own.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    using global::CoDIA;
    using global::CoDIA.Extension;
    using global::CoDIA.Extension.DataTypes;
    using global::CoDIA.Extension.Frameworks.DataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects;
    using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
    using global::CoDIA.Extension.Frameworks.EDDObject.Commands.AcknowledgeContainer;
    using global::CoDIA.Extension.Frameworks.EDDObject.Commands.GetActive;
    using global::CoDIA.Extension.Frameworks.EDDObject.Methods;
    using global::CoDIA.Extension.Frameworks.EDDObject.Methods.Method;
    using global::CoDIA.Extension.Frameworks.EDDObject.Methods.Method.ModeOverrides;
    using global::CoDIA.Extension.Frameworks.EDDObject.Reads;
    using global::CoDIA.Extension.Infrastructure;
    using global::CoDIA.Extension.Interfaces.BaseClass;
    using global::CoDIA.Extension.Interfaces.DataObjects;
    using global::CoDIA.Extension.Interfaces.Frameworks.EDDObject.AccessExtension;
    using global::CoDIA.Extension.Interfaces.Frameworks.EDDObject.DeviceAccesses;
    using global::CoDIA.Extension.Interfaces.Frameworks.EDDObject.Setting;
    using global::CoDIA.Extension.Interfaces.Frameworks.EDDObject.VariableSettings;
    using global::CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;

    public partial class RemedyInformation_ENUM32 : IEDDEnumerationListProvider
    {

        /// <summary>
        /// The body is empty, so creating an instance adds no setup of its own beyond what the
        /// language does for any new object. Being public and parameterless, it lets the type be
        /// created with new RemedyInformation_ENUM32(), or by code that needs a parameterless
        /// constructor.
        /// </summary>
        public RemedyInformation_ENUM32()
        {
        }
    }
}
