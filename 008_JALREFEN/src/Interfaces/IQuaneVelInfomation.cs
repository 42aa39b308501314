using System;
using System.Drawing;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// used for information about kernel or addins
    /// </summary>
    public interface IQuaneVelInfomation
    {
        /// <summary>
        /// Display information about the kernel or an add-in.
        /// </summary>
        String Name { get;}

        String Description { get; }

        Icon Icon { get; }

        String Company { get; }

        Icon CompanyIcon { get; }
    }
}
