/*
 * Three error-handling modes, numbered implicitly as 0, 1 and 2.
 */
namespace JALREFEN.Enumerations
{
	public enum QuaneVelEnumErrorMode
	{
		ID_VERBOSE,
		ID_THROW,
		ID_FORCE
	}
}
