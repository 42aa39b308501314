using System.Collections;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents the collection of the custom attributes, provided by a DTM.
   /// This interface inherits <see cref="IEnumerable"/> and can be used, if it is necessary to iterate through this collection.
   /// </summary>
   public interface ICustomAttributes : IEnumerable
   {
      /// <summary>
      /// Gets <see cref="ICustomAttributeEvents"/> events.
      /// </summary>
      ICustomAttributeEvents Events { get; }

      /// <summary>
      /// Retrieves attribute value by a name.
      /// </summary>
      /// <param name="name">Name of the attribute.</param>
      /// <returns>Attribute value.</returns>
      string this[string name] { get; set; }

      /// <summary>
      /// Retrieves attribute value by an index.
      /// </summary>
      /// <param name="index">Index of the attribute in the collection.</param>
      /// <returns>Attribute value.</returns>
      string this[int index] { get; set; }

      /// <summary>
      /// Add new CustomAttribute to container.
      /// </summary>
      /// <param name="name">Attribute name.</param>
      /// <param name="attributeValue">Attribute value.</param>
      /// <param name="persist">Flag that specifies whether the attribute value has to be persisted. If false, the attribute value is valid till the end of session.</param>
      void Add(string name, string attributeValue, bool persist);

      /// <summary>
      /// Remove CustomAttribute from container.
      /// </summary>
      /// <param name="name">Attribute name.</param>
      void Remove(string name);

      /// <summary>
      /// Counts the number of attributes contained in the collection.
      /// </summary>
      /// <returns>Number of attributes.</returns>
      int Count();

      /// <summary>
      /// Checks the existence of an attribute in the collection.
      /// </summary>
      /// <param name="name">Name of the attribute.</param>
      /// <returns><c>True</c> if the attribute exists.</returns>
      bool Exists(string name);
   }

}
