/*
 * Declares a strategy that scores a DTM lifetime with a double.
 */
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    interface ILifePriorityStrategy
    {
        double Calculate(IDtmLifeTime container);
    }
}
