/*
 * Creates DTM objects inside the current process by passing each request straight to a single
 * interaction manager. Controls are built only for UI functions that implement
 * IDtmUiControlFunction, closing a control does nothing here, and changing the culture changes
 * only the calling thread. The three UI members and Dispose are virtual so a subclass can send UI
 * work elsewhere.
 */
using System;
using System.Globalization;
using System.Threading;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    internal class LocalObjectLoader : IObjectLoader, IDisposable
    {
        private readonly IInteractionManager _localInteractionManager;

        public LocalObjectLoader(IInteractionManager localInteractionManager)
        {
            _localInteractionManager = localInteractionManager;
        }

        public IDtm CreateDtmProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return _localInteractionManager.LoadDtm(objectLoadingInfo);
        }

        public IDtmInfoBuilder CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return _localInteractionManager.LoadDtmInfoBuilder(objectLoadingInfo);
        }

        public virtual IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return _localInteractionManager.LoadDtmUiFunction(objectLoadingInfo);
        }

        public IStaticFunction CreateStaticFunctionProxy(DtmObjectLoadingInfo objectLoadingInfo)
        {
            return _localInteractionManager.LoadStaticFunction(objectLoadingInfo);
        }

        public virtual object CreateDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
            // Any UI function without IDtmUiControlFunction is rejected with ArgumentException
            // rather than returning a null control.
            var uiControlFunction = dtmUiFunction as IDtmUiControlFunction;
            if (null == uiControlFunction)
            {
                throw new ArgumentException("The target DTM UI Function should implements the interface IDtmUiControlFunction.");
            }

            return uiControlFunction.CreateControl();
        }

        public virtual void CloseDtmUiFunctionControl(IDtmUiFunction dtmUiFunction)
        {
        }

        public void ChangeCulture(CultureInfo culture)
        {
            // Affects only the thread that calls this method, not other threads the interaction
            // manager may use.
            Thread.CurrentThread.CurrentUICulture = culture;
        }

        public virtual void Dispose()
        {
            // The loader disposes the interaction manager it was given when that manager is
            // IDisposable, so the caller should not dispose it separately.
            if (null != _localInteractionManager && _localInteractionManager is IDisposable)
                ((IDisposable)_localInteractionManager).Dispose();
        }
    }
}
