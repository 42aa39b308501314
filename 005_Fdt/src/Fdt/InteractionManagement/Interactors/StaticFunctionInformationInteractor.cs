// ReSharper disable RedundantUsingDirective

using Fdt.Dtm;
using Fdt.Dtm.Functions;

namespace Fdt.InteractionManagement.Interactors
{
    internal class StaticFunctionInformationInteractor
        : Interactor<Fdt.Dtm.Functions.IStaticFunctionInformation>, Fdt.Dtm.Functions.IStaticFunctionInformation
    {
        #region Handling of event subscribers (intended to be overridden)

        #region Event Handling

        /// <summary>
        /// Empty overrides: nothing is subscribed on the wrapped object.
        /// </summary>
        protected override void AddEventHandlers()
        {

        }

        protected override void RemoveEventHandlers()
        {

        }

        #endregion

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets the static functions for a type from the wrapped object through a new synchronous
        /// call interactor.
        /// </summary>
        public StaticFunctionInfo GetStaticFunctions(TypeInfo type)
        {
            var synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            // The explicit type arguments select the MethodCall form that takes one TypeInfo and
            // returns a StaticFunctionInfo.
            return synchronousCallInteractor.MethodCall<TypeInfo, StaticFunctionInfo>(
                WrappedObject.GetStaticFunctions, type);
        }


        #endregion
    }
}
