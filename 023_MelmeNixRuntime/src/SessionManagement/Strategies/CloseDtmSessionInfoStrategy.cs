namespace MelmeNix.Runtime.SessionManagement.Strategies
{
    /// <summary>
    /// Represents a strategy, how the information of a closing DTM session should be stored.
    /// </summary>
    internal class CloseDtmSessionInfoStrategy : BaseInfoStrategy
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="CloseDtmSessionInfoStrategy" /> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info.</param>
        protected internal CloseDtmSessionInfoStrategy(TypeInfoProvider dtmDeviceTypeInfo)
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

            // An occurrence count of one means this close ends the last use, so the substitute is
            // disposed instead of being set to zero.
            var occurrences = proxy.Occurrences;
            if (occurrences == 1)
            {
                // the DTM is not used anymore, so get rid of it
                proxy.Dispose();
            }
            else
            {
                proxy.Occurrences = occurrences - 1;
            }
        }

        #endregion Methods
    }
}
