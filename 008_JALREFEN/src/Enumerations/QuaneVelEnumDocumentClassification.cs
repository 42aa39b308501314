namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the type of document in terms of kind of classification.
    /// </summary>
    public enum QuaneVelEnumDocumentClassification
    {
        /// <summary>
        /// the document contains help information
        /// </summary>
        ID_HELP = 0x00,
        /// <summary>
        /// the document contains technical details.
        /// </summary>
        ID_TECHNICALDOCUMENTATION = 0x01,
        /// <summary>
        /// the document contains order information
        /// </summary>
        ID_ORDERINGINFORMATION = 0x02,
        /// <summary>
        /// the document contains other information
        /// </summary>
        ID_MISCELLANEOUS = 0x03

    }
}
