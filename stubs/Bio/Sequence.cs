// Stand-in for .NET Bio (not served by the NuGet registry here): a sequence of bytes with its
// alphabet and metadata, as the GenBank viewer reads it.
using System.Collections;
using System.Collections.Generic;

namespace Bio
{
    /// <summary>Compared by reference: each alphabet is one shared instance in Alphabets.</summary>
    public sealed class Alphabet
    {
        internal Alphabet()
        {
        }
    }

    public static class Alphabets
    {
        public static readonly Alphabet DNA = new Alphabet();
        public static readonly Alphabet RNA = new Alphabet();
        public static readonly Alphabet Protein = new Alphabet();
    }

    /// <summary>Enumerates the sequence's symbols as bytes, one per residue.</summary>
    public interface ISequence : IEnumerable<byte>
    {
        Alphabet Alphabet { get; }

        long Count { get; }

        /// <summary>GenBank records keep their GenBankMetadata under the key "GenBank".</summary>
        Dictionary<string, object> Metadata { get; }
    }

    internal sealed class Sequence : ISequence
    {
        private readonly byte[] symbols;

        public Sequence(Alphabet alphabet, byte[] symbols)
        {
            Alphabet = alphabet;
            this.symbols = symbols;
            Metadata = new Dictionary<string, object>();
        }

        public Alphabet Alphabet { get; }

        public long Count => symbols.Length;

        public Dictionary<string, object> Metadata { get; }

        public IEnumerator<byte> GetEnumerator() => ((IEnumerable<byte>)symbols).GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
