// Stand-in for .NET Bio (not served by the NuGet registry here): what a GenBank record holds
// besides its bases.
using System.Collections.Generic;

namespace Bio.IO.GenBank
{
    public class GenBankMetadata
    {
        public GenBankMetadata()
        {
            Features = new SequenceFeatures();
            Header = new List<string>();
        }

        public SequenceFeatures Features { get; }

        /// <summary>The lines from LOCUS up to FEATURES, written back unchanged.</summary>
        internal List<string> Header { get; }
    }

    public class SequenceFeatures
    {
        /// <summary>The record's features in file order.</summary>
        public List<FeatureItem> All { get; } = new List<FeatureItem>();
    }
}
