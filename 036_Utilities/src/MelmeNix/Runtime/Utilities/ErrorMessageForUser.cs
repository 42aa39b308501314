/*
 * Builds user-facing text with one line per message in the inner-exception chain, preceded by an
 * optional description and joined by the platform newline.
 */
using System;
using System.Collections.Generic;
using static System.Environment;

namespace MelmeNix.Runtime.Utilities
{
    public static class ErrorMessageForUser
    {
        public static string BuildFromExceptionChain(Exception exception, string description = null)
        {
            List<string> multiLineMessage = new List<string>();

            if (string.IsNullOrEmpty(description) == false)
                multiLineMessage.Add(description);

            while (exception != null)
            {
                string message = exception.Message;

                multiLineMessage.Add(message);

                exception = exception.InnerException;


                // When the next inner exception is this wrapper type and its own inner repeats the
                // message just added, both are skipped; for example, A, wrapper, A, B yields the
                // lines A and B.
                if (exception?.GetType().FullName == 
                    "TopologyEditorAccessWrapper.TaskCallException")
                {
                    if (exception?.InnerException?.Message == message)
                        exception = exception.InnerException?.InnerException;
                }
            }

            return string.Join(NewLine, multiLineMessage);
        }
    }
}
