using System;
using System.Net;

namespace MelmeNix.DtmInterop.FdtAdapter.Converter
{
    public class IPAddressConverter : Newtonsoft.Json.JsonConverter<IPAddress>
    {
        public IPAddressConverter()
        {

        }

        public override void WriteJson(Newtonsoft.Json.JsonWriter writer, IPAddress value, Newtonsoft.Json.JsonSerializer serializer)
        {
            // Writes the address as its text form so ReadJson can parse it back.
            writer.WriteValue(value.ToString());
        }

        public override IPAddress ReadJson(Newtonsoft.Json.JsonReader reader, Type objectType, IPAddress existingValue, bool hasExistingValue, Newtonsoft.Json.JsonSerializer serializer)
        {
            // A null token yields null; otherwise the token value must be a string, and IPAddress.Parse throws on malformed text.
            if (reader.TokenType == Newtonsoft.Json.JsonToken.Null)
                return null;
            return IPAddress.Parse((string)reader.Value);
        }
    }
}
