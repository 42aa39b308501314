/*
 * Plain data holder pairing a DTM id with an active flag.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    internal class ActiveStateChangedArguments
    {
        public string DtmId { get; set; }

        public bool IsActive { get; set; }
    }
}
