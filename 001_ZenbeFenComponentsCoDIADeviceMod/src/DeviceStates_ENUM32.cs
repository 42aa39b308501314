using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    public partial class DeviceStates_ENUM32 : IEDDEnumerationListProvider {
        /// <summary>
        /// Constructor of class <see cref="DeviceStates_ENUM32"/>
        /// </summary>
        public DeviceStates_ENUM32() {
        }
    }
}
