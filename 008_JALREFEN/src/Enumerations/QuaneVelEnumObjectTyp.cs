namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies the object type of a data manager managed object
    /// </summary>
    public enum QuaneVelEnumObjectTyp
    {
        /// <summary>
        /// Numbering is explicit and contiguous from 0 to 14. New members should take the next free
        /// number so existing values keep their meaning.
        /// </summary>
        ID_OTHERS = 0,
        ID_SOLRIREL = 1,
        ID_PWPO = 2,
        ID_PWDB = 3,
        ID_PWUA = 4,
        ID_PWADDIN = 5,
        ID_PWDO = 6,
        ID_PWPROJECTNODE = 7,
        ID_PWCATALOGUENODE = 8,
        ID_PWUSERINTERFACE = 9,
        ID_PWWINDOW = 10,
        ID_PLANTVIEWNODE = 11,
        ID_PERSISTENTDATA = 12,
        ID_UILAYOUT = 13,
        ID_MENUITEM = 14,
    }
}
