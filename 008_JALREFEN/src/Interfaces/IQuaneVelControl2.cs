using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Adds window-position and UI-type information to a shown control.
    /// </summary>
    public interface IQuaneVelControl2: JALREFEN.Interfaces.IQuaneVelControl1
    {
        /// <summary>
        /// if true dtm modal dialogs saves/restores the last windows position
        /// </summary>
        bool RestoreModalWindowPosition { get; }

        JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType UiTyp { get; }

        String UiTypInfo { get; }
    }
}
