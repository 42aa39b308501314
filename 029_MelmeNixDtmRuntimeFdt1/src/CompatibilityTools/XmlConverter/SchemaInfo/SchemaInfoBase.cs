namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo
{
    /// <summary>
    /// base class representing Namespace of xsd
    /// </summary>
    internal abstract class SchemaInfoBase
    {
        /// <summary>
        /// stores the prefix
        /// </summary>
        private string _prefix;

        /// <summary>
        /// stores the schema
        /// </summary>
        private string _schema;

        /// <summary>
        /// Gets the referenced schemas.
        /// </summary>
        /// <returns>Array of namespaces</returns>
        public abstract string[] GetReferencedSchemas();

        /// <summary>
        /// CTOR
        /// </summary>
        protected SchemaInfoBase()
        {
        }

        /// <summary>
        /// Gets or sets the prefix.
        /// </summary>
        /// <value>The prefix.</value>
        public string Prefix
        {
            get
            {
                return _prefix;
            }
            // The setter is protected, so only a derived constructor assigns the prefix; it stays
            // null until then.
            protected set
            {
                _prefix = value;
            }
        }

        /// <summary>
        /// Gets or sets the schema.
        /// </summary>
        /// <value>The schema.</value>
        public string Schema
        {
            get
            {
                return _schema;
            }
            // The setter is protected, so only a derived constructor assigns the schema; it stays
            // null until then.
            protected set
            {
                _schema = value;
            }
        }
    }
}
