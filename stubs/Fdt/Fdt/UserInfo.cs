// Stand-in for the FDT 2 common components: the user of an FDT frame as DTMs see it.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UserInfo : FdtDatatype<UserInfo>
    {
        public enum UserLevel
        {
            observer,
            operator_,
            engineer,

            // FDT 3 names
            Beginner = observer,
            Experienced = operator_,
            Advanced = engineer,

            // FDT 2 names
            Operator = operator_,
            StartupEngineer = engineer,
            Maintenance
        }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public UserLevel Level { get; set; }

        [DataMember]
        public string UserId { get; set; }

        public UserInfo()
        {
        }

        public UserInfo(string name, UserLevel level, string userId)
        {
            Name = name;
            Level = level;
            UserId = userId;
        }
    }
}
