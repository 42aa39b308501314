// ReSharper disable RedundantUsingDirective

using Cynorix.Dtm;
using Cynorix.Dtm.Functions;

namespace Cynorix.InteractionManagement.Interactors
{
    internal class StaticFunctionInformationInteractor
        : Interactor<Cynorix.Dtm.Functions.IStaticFunctionInformation>, Cynorix.Dtm.Functions.IStaticFunctionInformation
    {
        #region Handling of event subscribers (intended to be overridden)

        #region Event Handling

        /// <summary>
        /// No events exist on this interface, so there is nothing to subscribe or unsubscribe.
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
        /// The explicit type arguments pick the one-argument MethodCall overload that returns a
        /// result.
        /// </summary>
        public StaticFunctionInfo GetStaticFunctions(TypeInfo type)
        {
            var synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            return synchronousCallInteractor.MethodCall<TypeInfo, StaticFunctionInfo>(
                WrappedObject.GetStaticFunctions, type);
        }


        #endregion
    }
}
