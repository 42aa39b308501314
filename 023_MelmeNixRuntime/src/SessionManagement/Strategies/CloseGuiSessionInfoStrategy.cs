namespace MelmeNix.Runtime.SessionManagement.Strategies
{
    /// <summary>
    /// Represents a strategy, how the information of a closing DTM GUI session should be stored.
    /// </summary>
    internal class CloseGuiSessionInfoStrategy : BaseInfoStrategy
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="CloseGuiSessionInfoStrategy" /> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info.</param>
        protected internal CloseGuiSessionInfoStrategy(TypeInfoProvider dtmDeviceTypeInfo)
            : base(dtmDeviceTypeInfo)
        {
        }

        #endregion Constructor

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
            // The count never goes below zero, so an extra close of a user interface is ignored.
            if (uis == 0)
            {
                return;
            }

            proxy.OpenedUserInterfaces = uis - 1;
        }

        #endregion Methods
    }
}
