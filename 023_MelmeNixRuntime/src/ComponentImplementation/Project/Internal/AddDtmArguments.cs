namespace MelmeNix.Runtime.ComponentImplementation.Project.Internal
{
    /// <summary>
    /// What <c>DtmTopology.AddDtmCore</c> needs to add a DTM node: where it goes and how.
    /// </summary>
    internal sealed class AddDtmArguments
    {
        public AddDtmArguments(
            string dtmNodeId,
            string parentNodeId,
            string parentChannelId,
            string predecessorNodeId,
            bool validateAdd,
            bool persistOrder,
            bool appendAtEnd,
            ImportBehavior currentImportBehavior,
            ImportDtmNodeArguments importArguments)
        {
            DtmNodeId = dtmNodeId;
            ParentNodeId = parentNodeId;
            ParentChannelId = parentChannelId;
            PredecessorNodeId = predecessorNodeId;
            ValidateAdd = validateAdd;
            PersistOrder = persistOrder;
            AppendAtEnd = appendAtEnd;
            CurrentImportBehavior = currentImportBehavior;
            ImportArguments = importArguments;
        }

        public string DtmNodeId { get; private set; }

        public string ParentNodeId { get; private set; }

        public string ParentChannelId { get; private set; }

        public string PredecessorNodeId { get; set; }

        /// <summary>The parent DTM is asked (and told) about the add.</summary>
        public bool ValidateAdd { get; private set; }

        public bool InformParent
        {
            get { return ValidateAdd; }
        }

        /// <summary>The position among the siblings is stored.</summary>
        public bool PersistOrder { get; private set; }

        /// <summary>Without a predecessor the node goes last (otherwise first).</summary>
        public bool AppendAtEnd { get; private set; }

        public ImportBehavior CurrentImportBehavior { get; private set; }

        /// <summary>Set when the node is added by an import.</summary>
        public ImportDtmNodeArguments ImportArguments { get; private set; }
    }
}
