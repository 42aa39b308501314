/*
 * Holds an FDT specification version as four integers and builds it from integers, a
 * System.Version, a dotted string or a DTM information XML document. The string path goes through
 * ParseVersion into a Version and then into the Version constructor. The XML path reads the
 * attributes of the first FDTVersion element. Equality compares all four fields. The ordering
 * operators convert both sides with ConvertToNetVersion and compare those Version objects.
 */
using System;
using System.Globalization;
using System.Xml;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Version of the FDT specification a DTM supports (major.minor.release.build).
    /// </summary>
    [Serializable]
    public sealed class FDTVersion : IEquatable<FDTVersion>
    {
        /// <summary>
        /// Shared instances; == and Equals compare by value, so a parsed "1.2" equals FdtVersion12.
        /// </summary>
        public static readonly FDTVersion FdtVersion12 = new FDTVersion(1, 2, 0, 0);
        public static readonly FDTVersion FdtVersion121 = new FDTVersion(1, 2, 1, 0);
        public static readonly FDTVersion FdtVersion2 = new FDTVersion(2, 0, 0, 0);
        public static readonly FDTVersion FdtVersion21 = new FDTVersion(2, 1, 0, 0);

        private readonly int major;
        private readonly int minor;
        private readonly int release;
        private readonly int build;

        public FDTVersion(int major, int minor, int release, int build)
        {
            this.major = major;
            this.minor = minor;
            this.release = release;
            this.build = build;
        }

        /// <summary>
        /// Version leaves unset Build and Revision at -1; Math.Max turns them into 0, so new
        /// Version("2.1") gives 2.1.0.0.
        /// </summary>
        public FDTVersion(Version version)
            : this(version.Major, version.Minor, Math.Max(version.Build, 0), Math.Max(version.Revision, 0))
        {
        }

        /// <summary>Reads a version string such as "1.2.1" or "2.0.0.0".</summary>
        public FDTVersion(string version)
            : this(ParseVersion(version))
        {
        }

        /// <summary>
        /// Reads the FDTVersion element (attributes major, minor, release, build) of a DTM information XML document.
        /// </summary>
        public FDTVersion(string dtmInformationXml, Fdt.Dtm.DtmCategory dtmCategory)
        {
            var document = new XmlDocument();
            document.LoadXml(dtmInformationXml);
            XmlElement element = null;
            // Matches on local name only, so the element is found under any namespace prefix;
            // elements come in document order, so the first match wins.
            foreach (XmlElement candidate in document.GetElementsByTagName("*"))
            {
                if (candidate.LocalName == "FDTVersion")
                {
                    element = candidate;
                    break;
                }
            }

            // Release and build keep their default 0, so the result equals FdtVersion12.
            if (element == null)
            {
                // DTM information without a version element is FDT 1.2.
                major = FdtVersion12.major;
                minor = FdtVersion12.minor;
                return;
            }

            // A missing or empty attribute reads as 0; a non-numeric one makes int.Parse throw
            // FormatException.
            major = ReadAttribute(element, "major");
            minor = ReadAttribute(element, "minor");
            release = ReadAttribute(element, "release");
            build = ReadAttribute(element, "build");
        }

        public int Major { get { return major; } }

        public int Minor { get { return minor; } }

        public int Release { get { return release; } }

        public int Build { get { return build; } }

        /// <summary>True for FDT 2.x.</summary>
        public bool IsFdt2X { get { return major == 2; } }

        /// <summary>(FDT 3 runtime) An FDT 3 version.</summary>
        public bool IsFdt3X { get { return major == 3; } }

        /// <summary>(FDT 3 runtime) The version as a .NET version.</summary>
        public Version ConvertToNetVersion()
        {
            return new Version(major, minor, release, build);
        }

        /// <summary>True for FDT 1.2.x.</summary>
        public bool IsFdt12X { get { return major == 1 && minor == 2; } }

        public static FDTVersion Parse(string version)
        {
            return new FDTVersion(version);
        }

        /// <summary>
        /// Two nulls are equal through ReferenceEquals; a null on one side only gives false.
        /// </summary>
        public static bool operator ==(FDTVersion left, FDTVersion right)
        {
            if (ReferenceEquals(left, right))
            {
                return true;
            }

            if (ReferenceEquals(left, null) || ReferenceEquals(right, null))
            {
                return false;
            }

            return left.Equals(right);
        }

        /// <summary>
        /// Neither operand may be null, and every component must be non-negative, because the
        /// Version constructor rejects negative values with ArgumentOutOfRangeException.
        /// </summary>
        public static bool operator <(FDTVersion left, FDTVersion right)
        {
            return left.ConvertToNetVersion() < right.ConvertToNetVersion();
        }

        public static bool operator >(FDTVersion left, FDTVersion right)
        {
            return left.ConvertToNetVersion() > right.ConvertToNetVersion();
        }

        public static bool operator <=(FDTVersion left, FDTVersion right)
        {
            return left.ConvertToNetVersion() <= right.ConvertToNetVersion();
        }

        public static bool operator >=(FDTVersion left, FDTVersion right)
        {
            return left.ConvertToNetVersion() >= right.ConvertToNetVersion();
        }

        public static bool operator !=(FDTVersion left, FDTVersion right)
        {
            return !(left == right);
        }

        public bool Equals(FDTVersion other)
        {
            return !ReferenceEquals(other, null) && major == other.major && minor == other.minor && release == other.release && build == other.build;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as FDTVersion);
        }

        public override int GetHashCode()
        {
            // Each field is shifted toward its own byte before the XOR, and equal versions always
            // hash alike, as Equals requires.
            return (major << 24) ^ (minor << 16) ^ (release << 8) ^ build;
        }

        public override string ToString()
        {
            return string.Format(CultureInfo.InvariantCulture, "{0}.{1}.{2}.{3}", major, minor, release, build);
        }

        private static Version ParseVersion(string version)
        {
            if (version == null)
            {
                throw new ArgumentNullException("version");
            }

            string[] parts = version.Trim().Split('.');
            var numbers = new int[4];
            for (int i = 0; i < parts.Length && i < 4; i++)
            {
                numbers[i] = int.Parse(parts[i], CultureInfo.InvariantCulture);
            }

            return new Version(numbers[0], numbers[1], numbers[2], numbers[3]);
        }

        private static int ReadAttribute(XmlElement element, string name)
        {
            string value = element.GetAttribute(name);
            return string.IsNullOrEmpty(value) ? 0 : int.Parse(value, CultureInfo.InvariantCulture);
        }
    }
}
