/*
 * Rates a container for life priority: 0.2 when it has an active child, otherwise Double.Epsilon,
 * the smallest positive double, so the result is never zero.
 */
using System;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    class HasActiveChildStrategy : ILifePriorityStrategy
    {
        const float HasActiveChildPriority = 0.2f;

        public double Calculate(IDtmLifeTime container)
        {
            if (false == container.HasActiveChild) { return Double.Epsilon; }

            return HasActiveChildPriority;
        }
    }
}
