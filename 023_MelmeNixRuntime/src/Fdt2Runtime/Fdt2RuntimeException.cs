#region Using Directives

using System;
using System.Runtime.Serialization;

#endregion

namespace MelmeNix.DtmRuntime.Fdt2 {
    /// <summary>
    ///   Fdt2 runtime exception, a wrapper of the Fdt2 exceptions.
    /// </summary>
    [Serializable]
    internal class Fdt2RuntimeException : Exception {
        /// <summary>
        ///   Initializes a new instance of the <see cref="Fdt2RuntimeException" /> class.
        /// </summary>
        public Fdt2RuntimeException() {
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref="Fdt2RuntimeException" /> class.
        /// </summary>
        /// <param name="message">The message.</param>
        public Fdt2RuntimeException(string message) : base(message) {
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref="Fdt2RuntimeException" /> class.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="innerException">The inner exception.</param>
        public Fdt2RuntimeException(string message, Exception innerException) : base(message, innerException) {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt2RuntimeException" /> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected Fdt2RuntimeException(SerializationInfo info, StreamingContext context) : base(info, context) {
        }

        /// <summary>
        /// When implemented in a derived class, sets the <see cref="T:System.Runtime.Serialization.SerializationInfo" />
        /// with information about the exception.
        /// </summary>
        /// <param name="info">A <see cref="T:System.Runtime.Serialization.SerializationInfo" /> that holds the serialized
        /// object data about the exception being thrown.</param>
        /// <param name="context">A <see cref="T:System.Runtime.Serialization.StreamingContext" />
        /// that contains contextual information about the source or destination.
        /// </param>
        /// <exception cref="T:System.ArgumentNullException">The <paramref name="info" />
        /// parameter is a null reference (Nothing in Visual Basic).
        /// </exception>
        /// <PermissionSet>
        ///   <IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=2.0.0.0,
        /// Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="SerializationFormatter" />
        /// </PermissionSet>
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            // This class adds no fields of its own, so the base serialization covers all of its
            // state. The override is kept so that the serialization contract stays explicit.
            base.GetObjectData(info, context);
        }
    }
}
