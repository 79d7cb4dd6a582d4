// Stand-in for .NET Bio (not served by the NuGet registry here): writes one record as a GenBank
// flat file that GenBankParser reads back.
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace Bio.IO.GenBank
{
    public class GenBankFormatter
    {
        private readonly string fileName;

        public GenBankFormatter(string fileName)
        {
            this.fileName = fileName;
        }

        public void Write(ISequence sequence)
        {
            var metadata = (GenBankMetadata)sequence.Metadata["GenBank"];
            using (var writer = new StreamWriter(fileName))
            {
                foreach (string line in metadata.Header)
                    writer.WriteLine(line);

                writer.WriteLine("FEATURES             Location/Qualifiers");
                foreach (FeatureItem feature in metadata.Features.All)
                {
                    writer.WriteLine("     " + feature.Key.PadRight(16) + feature.Location);
                    if (feature.HasLabel)
                        writer.WriteLine(new string(' ', 21) + "/label=" + feature.Label);

                    foreach (var qualifier in feature.Qualifiers)
                    {
                        // A flag is written bare when set and left out when not.
                        foreach (string value in qualifier.Value.Where(v => v != bool.FalseString))
                            writer.WriteLine(new string(' ', 21) + "/" + qualifier.Key + (value == bool.TrueString ? string.Empty : "=" + value));
                    }
                }

                writer.WriteLine("ORIGIN");
                byte[] bases = sequence.ToArray();
                for (int i = 0; i < bases.Length; i += 60)
                {
                    var line = new StringBuilder((i + 1).ToString().PadLeft(9));
                    for (int j = i; j < Math.Min(i + 60, bases.Length); j += 10)
                        line.Append(' ').Append(Encoding.ASCII.GetString(bases, j, Math.Min(10, bases.Length - j)));
                    writer.WriteLine(line);
                }

                writer.WriteLine("//");
            }
        }
    }
}
