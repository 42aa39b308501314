using System.Collections.Generic;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a read-only collection of the CustomIdentValue entities.
   /// This interface inherits <see cref="System.Collections.ICollection"/> and can be used, if it is necessary to iterate through this collection.
   /// </summary>
   public interface ICustomIdentAttributes : System.Collections.ICollection
   {
      /// <summary>
      /// Returns an array of custom identification attributes.
      /// </summary>
      CustomIdentValue[] CustomIdentValues { get; }

      /// <summary>
      /// Gets whether the custom attributes are present, or not.
      /// </summary>
      bool HasCustomAttributes { get; }

      /// <summary>
      /// Copies the <see cref="ICustomIdentAttributes"/> elements to an already existing one-dimensional array.
      /// </summary>
      /// <param name="array">The one-dimensional <see cref="CustomIdentValue"/> array that is the destination of the <see cref="ICustomIdentAttributes"/> elements.</param>
      /// <param name="index">Zero-based index in <see cref="CustomIdentValue"/> array, at which the copying begins.</param>
      void CopyTo(CustomIdentValue[] array, int index);
   }
}
