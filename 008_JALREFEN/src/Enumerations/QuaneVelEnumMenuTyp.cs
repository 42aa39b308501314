namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible values of the <strong>wMenutyp</strong> argument of the <see cref="QuaneVel.PACTOpenContextMenu(QuaneVelEnumMenuTyp, IQuaneVelProjectNode)"/> call-back function.
    /// </summary>
    public enum QuaneVelEnumMenuTyp
    {
        /// <summary>
        /// The context menu applies to the application's main menu <strong>File</strong>.
        /// </summary>
        ID_MENU_FILE = 0,
        /// <summary>
        /// The context menu applies to the application's main menu <strong>View</strong>.
        /// </summary>
        ID_MENU_VIEW = 1,
        /// <summary>
        /// The context menu applies to the application's main menu <strong>Device</strong>.
        /// </summary>
        ID_MENU_DEVICE = 2,
        /// <summary>
        /// The context menu applies to the application's main menu <strong>Project</strong>.
        /// </summary>
        ID_MENU_PROJECT = 3,
        /// <summary>
        /// The context menu applies to the application's main menu <strong>Extras</strong>.
        /// </summary>
        ID_MENU_EXTRAS = 4,
        /// <summary>
        /// The context menu applies to the application's main menu <strong>Help</strong>.
        /// </summary>
        ID_MENU_HELP = 5,
        /// <summary>
        /// This context menu directly applies to one of the devices that are visible within the application's viewer control window.
        /// </summary>
        ID_MENU_DEVICE_MAIN = 6,
        /// <summary>
        /// This context menu applies to miscellaneous,additional device commands.
        /// </summary>
        ID_MENU_DEVICE_ADDITIONAL = 11,
        /// <summary>
        /// This context menu applies to print commands related to the opened project or the tree-view.
        /// </summary>
        ID_MENU_DEVICE_PRINT = 12,
        /// <summary>
        /// The context menu applies to the application's main toolbar <strong>Project</strong>.
        /// </summary>
        ID_TOOLBAR_PROJECT = 22,
        /// <summary>
        /// This context menu applies to the application's main toolbar <strong>Device</strong>.
        /// </summary>
        ID_TOOLBAR_DEVICE = 10,
        /// <summary>
        /// The context menu applies to the application's main toolbar <strong>View</strong>.
        /// </summary>
        ID_TOOLBAR_VIEW = 23,
        /// <summary>
        /// The context menu applies to the application's specific toolbar.
        /// </summary>
        ID_TOOLBAR_SPECIFIC = 21,
        /// <summary>
        /// This context menu applies to EPA functions
        /// </summary>
        ID_MENU_EPA = 24

    }
}
