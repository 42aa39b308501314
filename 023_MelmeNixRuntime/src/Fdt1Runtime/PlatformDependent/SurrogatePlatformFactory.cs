using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Utilities;
using System;

namespace MelmeNix.Runtime.Fdt1Runtime.PlatformDependent
{
    /// <summary>
    /// Factory for creating COM related objects under remote DTM mode.
    /// </summary>
    internal class SurrogateComFactory : BaseAspects, IComFactory
    {
        #region Fields

        /// <summary>
        /// The wrapper of Fdt1Surrogate instance.
        /// </summary>
        private Fdt1SurrogateProcessWrapper _surrogate;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the SurrogateComFactory class.
        /// </summary>
        /// <param name="baseAspects">BaseAspects to be passed in.</param>
        public SurrogateComFactory(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // The surrogate process wrapper is created as soon as this factory is constructed, not
            // on first CreateInstance.
            var surrogateFactory = IocContainer.Resolve<IFdt1SurrogateFactory>();
            this._surrogate = surrogateFactory.CreateFdt1Surrogate();
        }

        #endregion

        #region IComFactory Members

        /// <summary>
        /// Releases allocated resources.
        /// </summary>
        public void Dispose()
        {
            if (_surrogate != null)
            {
                // FinalReleaseComObject drops all runtime-callable-wrapper references to the
                // controller at once; after this, objects obtained from it through this wrapper
                // must not be used.
                ComObjectHelper.FinalReleaseComObject(this._surrogate.SurrogateController);
                // Clearing the field makes a repeated Dispose a no-op; CreateInstance after
                // Dispose throws a NullReferenceException.
                this._surrogate = null;
            }
        }

        /// <summary>
        /// Creates CLR version independent COM object which is identified by the specified Proge Id.
        /// </summary>
        /// <param name="progId">The Proge Id of a COM object.</param>
        /// <returns>A reference to the created COM object.</returns>
        /// <exception cref="ArgumentException">
        /// The ProgId is empty string.
        /// </exception>
        /// <exception cref="ArgumentNullException">
        /// The ProgId is null.
        /// </exception>
        public object CreateInstance(string progId)
        {
            if (string.IsNullOrEmpty(progId))
            {
                if (progId == null)
                {
                    throw new ArgumentNullException("progId");
                }

                throw new ArgumentException("The ProgId should not be empty string.", "progId");
            }

            // The object is created by the surrogate controller, so it lives in the surrogate
            // process and calls on it cross the process boundary.
            object o = this._surrogate.SurrogateController.CreateInstance(progId);
            return o;
        }

        #endregion
    }

    /// <summary>
    /// This class provide a way to manage the remote action based on Fdt1Surrogate.exe in DTM side.
    /// </summary>
    internal class PlatformFactoryRemote : BaseAspects, IPlatformFactory, IDisposable
    {
        /// <summary>
        /// The instance of Factory for creating COM related objects.
        /// </summary>
        private SurrogateComFactory _comFactory;

        /// <summary>
        /// Initializes a new instance of the PlatformFactoryRemote class.
        /// </summary> 
        /// <param name="baseAspects">BaseAspects to be passed in.</param>
        public PlatformFactoryRemote(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        #region IPlatformFactory Members

        /// <summary>
        /// Gets the instance of IComFactory.
        /// </summary>
        public IComFactory ComFactory
        {
            get
            {
                // The factory and its surrogate are created lazily on first access and then reused
                // until Dispose.
                return this._comFactory ?? (this._comFactory = new SurrogateComFactory(this));
            }
        }

        /// <summary>
        /// Releases allocated resources.
        /// </summary>
        public void Dispose()
        {
            if (this._comFactory != null)
            {
                // After Dispose the field is null, so the next ComFactory access starts a new
                // surrogate.
                this._comFactory.Dispose();
                this._comFactory = null;
            }
        }

        #endregion
    }

    /// <summary>
    /// Local factory for creating COM related objects under local DTM mode.
    /// </summary>
    internal class LocalComFactory : IComFactory
    {
        /// <summary>
        /// Creates CLR version independent COM object which is identified by the specified Proge Id.
        /// </summary>
        /// <param name="progId">The Proge Id of a COM object.</param>
        /// <returns>A reference to the created COM object.</returns>
        /// <exception cref="System.ArgumentException">
        /// The ProgId is empty string.
        /// </exception>
        /// <exception cref="System.ArgumentNullException">
        /// The ProgId is null.
        /// </exception>
        /// <exception cref="System.Runtime.InteropServices.COMException">
        /// Create COM object failed.
        /// </exception>
        public object CreateInstance(string progId)
        {
            if (string.IsNullOrEmpty(progId))
            {
                if (progId == null)
                {
                    throw new ArgumentNullException("progId");
                }

                throw new ArgumentException("The ProgId should not be empty string.", "progId");
            }

            // GetTypeFromProgID returns null rather than throwing for an unregistered ProgId,
            // which is why null is checked and turned into a COMException.
            var type = Type.GetTypeFromProgID(progId);
            if (type == null)
            {
                string errorMessage = string.Format("Create COM object failed. The specified ProgId {0} is not registered.", progId);
                throw new System.Runtime.InteropServices.COMException(errorMessage);
            }

            // The object is created in the calling process using the current thread's COM
            // apartment.
            var o = Activator.CreateInstance(type);
            return o;
        }
    }

    /// <summary>
    /// This class provide a way to manage the local action in same process of DTM.
    /// </summary>
    internal class PlatformFactoryLocal : IPlatformFactory, IDisposable
    {
        #region IPlatformFactory Members

        /// <summary>
        /// Gets the instance of IComFactory.
        /// </summary>
        public IComFactory ComFactory
        {
            // A new, stateless factory is returned on every access, so Dispose has nothing to
            // release.
            get { return new LocalComFactory(); }
        }

        /// <summary>
        /// Releases allocated resources.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }
}
