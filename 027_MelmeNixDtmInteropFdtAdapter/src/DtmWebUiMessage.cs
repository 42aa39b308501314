/*
 * Holds a message's payload object and its type name. Code outside this assembly can read the
 * payload but cannot set it.
 */
namespace MelmeNix.DtmInterop.FdtAdapter
{
    internal class DtmWebUiMessage
    {
        object _messageData = null;

        string _messageType;

        public DtmWebUiMessage()
        {

        }
        /// <summary>
        /// The setter is internal, so only this assembly can assign the payload.
        /// </summary>
        public object messageData { get => _messageData; internal set => _messageData = value; }

        public string messageType { get => _messageType; set => _messageType = value; }
    }
}
