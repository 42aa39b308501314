namespace MelmeNix.Runtime.SessionManagement.Strategies
{
    /// <summary>
    /// Represents a strategy, how the information of a opening DTM GUI session should be stored.
    /// </summary>
    internal class OpenGuiSessionInfoStrategy : BaseInfoStrategy
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="OpenGuiSessionInfoStrategy" /> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info.</param>
        protected internal OpenGuiSessionInfoStrategy(TypeInfoProvider dtmDeviceTypeInfo)
            : base(dtmDeviceTypeInfo)
        {
        }

        #endregion Constructor

        #region Properties

        /// <summary>
        /// Gets a value indicating whether the current project should be persisted.
        /// </summary>
        /// <value><c>True</c> if the current project should be persisted, otherwise <c>false</c>.</value>
        public override bool SaveProject
        {
            // Opening a user interface is the one case that asks for the project to be saved.
            get { return true; }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Runs the specified strategy about the passed session DTM state holder.
        /// </summary>
        /// <param name="proxy">The existing session state holder.</param>
        public override void Run(ISessionDtmSubstitute proxy)
        {
            if (proxy == null)
            {
                return;
            }

            var uis = proxy.OpenedUserInterfaces;
            // No upper limit is checked; each open is matched by a close in
            // CloseGuiSessionInfoStrategy.
            proxy.OpenedUserInterfaces = uis + 1;
        }

        #endregion Methods
    }
}
