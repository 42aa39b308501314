namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible values of the <strong>wWindowtyp</strong> argument of the <see cref="QuaneVel.PACTCreateCtrlWindowSize(IQuaneVelCtrl ,IQuaneVelDescriptor , IQuaneVelProjectNode , string , QuaneVelEnumUserinterfaceType , string, int, int, QuaneVelEnumWindowTyp,string)"/> interface function.
    /// </summary>
    public enum QuaneVelEnumWindowTyp
    {
        /// <summary>
        /// The explorer is opened in MDI (multiple-document interface) mode.
        /// </summary>
        ID_WINDOW_MDI = 0,
        /// <summary>
        /// The explorer is opened in MODAL mode.
        /// </summary>
        ID_WINDOW_MODAL = 1,
        /// <summary>
        /// The explorer is opened in application mode.
        /// </summary>
        ID_WINDOW_APPLICATION = 2,
        /// <summary>
        /// The explorer is opened in progress mode.
        /// </summary>
        ID_WINDOW_PROGRESS = 3,
    };
}
