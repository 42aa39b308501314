/*
 * Strategy contract that computes a double score from an IDtmLifeTime.
 */
namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    internal interface ILifePriorityStrategy
    {
        double Calculate(IDtmLifeTime lifeTime);
    }
}
