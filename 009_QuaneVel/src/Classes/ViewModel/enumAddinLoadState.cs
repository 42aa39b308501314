/*
 * Load states of an addin, each with its display text in a Description attribute, including
 * protected variants.
 */
using System.ComponentModel;

namespace QuaneVel.Classes.ViewModel
{
    public enum enumAddinLoadState
    {
        [Description("loaded")]
        Loaded,
        [Description("loaded / protected")]
        LoadedProtected,
        [Description("not loaded")]
        NotLoaded,
        [Description("not loaded / protected")]
        NotLoadedProtected
    }
}
