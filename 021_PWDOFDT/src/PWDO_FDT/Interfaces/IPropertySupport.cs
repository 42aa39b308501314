/*
 * Contract for objects that have an editable comment and a way to set a change flag.
 */
namespace PWDO_FDT.Interfaces
{
    internal interface IPropertySupport
    {
        void SetChangeFlag();

        string Comment { get;set; }
    }
}
