#region Using Directives

using System;
using System.Collections.Generic;

#endregion

namespace MelmeNix.DtmRuntime.Fdt2 {
    /// <summary>
    ///   Internal class, creates and manages <see cref="IStaticFunctionProxy" /> instances.
    /// </summary>
    internal class StaticFunctionManager : BaseAspects, IStaticFunctionManager, IDisposable {
        /// <summary>
        ///   The static function collection.
        /// </summary>
        /// <remarks>
        ///   One static function instance can be init, execute and release, and again for more than once.
        /// </remarks>
        private readonly Dictionary<Guid, IStaticFunctionProxy> _staticFunctions;

        /// <summary>
        ///   The lock of static function collection.
        /// </summary>
        private readonly object _staticFunctionsLock;
        
        /// <summary>
        /// Initializes a new instance of the <see cref="StaticFunctionManager"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        public StaticFunctionManager(BaseAspects baseAspects) : base(baseAspects) {
            _staticFunctions = new Dictionary<Guid, IStaticFunctionProxy>();
            _staticFunctionsLock = new object();
        }

        /// <summary>
        ///   Closes all static functions.
        /// </summary>
        public void Dispose() {
            List<IStaticFunctionProxy> openedStaticFunctions;
            lock (_staticFunctionsLock) {
                // The proxies are copied under the lock and disposed outside it, because each
                // Dispose raises Disposed, and that handler removes entries from the dictionary
                // and takes the same lock.
                openedStaticFunctions = new List<IStaticFunctionProxy>(_staticFunctions.Values);
            }

            foreach (var staticFunction in openedStaticFunctions) {
                // A proxy that is still executing throws here, which stops the disposal of the
                // remaining proxies.
                staticFunction.Dispose();
            }
        }

        /// <summary>
        ///   Opens the specified static function.
        /// </summary>
        /// <param name="deviceType">The device type.</param>
        /// <returns>The proxy of the specified static function.</returns>
        /// <exception cref="ArgumentNullException">The device type is null.</exception>
        /// <exception cref="ArgumentException">The type of the specified device is NOT FDT2.</exception>
        public IStaticFunctionProxy OpenStaticFunction(TypeInfoProvider deviceType) {
            if (deviceType == null) {
                throw new ArgumentNullException("deviceType");
            }

            var fdt2DeviceType = deviceType as Fdt2TypeInfoProvider;
            if (fdt2DeviceType == null) {
                throw new ArgumentException("Only FDT2 device type supports static function.", "deviceType");
            }

            var staticFunctionInfo = fdt2DeviceType.StaticFunctionInfo;

            // Create an instance of the static function proxy
            IStaticFunctionProxy staticFunction = new StaticFunctionProxy(this, fdt2DeviceType, staticFunctionInfo);
            // The handler is attached before the proxy is registered, so a later Dispose always
            // removes it from the collection.
            staticFunction.Events.Disposed += HandleStaticFuntionProxyDisposed;

            lock (_staticFunctionsLock) {
                // The tag is a fresh Guid for each proxy, so adding it to the dictionary does not
                // hit a duplicate key.
                _staticFunctions.Add(staticFunction.StaticFunctionTag, staticFunction);
            }

            return staticFunction;
        }

        /// <summary>
        /// Handles the disposed event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        private void HandleStaticFuntionProxyDisposed(object sender) {
            var staticFunction = (IStaticFunctionProxy)sender;
            lock (_staticFunctionsLock) {
                _staticFunctions.Remove(staticFunction.StaticFunctionTag);
            }
        }
    }
}
