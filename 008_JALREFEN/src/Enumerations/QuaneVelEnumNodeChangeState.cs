namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Values 0x00 to 0x05 are explicit, so they are sequential states rather than combinable
    /// flags.
    /// </summary>
    public enum QuaneVelEnumNodeChangeState
    {
	    ID_PSTATE_UNKNOWN = 0x00,               //Unknown        
	    ID_PSTATE_DEFAULTVALUE = 0x01,          //Default value
	    ID_PSTATE_PERSISTENTMODIFIED = 0x02,    //Modified (persistent)
	    ID_PSTATE_TRANSIENTMODIFIED = 0x03,     //Modified (transient)
	    ID_PSTATE_PERSISTENTLOADED = 0x04,      //Loaded from persistent data (state)
	    ID_PSTATE_TRANSIENTLOADED = 0x05,       //Loaded from transient data (state)
    }
}
