namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// A single record of DTM instance data.
    /// </summary>
    public interface IDTMInstanceDataRecord
    {
        string Key { get; }
        string Descriptor { get; set; }
        /// <summary>
        /// The record data is kept as raw bytes.
        /// </summary>
        byte[] ReadData();
        void WriteData(byte[] data);
    }
}
