/*
 * Serializable exception type for the FDT3 runtime that adds no fields of its own. It offers the
 * usual constructors, and its serialization constructor and GetObjectData simply defer to
 * Exception.
 */
using System;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt3
{
    [Serializable]
    internal class Fdt3RuntimeException : Exception
    {
        public Fdt3RuntimeException()
        {
        }

        public Fdt3RuntimeException( string message )
            : base( message )
        {
        }

        public Fdt3RuntimeException( string message, Exception inner )
            : base( message, inner )
        {
        }
        
        protected Fdt3RuntimeException( SerializationInfo info, StreamingContext context )
            : base( info, context )
        {
        }

        public override void GetObjectData( SerializationInfo info, StreamingContext context )
        {
            base.GetObjectData( info, context );
        }
    }
}
