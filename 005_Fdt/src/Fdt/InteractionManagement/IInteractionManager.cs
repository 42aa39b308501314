#region Using Directives

using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

#endregion

namespace Fdt.InteractionManagement
{
    /// <summary>
    /// Loads the objects of FDT 2 DTMs by reflection and hands them out wrapped in interactors.
    /// </summary>
    public interface IInteractionManager
    {
        /// <summary>
        /// Initialize the InteractionManager instance.
        /// </summary>
        /// <param name="uiThread">Specifies the InteractionManager runs on user interface thread.</param>
        void Initialize(bool uiThread);

        IDtm LoadDtm(string dtmRootPath, DynamicClassReference dtmRef);

        IDtmInfoBuilder LoadDtmInfoBuilder(string dtmRootPath, DynamicClassReference dtmInfoRef);

        IDtmUiFunction LoadDtmUiFunction(string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo);

        IStaticFunction LoadStaticFunction(string dtmRootPath, DynamicClassReference staticFunctionRef);

        IDtm LoadDtm(DtmObjectLoadingInfo dtmLoadingInfo);

        IDtmInfoBuilder LoadDtmInfoBuilder(DtmObjectLoadingInfo dtmLoadingInfo);

        IDtmUiFunction LoadDtmUiFunction(DtmObjectLoadingInfo dtmLoadingInfo);

        IStaticFunction LoadStaticFunction(DtmObjectLoadingInfo dtmLoadingInfo);

        IStaticFunction2 LoadStaticFunction2(DtmObjectLoadingInfo dtmLoadingInfo);

        string ResolveRootPath(string dtmRootPath, AssemblyInfo assemblyInfo);

        string ResolveDtmUiFunctionRootPath(string dtmRootPath, AssemblyInfo assemblyInfo);
    }
}
