namespace MelmeNix.Runtime.SessionManagement.Strategies
{
    using System;

    /// <summary>
    /// Represents a strategy, how the information should be stored.
    /// </summary>
    internal abstract class BaseInfoStrategy : ISessionInfoStrategy
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseInfoStrategy"/> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The <see cref="TypeInfoProvider"/> of the refering DTM.</param>
        protected BaseInfoStrategy(TypeInfoProvider dtmDeviceTypeInfo)
        {
            if (dtmDeviceTypeInfo == null)
            {
                throw new ArgumentNullException("dtmDeviceTypeInfo");
            }
            // The type info is the dictionary key in Store, so it must never be null.
            this.DeviceTypeInfo = dtmDeviceTypeInfo;
        }

        #endregion Constructors

        #region Properties

        /// <summary>
        /// Gets the <see cref="TypeInfoProvider"/> information of the referring DTM.
        /// </summary>
        /// <value>The DTM's <see cref="TypeInfoProvider"/> information.</value>
        public TypeInfoProvider DeviceTypeInfo
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets a value indicating whether the current project should be persisted.
        /// </summary>
        /// <value><c>True</c> if the current project should be persisted, otherwise <c>false</c>.</value>
        public virtual bool SaveProject
        {
            // Only the open GUI strategy returns true; the others keep the default false.
            get { return false; }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Runs the specified strategy about the passed session DTM state holder.
        /// </summary>
        /// <param name="proxy">The existing session state holder.</param>
        public abstract void Run(ISessionDtmSubstitute proxy);

        #endregion Methods
    }
}
