/*
 * Converts objects between the two type sets by a JSON round trip. The source is serialized with
 * type names embedded, the names are rewritten with a regex pair chosen by the source's assembly,
 * and the text is deserialized as the destination type. Plain value conversion skips type names
 * altogether.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using MelmeNix.DtmInterop.FdtAdapter.Converter;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public static partial class DataMapper
    {
        private static readonly Regex ForwardAssemblyRegex = new Regex("", RegexOptions.Compiled);
        private static readonly Regex ForwardNamespaceRegex = new Regex("", RegexOptions.IgnoreCase | RegexOptions.Compiled);
        private static readonly Regex BackwardAssemblyRegex = new Regex("", RegexOptions.Compiled);
        private static readonly Regex BackwardNamespaceRegex = new Regex("", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Auto writes a $type entry only where the runtime type differs from the declared type.
        /// Simple keeps only the assembly's short name. The two converters serialize Version and
        /// IPAddress values as strings.
        /// </summary>
        private static readonly JsonSerializerSettings TypedSerializerSettings = new JsonSerializerSettings
        {
            TypeNameHandling = TypeNameHandling.Auto,
            TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple,
            Converters = new List<JsonConverter> { new VersionConverter(), new IPAddressConverter() }
        };

        private static readonly JsonSerializerSettings PlainSerializerSettings = new JsonSerializerSettings
        {
            TypeNameHandling = TypeNameHandling.None
        };

        /// <summary>
        /// The source must not be null, because its runtime type is read to pick the rewrite
        /// direction.
        /// </summary>
        private static TDestination ConvertObject<TDestination>(object source, Type sourceType)
        {
            // Passing sourceType as the declared root type means the root gets a $type entry only
            // when the runtime type differs from it.
            string json = JsonConvert.SerializeObject(source, sourceType, TypedSerializerSettings);
            // The rewrite direction depends on whether the source object's assembly full name
            // starts with a fixed prefix, compared case-insensitively.
            if (source.GetType().Assembly.FullName.StartsWith("", StringComparison.OrdinalIgnoreCase))
            {
                json = ForwardNamespaceRegex.Replace(json, "");
                json = ForwardAssemblyRegex.Replace(json, "");
            }
            else
            {
                json = BackwardNamespaceRegex.Replace(json, "");
                json = BackwardAssemblyRegex.Replace(json, "");
            }
            // Deserializing with the same typed settings makes the rewritten $type entries pick
            // the concrete destination types.
            return JsonConvert.DeserializeObject<TDestination>(json, TypedSerializerSettings);
        }

        private static TDestination ConvertValue<TDestination>(object source) where TDestination : struct
        {
            // Without a StringEnumConverter, enums are written as numbers, so enum values are
            // matched by underlying value. For example, a source member with value 2 becomes the
            // destination member whose value is 2.
            return JsonConvert.DeserializeObject<TDestination>(JsonConvert.SerializeObject(source, PlainSerializerSettings), PlainSerializerSettings);
        }
    }
}
