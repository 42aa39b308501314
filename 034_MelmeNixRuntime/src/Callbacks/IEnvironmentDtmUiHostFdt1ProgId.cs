/*
 * Lets a DTM UI host add an ActiveX control by ProgId, returning an untyped object.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentDtmUiHostFdt1ProgId
    {
        object AddActiveXControl(string progId);
    }
}
