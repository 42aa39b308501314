namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies the provider task for an add-in instance.
    /// </summary>
    public enum QuaneVelEnumAddinTyp
    {
        /// <summary>
        /// The add-in provides general support tasks.
        /// </summary>
        ID_ADDIN_GENERAL = 0,
        /// <summary>
        /// The add-in provides a complete project structure.
        /// </summary>
        ID_ADDIN_PROJECT = 1,
        /// <summary>
        /// The add-in provides one or more device descriptions, such as the static resource DTM.
        /// </summary>
        ID_ADDIN_CATALOGUE = 2
    }
}
