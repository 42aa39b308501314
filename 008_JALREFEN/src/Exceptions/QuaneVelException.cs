/*
 * Defines the library's exception family: one base type and six subclasses that differ only by
 * type, each forwarding message, inner exception and serialization data to its parent. Because all
 * derive from QuaneVelException, one catch of the base handles every case, and a catch for a
 * subclass must come before it or the compiler rejects it as unreachable.
 */
using System;
using System.Runtime.Serialization;

namespace JALREFEN.Exceptions
{
    [Serializable]
    public class QuaneVelException : Exception
    {
        public QuaneVelException() 
        { 
        }
        public QuaneVelException(string message) : base(message) 
        { 
        }
        public QuaneVelException(string message, Exception inner) : base(message, inner) 
        {
        }
        /// <summary>
        /// Used by the runtime's serialization to rebuild the exception; subclasses chain to it
        /// with their own protected constructors.
        /// </summary>
        protected QuaneVelException(
            SerializationInfo info,
            StreamingContext context) : base(info, context) 
        {
        }
    }

    public class QuaneVelExceptionInternalError : QuaneVelException
    {
        public QuaneVelExceptionInternalError() { }

        public QuaneVelExceptionInternalError(string message) : base(message) { }

        public QuaneVelExceptionInternalError(string message, Exception inner) : base(message, inner) { }

        protected QuaneVelExceptionInternalError(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }
    /// <summary>
    /// Has no parameterless constructor, so a message must always be given.
    /// </summary>
    [Serializable]
    public class QuaneVelExceptionUserMessage : QuaneVelException
    {
        public QuaneVelExceptionUserMessage(string message) : base(message) { }
        public QuaneVelExceptionUserMessage(string message, Exception inner) : base(message, inner) { }
        protected QuaneVelExceptionUserMessage(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }

    /// <summary>
    /// ActionCancelled, UserCancel and ValidCancel are separate types, so a handler can react to
    /// each of them on its own by catch clause.
    /// </summary>
    [Serializable]
    public class QuaneVelExceptionActionCancelled : QuaneVelException
    {
        public QuaneVelExceptionActionCancelled() { }
        public QuaneVelExceptionActionCancelled(string message) : base(message) { }
        public QuaneVelExceptionActionCancelled(string message, Exception inner) : base(message, inner) { }
        protected QuaneVelExceptionActionCancelled(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class QuaneVelExceptionUserCancel : QuaneVelException
    {
        public QuaneVelExceptionUserCancel() { }
        public QuaneVelExceptionUserCancel(string message) : base(message) { }
        public QuaneVelExceptionUserCancel(string message, Exception inner) : base(message, inner) { }
        protected QuaneVelExceptionUserCancel(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class QuaneVelExceptionValidCancel : QuaneVelException
    {
        public QuaneVelExceptionValidCancel() { }
        public QuaneVelExceptionValidCancel(string message) : base(message) { }
        public QuaneVelExceptionValidCancel(string message, Exception inner) : base(message, inner) { }
        protected QuaneVelExceptionValidCancel(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }

    /// <summary>
    /// Like the cancel types it adds no members; only its type distinguishes it.
    /// </summary>
    [Serializable]
    public class QuaneVelExceptionFunctionAlreadyRunning : QuaneVelException
    {
        public QuaneVelExceptionFunctionAlreadyRunning() { }
        public QuaneVelExceptionFunctionAlreadyRunning(string message) : base(message) { }
        public QuaneVelExceptionFunctionAlreadyRunning(string message, Exception inner) : base(message, inner) { }
        protected QuaneVelExceptionFunctionAlreadyRunning(
          SerializationInfo info,
          StreamingContext context) : base(info, context) { }
    }
}
