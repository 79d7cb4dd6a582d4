// Stand-in for .NET Bio (not served by the NuGet registry here): the feature keys and qualifiers
// of the INSDC feature table, and typed features whose properties name the qualifiers each key takes.
using System.Collections.Generic;

namespace Bio.IO.GenBank
{
    public static class StandardFeatureKeys
    {
        public const string AssemblyGap = "assembly_gap";
        public const string Attenuator = "attenuator";
        public const string CaatSignal = "CAAT_signal";
        public const string Centromere = "centromere";
        public const string CodingSequence = "CDS";
        public const string ConstantRegion = "C_region";
        public const string DiversitySegment = "D_segment";
        public const string DisplacementLoop = "D-loop";
        public const string Enhancer = "enhancer";
        public const string Exon = "exon";
        public const string FivePrimeUtr = "5'UTR";
        public const string Gap = "gap";
        public const string GcSignal = "GC_signal";
        public const string Gene = "gene";
        public const string InterveningDna = "iDNA";
        public const string Intron = "intron";
        public const string JoiningSegment = "J_segment";
        public const string LongTerminalRepeat = "LTR";
        public const string MaturePeptide = "mat_peptide";
        public const string MessengerRna = "mRNA";
        public const string MinusTenSignal = "-10_signal";
        public const string MinusThirtyFiveSignal = "-35_signal";
        public const string MiscBinding = "misc_binding";
        public const string MiscDifference = "misc_difference";
        public const string MiscFeature = "misc_feature";
        public const string MiscRecombination = "misc_recomb";
        public const string MiscRna = "misc_RNA";
        public const string MiscSignal = "misc_signal";
        public const string MiscStructure = "misc_structure";
        public const string MobileElement = "mobile_element";
        public const string ModifiedBase = "modified_base";
        public const string NonCodingRna = "ncRNA";
        public const string NRegion = "N_region";
        public const string OldSequence = "old_sequence";
        public const string Operon = "operon";
        public const string OriginOfTransfer = "oriT";
        public const string PolyASignal = "polyA_signal";
        public const string PolyASite = "polyA_site";
        public const string PrecursorRna = "precursor_RNA";
        public const string PrimaryTranscript = "prim_transcript";
        public const string PrimerBindingSite = "primer_bind";
        public const string Promoter = "promoter";
        public const string ProteinBindingSite = "protein_bind";
        public const string Propeptide = "propeptide";
        public const string RegulatoryRegion = "regulatory";
        public const string RepeatRegion = "repeat_region";
        public const string ReplicationOrigin = "rep_origin";
        public const string RibosomalRna = "rRNA";
        public const string RibosomeBindingSite = "RBS";
        public const string SignalPeptide = "sig_peptide";
        public const string Source = "source";
        public const string StemLoop = "stem_loop";
        public const string SwitchRegion = "S_region";
        public const string TataSignal = "TATA_signal";
        public const string Telomere = "telomere";
        public const string Terminator = "terminator";
        public const string ThreePrimeUtr = "3'UTR";
        public const string TaggedSite = "STS";
        public const string TransferMessengerRna = "tmRNA";
        public const string TransferRna = "tRNA";
        public const string TransitPeptide = "transit_peptide";
        public const string Unsure = "unsure";
        public const string Variation = "variation";
        public const string VariableRegion = "V_region";
        public const string VariableSegment = "V_segment";
    }

    public static class StandardQualifierNames
    {
        public const string Allele = "allele";
        public const string Chromosome = "chromosome";
        public const string Citation = "citation";
        public const string CodonStart = "codon_start";
        public const string DatabaseCrossReference = "db_xref";
        public const string EnzymeCommissionNumber = "EC_number";
        public const string Exception = "exception";
        public const string Experiment = "experiment";
        public const string Function = "function";
        public const string GeneSymbol = "gene";
        public const string GeneSynonym = "gene_synonym";
        public const string Inference = "inference";
        public const string Isolate = "isolate";
        public const string LocusTag = "locus_tag";
        public const string Map = "map";
        public const string MoleculeType = "mol_type";
        public const string Note = "note";
        public const string OldLocusTag = "old_locus_tag";
        public const string Operon = "operon";
        public const string Organism = "organism";
        public const string Plasmid = "plasmid";
        public const string Product = "product";
        public const string ProteinId = "protein_id";
        public const string Pseudo = "pseudo";
        public const string RepeatFamily = "rpt_family";
        public const string RepeatType = "rpt_type";
        public const string StandardName = "standard_name";
        public const string Strain = "strain";
        public const string Translation = "translation";
        public const string TranslationTable = "transl_table";
    }

