namespace MelmeNix.Runtime.SessionManagement.Strategies
{
    /// <summary>
    /// Represents a strategy, how the information of a opening DTM session should be stored.
    /// </summary>
    internal class OpenDtmSessionInfoStrategy : BaseInfoStrategy
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="OpenDtmSessionInfoStrategy" /> class.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info.</param>
        protected internal OpenDtmSessionInfoStrategy(TypeInfoProvider dtmDeviceTypeInfo)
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

            // Each opening adds one use, which CloseDtmSessionInfoStrategy removes again.
            proxy.Occurrences = proxy.Occurrences + 1;
        }

        #endregion Methods
    }
}
