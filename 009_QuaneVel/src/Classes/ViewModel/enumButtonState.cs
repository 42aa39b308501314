/*
 * The three display states a button can take: disabled, enabled or active.
 */
using QuaneVel.Classes.ViewModel;

namespace QuaneVel.Classes.ViewModel
{
    public enum enumButtonState
    {
        Disabled,
        Enabled,
        Active
    }
}
