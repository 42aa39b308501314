/*
 * Decides whether the enumerated parameter may be written to the device from two bits of a 16-bit
 * bit-enumerated argument. It is writable only while both bits 256 and 512 are clear.
 */
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Interfaces.Frameworks.DataObjects.Framework;
using CoDIA.Infrastructure.Logging;

// ReSharper disable once CheckNamespace
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    /// <summary>
    /// Write-protects the parameter while bit 0x100 or bit 0x200 of the argument is set.
    /// </summary>
    public class SU_Temperature_1_GlobalDep : global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.AttributeDependency
    {
        public override void DoCalculate(global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.CalcInfo calcInfo)
        {
            // Both casts use as, so an object of another type gives null here instead of throwing.
            var enumerated16 = DataObject as EDDEnumerated16DataObject;
            var arg0 = _arguments[0] as EDDBitEnumerated16DataObject;
            Log.Debug(this, "Parameter: SU_Temperature_1 start WriteProtection Dependency");

            calcInfo.CheckArgument(arg0);

            // For example, Value 0x0104 has bit 256 set, so the parameter becomes read-only, while
            // 0x0004 leaves it writable.
            if ((arg0.Value & 256) != 256 &&
                (arg0.Value & 512) != 512)
            {
                enumerated16.IsDeviceWritable = true;
            }
            else
            {
                enumerated16.IsDeviceWritable = false;
            }

            calcInfo.CheckAttribute(enumerated16, "Handling");
        }
    }
}
