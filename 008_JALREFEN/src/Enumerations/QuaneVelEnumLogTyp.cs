namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible values of the <strong>wLogtyp</strong> argument of the <see cref="QuaneVel.PACTWriteLog(string,string, QuaneVelEnumLogTyp)"/> interface function.
    /// </summary>
    public enum QuaneVelEnumLogTyp
    {

        /// <summary>
        /// The log message is a tracing message.
        /// </summary>
        ID_LOG_TRACE = 0,
        /// <summary>
        /// The log message is a communication message.
        /// </summary>
        ID_LOG_COM = 1,
        /// <summary>
        /// The log message is a debugging message.
        /// </summary>
        ID_LOG_DEBUG = 2,
        /// <summary>
        /// The log message is a warning message.
        /// </summary>
        ID_LOG_WARNING = 3,
        /// <summary>
        /// The log message is an error message.
        /// </summary>
        ID_LOG_ERROR = 4
    };

}
