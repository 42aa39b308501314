/*
 * Lifecycle stages of an asynchronous action, from created through running to finished.
 */
namespace QuaneVel.Classes.Data
{
    public enum enumAsyncActionState
    {
        Initialized,
        Active,
        Done
    }
}
