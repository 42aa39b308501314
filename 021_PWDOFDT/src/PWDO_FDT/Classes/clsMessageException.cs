namespace PWDO_FDT.Classes
{
    using System;

    /// <summary>
    /// A failure that the add-in reports with one of its own messages.
    /// </summary>
    internal class clsMessageException : Exception
    {
        internal clsMessageException(enumMessage message, Exception inner)
            : base(clsPWDOFDT.GetMessageText(message, inner == null ? "" : inner.Message), inner)
        {
            AddinMessage = message;
        }

        internal clsMessageException(enumMessage message, string detail)
            : base(clsPWDOFDT.GetMessageText(message, detail))
        {
            AddinMessage = message;
        }

        internal enumMessage AddinMessage { get; private set; }
    }
}
