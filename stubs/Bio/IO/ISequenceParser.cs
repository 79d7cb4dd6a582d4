// Stand-in for .NET Bio (not served by the NuGet registry here).
using System.Collections.Generic;

namespace Bio.IO
{
    public interface ISequenceParser
    {
        /// <summary>Reads every record of the parser's file.</summary>
        IEnumerable<ISequence> Parse();
    }
}
