// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtEvents.
namespace Ralronex.Fdt100
{
    public interface IFdtEvents
    {
        void OnParameterChanged(string systemTag, string parameterPath);
        void OnChildParameterChanged(string childSystemTag);
        void OnLockDataSet(string systemTag, string userName);
        bool OnUnlockDataSet(string systemTag, string userName);
    }
}
