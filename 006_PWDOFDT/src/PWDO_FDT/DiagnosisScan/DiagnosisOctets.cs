/*
 * Three enums name the single-bit flags of three diagnosis octets, one enum per octet, so several
 * conditions in one byte can be combined or tested with bitwise operators.
 */
namespace PWDO_FDT.DiagnosisScan
{
	public enum Octet1
	{
		DIA_HW_ELECTR		= 0x01,
		DIA_HW_MECH			= 0x02,
		DIA_TEMP_MOTOR		= 0x04,
		DIA_TEMP_ELECTR		= 0x08,
		DIA_MEM_CHKSUM		= 0x10,
		DIA_MEASUREMENT		= 0x20,
		DIA_NOT_INIT		= 0x40,		//= PA not ready,
		DIA_INIT_ERR		= 0x80,
	};
	public enum Octet2
	{
		DIA_ZERO_ERR			= 0x01,
		DIA_SUPPLY				= 0x02,
		DIA_CONF_INVAL			= 0x04,		//= parameter settings inconsistent, should be changed
		DIA_WARMSTART			= 0x08,
		DIA_COLDSTART			= 0x10,
		DIA_MAINTAINANCE		= 0x20,
		/// <summary>
		/// Bit 0x40 has no member, so that bit of the second octet stays unnamed.
		/// </summary>
		IDENT_NUMBER_VIOLATION	= 0x80,
	};
	public enum Octet3
	{
		DIA_MAINTENANCE_ALARM	= 0x01,
		DIA_MAINTENANCE_DEMANDED	= 0x02,
		DIA_FUNCTION_CHECK		= 0x04,
		DIA_INV_PRO_COND			= 0x08,
	};
}
