/// <summary>
/// Look-up of the persistence's hidden strings by number. The texts are not part of the sources; each look-up
/// answers with a placeholder made from its number.
/// </summary>
internal static class StringResources
{
    public static string GetString(int id)
    {
        return "#" + id;
    }
}

/// <summary>Texts of the persistence whose resources the sources do not hold: each answers with its own name.</summary>
internal static class Resources
{
    public static string HartCdtmProfileUnsupported
    {
        get { return "HartCdtmProfileUnsupported"; }
    }

    public static string DeserializationBindingFailure_SupplyProperBinder
    {
        get { return "DeserializationBindingFailure_SupplyProperBinder"; }
    }
}

/// <summary>Texts of the stream item lists whose resources the sources do not hold: each answers with its own name.</summary>
internal static class StreamItemCollectionBaseAbstraction
{
    public static string AttemptToDeserializedFDT431AssemblyBecauseOfBindingFailure
    {
        get { return "AttemptToDeserializedFDT431AssemblyBecauseOfBindingFailure"; }
    }

    public static string SerializationNotSupportedExceptionMessageBinder
    {
        get { return "SerializationNotSupportedExceptionMessageBinder"; }
    }

    public static string SerializationNotSupportedExceptionMessageSerializationContext
    {
        get { return "SerializationNotSupportedExceptionMessageSerializationContext"; }
    }

    public static string SerializationNotSupportedExceptionMessageXmlContent
    {
        get { return "SerializationNotSupportedExceptionMessageXmlContent"; }
    }
}
