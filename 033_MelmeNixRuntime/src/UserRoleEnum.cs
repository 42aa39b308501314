namespace MelmeNix.Runtime
{
    /// <summary>
    /// Role of a user.
    /// </summary>
    public enum UserRoleEnum
    {
        /// <summary>
        /// none is 0, and the roles follow the order of the members.
        /// </summary>
        none = 0,
        administrator = 1,
        planningEngineer = 2,
        maintenanceEngineer = 3,
        systemOperator = 4,
        systemObserver = 5,
    }
}
