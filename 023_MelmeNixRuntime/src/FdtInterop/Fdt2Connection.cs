namespace MelmeNix.Runtime.FdtInterop
{
    using System;

    using Fdt.Communication;

    using Ralronex.Fdt100;

    /// <summary>
    /// The Fdt2Connection
    /// </summary>
    internal class Fdt2Connection
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt2Connection"/> class.
        /// </summary>
        /// <param name="communicationReference">The communication reference</param>
        /// <param name="abortCallback">The abort callback</param>
        /// <param name="protocolId">The protocol id</param>
        public Fdt2Connection(Guid communicationReference, AbortCallback abortCallback, Guid protocolId)
        {
            // The abort callback, protocol and communication reference are fixed at creation; only
            // DisconnectPending can change afterwards.
            this.AbortCallback = abortCallback;
            this.ProtocolId = protocolId;
            this.CommunicationReference = communicationReference;
            // A new connection starts with no disconnect pending.
            this.DisconnectPending = false;
        }

        /// <summary>
        /// Gets the abort callback.
        /// </summary>
        /// <value>
        /// The abort callback.
        /// </value>
        public AbortCallback AbortCallback { get; private set; }

        /// <summary>
        /// Gets the protocol id.
        /// </summary>
        /// <value>
        /// The protocol id.
        /// </value>
        public Guid ProtocolId { get; private set; }

        /// <summary>
        /// Gets the communication reference.
        /// </summary>
        /// <value>
        /// The communication reference.
        /// </value>
        public Guid CommunicationReference { get; private set; }

        /// <summary>
        /// Gets or sets a value indicating whether [disconnect pending]
        /// </summary>
        /// <value>
        /// <c>true</c> if [disconnect pending]; otherwise, <c>false</c>.
        /// </value>
        public bool DisconnectPending { get; set; }
    }
}
