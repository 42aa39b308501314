namespace JALREFEN.Intern.Interfaces
{
    /// <summary>
    /// The user the kernel runs for and the role that gates the frame's menus.
    /// </summary>
    public interface IQuaneVelUserAuthenticationInt
    {
        JALREFEN.Enumerations.QuaneVelEnumUserRole UserRole { get; }

        string UserName { get; }

        bool UserAuthenticationActive { get; }
    }
}
