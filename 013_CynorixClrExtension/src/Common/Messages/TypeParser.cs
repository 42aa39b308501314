/*
 * Maps an assembly-qualified name to a Type. Drawing types, WPF message-box enums and Uri are
 * matched by full name alone, so differences in the assembly part are ignored. Any other name goes
 * to Type.GetType, then to a TypeProvider search of the assemblies already loaded, and null is
 * returned if both fail.
 */
using System;
using System.Drawing;
using System.Windows;

namespace Fdt.ClrExtension.Common.Messages
{
  public static class TypeParser
  {
    private const string bitmapType = "System.Drawing.Bitmap";
    private const string iconType = "System.Drawing.Icon";
    private const string sizeType = "System.Drawing.Size";
    private const string messageBoxButtonType = "System.Windows.MessageBoxButton";
    private const string messageBoxImageType = "System.Windows.MessageBoxImage";
    private const string messageBoxResultType = "System.Windows.MessageBoxResult";
    private const string uriType = "System.Uri";

    public static Type GetType(string assemblyQualifiedName)
    {
      string assemblyName = null;
      string fullName = GetTypeFullName(assemblyQualifiedName, out assemblyName);

      switch (fullName)
      {
        case bitmapType:
          return typeof(Bitmap);
        case iconType:
          return typeof(Icon);
        case sizeType:
          return typeof(System.Drawing.Size);
        case messageBoxButtonType:
        case messageBoxImageType:
        case messageBoxResultType:
          return GetMessageBoxType(fullName);
        case uriType:
          return typeof(Uri);
      }

      // Does not throw on failure and is case-sensitive; a null result falls through to the
      // loaded-assembly search.
      var type = Type.GetType(assemblyQualifiedName, false, false);
      if (type != null)
      {
        return type;
      }

      // Malformed generic names make this parse throw ArgumentException.
      var provider = TypeProvider.ParseAssemblyQualifiedName(assemblyQualifiedName);
      type = provider.CreateType();
      if (type != null)
      {
        return type;
      }
      
      return null;
    }

    /// <summary>
    /// The WPF message box types are taken apart, so the other types also parse where WPF is
    /// missing (Mono).
    /// </summary>
    private static Type GetMessageBoxType(string fullName)
    {
      switch (fullName)
      {
        case messageBoxButtonType:
          return typeof(MessageBoxButton);
        case messageBoxImageType:
          return typeof(MessageBoxImage);
        // Only the result enum reaches this branch, because the caller passes just these three
        // names.
        default:
          return typeof(MessageBoxResult);
      }
    }

    private static string GetTypeFullName(string assemblyQualifiedName, out string assemblyName)
    {
      // For "System.Drawing.Bitmap, System.Drawing, Version=..." the first hit is the comma,
      // giving the full name "System.Drawing.Bitmap". For "List`1[[System.Int32, mscorlib]],
      // mscorlib" the first hit is '[', so the search restarts from the last ']' to skip commas
      // inside the generic arguments.
      int separatorIndex = assemblyQualifiedName.IndexOfAny(new[] { ',', '[' });
      if (separatorIndex >= 0 && assemblyQualifiedName[separatorIndex] == '[')
      {
        int lastBracket = assemblyQualifiedName.LastIndexOf(']');
        separatorIndex = assemblyQualifiedName.IndexOf(',', lastBracket);
      }

      if (separatorIndex < 0)
      {
        assemblyName = null;
        return assemblyQualifiedName;
      }

      // Skips the comma and the following space, so a comma with no space after it loses the
      // assembly name's first character.
      assemblyName = assemblyQualifiedName.Substring(separatorIndex + 2, assemblyQualifiedName.Length - separatorIndex - 2);
      return assemblyQualifiedName.Substring(0, separatorIndex);
    }
  }
}
