/*
 * Columns of the addin list, each with its header text in a Description attribute.
 */
using System.ComponentModel;

namespace QuaneVel.Classes.ViewModel
{
    public enum enumAddinNodeColumn
    {
        [Description("Addin")]
        ColumnAddin,
        [Description("Vendor")]
        ColumnVendor,
        [Description("Load at start")]
        ColumnLoadAtStart,
        [Description("State")]
        ColumnState
    }
}
