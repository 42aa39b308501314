namespace JALREFEN.Enumerations
{
    ///<summary>
    /// The interface enumeration specifies the possible states of a <see cref="IQuaneVelProjectNode"/> managed by the application.
    ///</summary>
    public enum QuaneVelEnumProjectNodeState
    {
        /// <summary>
        /// The application has not loaded the project composed variables into the plan. Creation of new project structures is not
        /// admissible in that state.
        /// </summary>
        STATE_NOTLOADED = 0,

        /// <summary>
        /// A variable is not in any other defined state.
        /// </summary>
        STATE_UP = 1,

        /// <summary>
        /// The application has created a new project node.
        /// </summary>
        STATE_NEWCREATED = 2,

        /// <summary>
        /// The application has recreated an project node from persistent data.
        /// </summary>
        STATE_EXISTINGCREATED = 3,

        /// <summary>
        /// The user has activated an existing project node.
        /// </summary>
        STATE_NEWENABLED = 4,

        /// <summary>
        ///  The user connects the project node to the plant node in the Plant structure area beneath.
        /// </summary>
        STATE_RUNNING = 5,

        /// <summary>
        /// he user configures the project node in the Plant structure area beneath.
        /// </summary>
        STATE_CONFIGURED = 6,

        /// <summary>
        /// The user has selected (activated) the variable device and has requested a communication set.
        /// </summary>
        STATE_COMMUNICATIONSET = 7,

        /// <summary>
        /// The node is about to go online.
        /// </summary>
        STATE_GOINGONLINE = 8,

        /// <summary>
        /// The user action is transferred into the Plant structure area.
        /// The variable project node is online.
        /// </summary>
        STATE_ONLINE = 9,

        /// <summary>
        /// The node is about to go offline.
        /// </summary>
        STATE_GOINGOFFLINE = 10,

        /// <summary>
        /// The user requests a deletion of a device.
        /// </summary>
        STATE_DESTROYED = 11,

        /// <summary>
        /// A deleted project node structure (no longer referenced by the application) that is NOT returned by the query function #PACGetTopLevelProject but can only be found by the data manager interface.
        /// </summary>
        STATE_ZOMBIE = 12
    }
}
