using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// An FDT 1.2 data set format a DTM supports: its id (version), description and how far it supports it.
    /// </summary>
    [Serializable]
    public class DataSetFormat
    {
        public enum SupportLevelEnum
        {
            Mandatory,
            Optional,
            Partial
        }

        public DataSetFormat(string id, string description)
            : this(id, description, SupportLevelEnum.Mandatory)
        {
        }

        public DataSetFormat(string id, string description, SupportLevelEnum supportLevel)
        {
            Id = id;
            Description = description;
            SupportLevel = supportLevel;
        }

        public string Id { get; private set; }

        public string Description { get; private set; }

        public SupportLevelEnum SupportLevel { get; private set; }
    }
}
