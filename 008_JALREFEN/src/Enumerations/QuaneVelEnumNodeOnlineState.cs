namespace JALREFEN.Enumerations
{
	/// <summary>
	/// Explicit values from 0 to 3; they are exclusive states and cannot be combined.
	/// </summary>
	public enum QuaneVelEnumNodeOnlineState
	{
		ID_OSTATE_UNKNOWN = 0x00,       //Unknown
		ID_OSTATE_NOCONNECTION = 0x01,  //Not connected
		ID_OSTATE_CONNECTEDOFFLINE = 0x02, //Connected, offline
		ID_OSTATE_CONNECTEDONLINE = 0x03 //Connected, online
	}
}
