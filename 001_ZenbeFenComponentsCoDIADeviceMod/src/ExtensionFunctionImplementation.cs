using System;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.DataTypes;
using CoDIA.BasicDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    #region Enum

    /// <summary>
    /// Local levels start at 1, not 0, so a default-initialized value of this enum matches no named
    /// level. The values rise with the rank of the role, from Operator to Development.
    /// </summary>
    public enum EnumLocalUserLevel : int
    {
        /// <summary>
        /// Local user level Operator
        /// </summary>
        LocalUserLevel_Operator = 1,

        /// <summary>
        /// Local user level Maintenance
        /// </summary>
        LocalUserLevel_Maintenance = 2,

        /// <summary>
        /// Local user level Service
        /// </summary>
        LocalUserLevel_Service = 3,

        /// <summary>
        /// Local user level Production
        /// </summary>
        LocalUserLevel_Production = 4,

        /// <summary>
        /// Local user level Development
        /// </summary>
        LocalUserLevel_Development = 5
    }

    /// <summary>
    /// FDT levels start at 0 with Observer. Equal numbers in the two enums do not mean equal roles,
    /// because the local scale has no 0.
    /// </summary>
    public enum EnumFDTUserLevel : int
    {
        /// <summary>
        /// FDT user level Observer
        /// </summary>
        FDTUserLevel_enObserver = 0,

        /// <summary>
        /// FDT user level Operator
        /// </summary>
        FDTUserLevel_enOperator = 1,

        /// <summary>
        /// FDT user level Maintenance
        /// </summary>
        FDTUserLevel_enMaintenance = 2,

        /// <summary>
        /// FDT user level Planning engineer
        /// </summary>
        FDTUserLevel_enPlanningEngineer = 3
    }

    #endregion
}