    public static class StandardFeatureMap
    {
        /// <summary>The typed feature for the item's key, sharing the item's location, label and qualifiers.</summary>
        public static FeatureItem GetStandardFeatureItem(FeatureItem item)
        {
            switch (item.Key)
            {
                case StandardFeatureKeys.CodingSequence:
                    return new CodingSequence(item);
                case StandardFeatureKeys.RepeatRegion:
                    return new RepeatRegion(item);
                case StandardFeatureKeys.Source:
                    return new SourceFeature(item);
                default:
                    return new StandardFeature(item);
            }
        }
    }

    /// <summary>The qualifiers that most feature keys take.</summary>
    public class StandardFeature : FeatureItem
    {
        public StandardFeature(FeatureItem item)
            : base(item)
        {
        }

        public List<string> Allele => Values(StandardQualifierNames.Allele);
        public List<string> Citation => Values(StandardQualifierNames.Citation);
        public List<string> DatabaseCrossReference => Values(StandardQualifierNames.DatabaseCrossReference);
        public List<string> Experiment => Values(StandardQualifierNames.Experiment);
        public List<string> Function => Values(StandardQualifierNames.Function);
        public string GeneSymbol => Value(StandardQualifierNames.GeneSymbol);
        public List<string> GeneSynonym => Values(StandardQualifierNames.GeneSynonym);
        public List<string> Inference => Values(StandardQualifierNames.Inference);
        public string LocusTag => Value(StandardQualifierNames.LocusTag);
        public string Map => Value(StandardQualifierNames.Map);
        public List<string> Note => Values(StandardQualifierNames.Note);
        public List<string> OldLocusTag => Values(StandardQualifierNames.OldLocusTag);
        public string Operon => Value(StandardQualifierNames.Operon);
        public List<string> Product => Values(StandardQualifierNames.Product);
        public bool Pseudo => Flag(StandardQualifierNames.Pseudo);
        public string StandardName => Value(StandardQualifierNames.StandardName);
    }

    public class CodingSequence : StandardFeature
    {
        public CodingSequence(FeatureItem item)
            : base(item)
        {
        }

        public string CodonStart => Value(StandardQualifierNames.CodonStart);
        public List<string> EnzymeCommissionNumber => Values(StandardQualifierNames.EnzymeCommissionNumber);
        public string Exception => Value(StandardQualifierNames.Exception);
        public string ProteinId => Value(StandardQualifierNames.ProteinId);
        public string Translation => Value(StandardQualifierNames.Translation);
        public string TranslationTable => Value(StandardQualifierNames.TranslationTable);
    }

    public class RepeatRegion : StandardFeature
    {
        public RepeatRegion(FeatureItem item)
            : base(item)
        {
        }

        public List<string> RepeatFamily => Values(StandardQualifierNames.RepeatFamily);
        public List<string> RepeatType => Values(StandardQualifierNames.RepeatType);
    }

    public class SourceFeature : FeatureItem
    {
        public SourceFeature(FeatureItem item)
            : base(item)
        {
        }

        public string Chromosome => Value(StandardQualifierNames.Chromosome);
        public List<string> DatabaseCrossReference => Values(StandardQualifierNames.DatabaseCrossReference);
        public string Isolate => Value(StandardQualifierNames.Isolate);
        public string Map => Value(StandardQualifierNames.Map);
        public string MoleculeType => Value(StandardQualifierNames.MoleculeType);
        public List<string> Note => Values(StandardQualifierNames.Note);
        public string Organism => Value(StandardQualifierNames.Organism);
        public List<string> Plasmid => Values(StandardQualifierNames.Plasmid);
        public string Strain => Value(StandardQualifierNames.Strain);
    }
}
