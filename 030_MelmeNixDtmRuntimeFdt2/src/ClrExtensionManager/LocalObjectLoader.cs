/*
 * Implements IObjectLoader in the current process by forwarding each proxy request to one
 * interaction manager. UI controls come from the UI function itself, and culture is applied to the
 * calling thread.
 */
using System;
using System.Threading;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal class LocalObjectLoader : IObjectLoader
    {
        private readonly IInteractionManager _dtmInteractionManager;

        public LocalObjectLoader(IInteractionManager dtmInteractionManager)
        {
            _dtmInteractionManager = dtmInteractionManager;
        }

        public IDtm CreateDtmProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _dtmInteractionManager.LoadDtm(dtmLoadingInfo);
        }

        public IDtmInfoBuilder CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _dtmInteractionManager.LoadDtmInfoBuilder(dtmLoadingInfo);
        }

        /// <summary>
        /// The UI methods are virtual so that LocalAppDomainObjectLoader can move them into another
        /// AppDomain; the other loads always stay here.
        /// </summary>
        public virtual IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _dtmInteractionManager.LoadDtmUiFunction(dtmLoadingInfo);
        }

        public IStaticFunction CreateStaticFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _dtmInteractionManager.LoadStaticFunction(dtmLoadingInfo);
        }

        public IStaticFunction2 CreateStaticFunction2Proxy(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            return _dtmInteractionManager.LoadStaticFunction2(dtmLoadingInfo);
        }

        /// <summary>
        /// Only functions implementing IDtmUiControlFunction can produce a control; any other
        /// function raises ArgumentException.
        /// </summary>
        public virtual object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            var uiFunc = dtmUiFunction as IDtmUiControlFunction;
            if (!(dtmUiFunction is IDtmUiControlFunction))
            {
                throw new ArgumentException("The provided function does not support creation of a UI Control.");
            }

            var control = uiFunc.CreateControl();
            return control;
        }

        /// <summary>
        /// Nothing to release here, because the control was created directly by the UI function.
        /// </summary>
        public virtual void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
        }

        /// <summary>
        /// Only the calling thread's UI culture changes; other threads keep theirs.
        /// </summary>
        public void ChangeCulture(System.Globalization.CultureInfo cultureInfo)
        {
            Thread.CurrentThread.CurrentUICulture = cultureInfo;
        }

        /// <summary>
        /// Disposes the interaction manager only when it implements IDisposable.
        /// </summary>
        public virtual void Dispose()
        {
            if (_dtmInteractionManager != null && _dtmInteractionManager is IDisposable)
            {
                (_dtmInteractionManager as IDisposable).Dispose();
            }
        }
    }
}
