/*
 * Creates FDT1 DTMs as COM objects directly in the current process from their ProgID, without a
 * surrogate, so the out wrapper is always null and Dispose and CleanupDtm do nothing.
 */
using Ralronex.Fdt100;
using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    internal class Fdt1SurrogateManagerSharedThread : BaseAspects, IFdt1SurrogateManager
    {
        public Fdt1SurrogateManagerSharedThread(BaseAspects baseAspects) : base(baseAspects)
        {
        }

        public void Dispose()
        {
        }

        public IDtm CreateDtm(string progId, System.Guid systemTag, out Fdt1SurrogateProcessWrapper processWrapper)
        {
            string msg = DTMContainerResources.DTMStateMachine040 + DTMContainerResources.BlankString + progId;
            this.LogEvent(LogEventTypeEnum.fdtInfo, msg);

            // Always null, since no surrogate process is used here.
            processWrapper = null;
            return (IDtm)NativeUtilities.CreateComObject(progId);
        }

        public void CleanupDtm(System.Guid systemTag)
        {
        }
    }
}
