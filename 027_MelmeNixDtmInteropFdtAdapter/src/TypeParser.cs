/*
 * Resolves an assembly-qualified type name to a Type. It first checks the type-name part against a
 * few fixed framework types, then tries Type.GetType, and finally falls back to parsing with
 * TypeProvider and resolving through its assembly caches. It returns null when every step fails.
 */
using System;
using System.Drawing;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public static class TypeParser
    {
        public static Type GetType(string assemblyQualifiedName)
        {
            string assemblyName;
            // The assembly name is split off but not used afterwards.
            var typeName = SplitTypeName(assemblyQualifiedName, out assemblyName);
            if (typeName != null)
            {
                // A type-name part matching one of these fixed names maps straight to the
                // framework type, without resolving any assembly.
                if (typeName == "")
                    return typeof(Bitmap);
                if (typeName == "")
                    return typeof(Icon);
                if (typeName == "")
                    return typeof(Size);
                if (typeName == "")
                    return typeof(System.Windows.MessageBoxButton);
                if (typeName == "")
                    return typeof(System.Windows.MessageBoxImage);
                if (typeName == "")
                    return typeof(System.Windows.MessageBoxResult);
                if (typeName == "")
                    return typeof(Uri);
            }

            // No exception is thrown when the type is missing, and the name is matched
            // case-sensitively.
            var type = System.Type.GetType(assemblyQualifiedName, false, false);
            if (type != null)
                return type;

            // TypeProvider can throw ArgumentException for a malformed generic specification.
            type = TypeProvider.ParseAssemblyQualifiedName(assemblyQualifiedName).CreateType();
            if (type != null)
                return type;

            return null;
        }

        private static string SplitTypeName(string assemblyQualifiedName, out string assemblyName)
        {
            // The name is split at the first ',' or '['. When '[' comes first, the split point
            // becomes the first comma after the last ']', so the generic arguments stay in the
            // type name. For example, "List`1[[X, A]], Lib" gives the type name "List`1[[X, A]]".
            int separatorIndex = assemblyQualifiedName.IndexOfAny(new[] { ',', '[' });
            if (separatorIndex >= 0 && assemblyQualifiedName[separatorIndex] == '[')
            {
                int lastTypeParameterPos = assemblyQualifiedName.LastIndexOf(']');
                separatorIndex = assemblyQualifiedName.IndexOf(',', lastTypeParameterPos);
            }

            // Without a separator, the whole input is the type name and there is no assembly name.
            if (separatorIndex < 0)
            {
                assemblyName = null;
                return assemblyQualifiedName;
            }

            // The offset of 2 skips the comma and one following space. For example, "Ns.T, Asm"
            // splits at index 4 into "Ns.T" and "Asm".
            assemblyName = assemblyQualifiedName.Substring(separatorIndex + 2, assemblyQualifiedName.Length - separatorIndex - 2);
            return assemblyQualifiedName.Substring(0, separatorIndex);
        }
    }

}
