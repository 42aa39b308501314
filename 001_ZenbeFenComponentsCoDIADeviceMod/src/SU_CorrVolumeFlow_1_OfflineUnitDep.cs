using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Interfaces.Frameworks.DataObjects.Framework;

// ReSharper disable once CheckNamespace
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    ///   Read only if parameter 'SU_OfflineUnit' is set to 'Yes' (set to Yes at init)
    /// </summary>
    public class SU_CorrVolumeFlow_1_OfflineUnitDep : global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.FarValueDependency
    {
        /// <summary>
        /// Use the DoCalculate method to specify dependencies.
        /// </summary>
        /// <param name="calcInfo"></param>
        public override void DoCalculate(global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.CalcInfo calcInfo)
        {
            // The first argument holds the offline-unit choice, and its string value selects the
            // branch.
            var offlineUnit = _arguments[0];
            var inputFloat = (EDDEnumerated8DataObject) this.DataObject;

            // Any value other than "Ja" or "Nein" leaves the writable flag as it already was.
            switch (offlineUnit.XStringValue)
            {
                // When offline units are chosen, the value is kept from being written to the
                // device.
                case "Ja":
                    inputFloat.IsDeviceWritable = false;
                    break;

                case "Nein":
                    inputFloat.IsDeviceWritable = true;
                    break;
            }
        }
    }
}
