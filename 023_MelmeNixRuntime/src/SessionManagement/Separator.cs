/*
 * Splits a file name into directory, GUID prefix and name. For "C:\dir\abc.Proj.xml", Path is
 * "C:\dir\", Guid is "abc" and Name is "Proj". For "C:\dir\Proj.xml", Guid is empty and Name is
 * "Proj".
 */
using System;

namespace MelmeNix.Runtime.SessionManagement {
    internal sealed class Separator {
        public Separator(string filename) {
            int start = filename.LastIndexOf("\\", StringComparison.OrdinalIgnoreCase) + 1;
            Path = filename.Substring(0, start);

            int end = filename.LastIndexOf(".", StringComparison.OrdinalIgnoreCase);
            string name = filename.Substring(start, end - start);

            end = name.IndexOf(".", StringComparison.OrdinalIgnoreCase);
            Guid = end > 0 ? name.Substring(0, end) : string.Empty;

            Name = name.Substring(end + 1);
        }

        public string Name { get; private set; }
        public string Path { get; private set; }
        public string Guid { get; private set; }
    }
}
