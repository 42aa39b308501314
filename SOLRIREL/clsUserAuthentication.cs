/*
 * Answers every user query with fixed values: the administrator role, the user name that
 * Environment.UserName gives, and false for whether authentication is active. Id, Version and
 * ObjectTyp describe the object itself as a descriptor.
 */
using System;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;

namespace SOLRIREL
{
    /// <summary>
    /// Without a user management the frame runs for the logged-on user with all rights.
    /// </summary>
    public class clsUserAuthentication : IQuaneVelUserAuthenticationInt, IQuaneVelDescriptor
    {
        internal const string CUSERAUTHENTICATIONID = "{D2A6E8F1-4B3C-4C7E-8F15-A09B3D6E7C42}";

        public QuaneVelEnumUserRole UserRole { get { return QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR; } }

        public string UserName { get { return Environment.UserName; } }

        public bool UserAuthenticationActive { get { return false; } }

        public string Id { get { return CUSERAUTHENTICATIONID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWUA; } }
    }
}
