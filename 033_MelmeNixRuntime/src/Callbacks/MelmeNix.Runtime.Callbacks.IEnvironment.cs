/*
 * Groups the database adapter, GUI services and multi-user environment behind one object.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironment
    {
        IDBAdapter2 Database { get; }

        IEnvironmentGui EnvironmentGui { get; }

        IMultiUserEnvironment MultiUserEnvironment { get; }

    }
}
