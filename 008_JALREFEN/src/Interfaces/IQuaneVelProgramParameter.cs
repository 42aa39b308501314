using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// program parameters like /a or whatever
    /// 
    /// used by plugins to access application and document level extra arguments
    /// </summary>
    public interface IQuaneVelProgramParameter
    {
        #region Interface

        /// <summary>
        /// Current parameters as an XML string, as passed to BeginSetParameter.
        /// </summary>
        string Parameter { get; }

        System.IAsyncResult BeginSetParameter(string invokeid, string xmlstream, AsyncCallback callback, object state);

        bool EndSetParameter(System.IAsyncResult asyncResult);

        /// <summary>
        /// Handlers can reject a new parameter set before it is applied.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventProgramParameterValidArgs> SetParameterValidEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProgramParameterArgs> SetParameterEvent;
        #endregion
    }
}
