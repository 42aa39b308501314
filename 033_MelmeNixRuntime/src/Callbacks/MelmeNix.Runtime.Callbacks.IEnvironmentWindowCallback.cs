/*
 * One-method callback receiving close requests, with a flag marking forced ones.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentWindowCallback
    {
        void CloseRequest(bool forced);
    }
}
