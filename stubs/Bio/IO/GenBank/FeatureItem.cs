// Stand-in for .NET Bio (not served by the NuGet registry here): a feature of the FEATURES table
// and its location.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Bio.IO.GenBank
{
    public class FeatureItem
    {
        private string label;

        public FeatureItem(string key, Location location)
        {
            Key = key;
            Location = location;
            Qualifiers = new Dictionary<string, List<string>>();
        }

        /// <summary>Shares the item's location, label and qualifiers, so a change to one shows in both.</summary>
        protected FeatureItem(FeatureItem item)
        {
            Key = item.Key;
            Location = item.Location;
            Qualifiers = item.Qualifiers;
            label = item.label;
        }

        public string Key { get; }

        public Location Location { get; }

        /// <summary>The /label qualifier as written, or the key where the feature has none.</summary>
        public string Label
        {
            get { return label ?? Key; }
            set { label = value; }
        }

        internal bool HasLabel => label != null;

        /// <summary>Values as written in the file (quotes kept); a value-less qualifier such as /pseudo holds "True".</summary>
        public Dictionary<string, List<string>> Qualifiers { get; }

        protected List<string> Values(string qualifier)
        {
            List<string> values;
            return Qualifiers.TryGetValue(qualifier, out values) ? values : new List<string>();
        }

        protected string Value(string qualifier) => Values(qualifier).FirstOrDefault();

        protected bool Flag(string qualifier) => Values(qualifier).Contains(bool.TrueString);
    }

    /// <summary>The span of a location: its lowest and highest base, 1-based.</summary>
    public class Location
    {
        private readonly string text;

        public Location()
            : this(string.Empty, 0, 0)
        {
        }

        internal Location(string text, int start, int end)
        {
            this.text = text;
            LocationStart = start;
            LocationEnd = end;
        }

        public int LocationStart { get; }

        public int LocationEnd { get; }

        /// <summary>The location as written, such as "complement(join(5..10,20..>30))".</summary>
        public override string ToString() => text;
    }

    public class LocationBuilder
    {
        public Location GetLocation(string location)
        {
            // A position in another entry ("J00194.1:100..202") does not count toward the span.
            string local = Regex.Replace(location, @"[\w.]+:[<>]?\d+(\.\.[<>]?\d+)?", string.Empty);
            int[] positions = Regex.Matches(local, @"\d+").Cast<Match>().Select(m => int.Parse(m.Value)).ToArray();
            if (positions.Length == 0)
                throw new FormatException("The location '" + location + "' names no base of this sequence.");

            return new Location(location, positions.Min(), positions.Max());
        }
    }
}
