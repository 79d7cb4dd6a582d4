' Holds a set of aligned nucleotide sequences read from a text file, with their IDs, optional
' notes, per-site labels and a genetic code, and turns them into amino-acid translations and text
' views. OpenSequenceFile fills the public fields in several passes over the file and then calls
' TranslateSequences, which fills AASequences codon by codon through TranslateTriplet and
' RNAFromDNA. The display and export functions read Sequences, AASequences, Label, Notes and
' SequenceIDs, and they rely on every row having Nbp columns, which the loader checks before it
' returns True. IndelAtSite feeds NDifferences for pairwise difference counts, and both display
' functions pad IDs to the width given by the lazily computed MaxLSequenceIDs.
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Text

Namespace SequenceViewer
''' <summary>
''' All sequence state lives in public fields that OpenSequenceFile fills. Callers must open a file
''' successfully before they call the display, export or comparison functions, because those
''' functions index Sequences, SequenceIDs and Label without checking them.
''' </summary>
Public Class CSequences
    ''' <summary>
    ''' Count of IDs found while loading; one more than the highest first index of Sequences and
    ''' AASequences.
    ''' </summary>
    Public NSequences As Integer
    ''' <summary>
    ''' One ID per sequence, in file order. Each ID is the text after the '#', cut at any '&lt;' and
    ''' trimmed.
    ''' </summary>
    Public SequenceIDs() As String
    ''' <summary>
    ''' Number of columns in each sequence, measured from the first sequence in the file. Every
    ''' other sequence must have exactly this many bases and gaps.
    ''' </summary>
    Public Nbp As Integer
    ''' <summary>
    ''' Indexed (sequence, site) from zero. Holds only the upper-case letters A, C, G, T and the gap
    ''' '-'.
    ''' </summary>
    Public Sequences(,) As Char
    ''' <summary>
    ''' Same shape as Sequences. Each codon's three columns hold the three letters of its amino-acid
    ''' code, "***" or "---", so an amino-acid row lines up column for column with its nucleotide
    ''' row.
    ''' </summary>
    Public AASequences(,) As Char
    ''' <summary>
    ''' Cache for MaxLSequenceIDs. Zero means not yet computed.
    ''' </summary>
    Private mMaxLSequenceIDs As Integer
    ''' <summary>
    ''' Full path of the file last passed to OpenSequenceFile. The interleaved views print only its
    ''' file-name part.
    ''' </summary>
    Public strPath As String
    ''' <summary>
    ''' Holds the result of the TranslateSequences call at the end of loading. It is False when the
    ''' code is NONE or when Nbp is not a multiple of 3.
    ''' </summary>
    Public AminoAcidSequencesAvailable As Boolean
    ''' <summary>
    ''' Set once the first LABEL line is found. Label is allocated only when this is True, so check
    ''' it before indexing Label.
    ''' </summary>
    Public LabelPresent As Boolean
    ''' <summary>
    ''' One character per site, zero-based, with a space where a site has no label. Its size is Nbp
    ''' + 101, so every site index below Nbp is valid.
    ''' </summary>
    Public Label() As String
    ''' <summary>
    ''' Selects which branch of TranslateTriplet is used. NONE turns translation off entirely.
    ''' </summary>
    Public Enum GeneticCodes
        STANDARD = 1
        VERT_MITO = 2
        INVERT_MITO = 3
        NONE = 4
    End Enum
    ''' <summary>
    ''' Set from the GENETIC_CODE line while loading. It falls back to STANDARD when no such line
    ''' appears before the first sequence.
    ''' </summary>
    Public GeneticCode As GeneticCodes
    ''' <summary>
    ''' Text of the NOTE lines from the file header, one line each, every one ending in a line
    ''' break. Loading appends to whatever is already here.
    ''' </summary>
    Public Notes As String

    ''' <summary>
    ''' Fills AASequences from Sequences by cutting each row into triplets at columns 0-2, 3-5 and
    ''' so on. It returns False without translating when the code is NONE or when Nbp is not a
    ''' multiple of 3; a message is shown in the second case only if blnGiveNoticeIfNotPossible is
    ''' set. blnDNA is passed straight through to TranslateTriplet for every codon.
    ''' </summary>
    Function TranslateSequences(ByVal blnDNA As Boolean, ByVal Code As GeneticCodes, ByVal blnGiveNoticeIfNotPossible As Boolean) As Boolean

        Dim strAA As String
        Dim n1 As Char, n2 As Char, n3 As Char
        Dim ii As Integer, jj As Integer
        Dim boolIndel As Boolean

        ' The array is resized before the early returns, so AASequences always exists with the
        ' right shape after a call, even when nothing was translated into it.
        ReDim AASequences(NSequences - 1, Nbp - 1)

        If Code = GeneticCodes.NONE Then Return False

        Dim NTriplets As Integer

        ' Floating division tests divisibility. For example, Nbp = 10 gives 3.33 against 3 and the
        ' call fails, while Nbp = 9 gives 3 = 3 and yields three triplets.
        If Nbp / 3 <> Int(Nbp / 3) Then
            If blnGiveNoticeIfNotPossible Then
                MessageBox.Show("Unable to translate. The number of base pairs in the DNA sequence must be a multiple of 3.")
            End If
            Return False
        End If
        NTriplets = Nbp / 3

        ReDim AASequences(NSequences - 1, Nbp - 1)

        For ii = 0 To NSequences - 1

            For jj = 0 To NTriplets - 1
                ' The six tests below set the flag exactly when the triplet mixes gaps and bases.
                ' "A-G" and "--C" are flagged, while "---" and "ACG" are not.
                boolIndel = False
                n1 = Sequences(ii, jj * 3)
                n2 = Sequences(ii, jj * 3 + 1)
                n3 = Sequences(ii, jj * 3 + 2)

                If n1 = "-" And n2 <> "-" Then boolIndel = True
                If n1 = "-" And n3 <> "-" Then boolIndel = True
                If n2 = "-" And n3 <> "-" Then boolIndel = True

                If n1 <> "-" And n2 = "-" Then boolIndel = True
                If n1 <> "-" And n3 = "-" Then boolIndel = True
                If n2 <> "-" And n3 = "-" Then boolIndel = True

                ' A triplet that mixes gaps and bases is written as "***", the same marker used
                ' for stop codons, so the two cases look alike in the output. Screening these
                ' triplets here also keeps TranslateTriplet from raising its error for a partial
                ' gap.
                If boolIndel Then
                    strAA = "***"
                Else
                    strAA = TranslateTriplet(n1, n2, n3, blnDNA, Code)
                End If

                ' The three letters of the code go into the three nucleotide columns of the codon.
                ' For "Met" at codon jj = 2, columns 6, 7 and 8 receive 'M', 'e' and 't'.
                AASequences(ii, jj * 3) = Left(strAA, 1)
                AASequences(ii, jj * 3 + 1) = Mid(strAA, 2, 1)
                AASequences(ii, jj * 3 + 2) = Right(strAA, 1)
            Next
        Next

        Return True

    End Function 'TranslateSequences

    ''' <summary>
    ''' Returns the pairing RNA base for a DNA base: A to U, C to G, G to C and T to A. Any other
    ''' character, including a gap or 'U', matches no branch, and the function returns the default
    ''' Char value.
    ''' </summary>
    Function RNAFromDNA(ByVal nt As Char) As Char
        If nt = "A"c Then
            Return "U"c
        ElseIf nt = "C"c Then
            Return "G"c
        ElseIf nt = "G"c Then
            Return "C"c
        ElseIf nt = "T"c Then
            Return "A"c
        End If
    End Function 'RNAFromDNA

    ''' <summary>
    ''' Maps one codon to a three-letter amino-acid code, to "***" for a stop codon, or to "---" for
    ''' a full gap, using nested tests on n1, then n2, then n3 for the chosen table. When no branch
    ''' matches, such as for code NONE or a letter outside A, C, G, T and U, it falls off the end
    ''' and returns Nothing.
    ''' </summary>
    Function TranslateTriplet(ByVal n1 As Char, ByVal n2 As Char, ByVal n3 As Char, ByVal blnDNA As Boolean, ByVal Code As GeneticCodes) As String

        ' A codon made entirely of gaps passes through as "---", so gap columns stay aligned in
        ' the amino-acid view.
        If n1 = "-" And n2 = "-" And n3 = "-" Then Return "---"

        ' A codon that mixes gaps and bases raises a run-time error here. TranslateSequences never
        ' sends such a codon, because it replaces these with "***" first.
        If n1 = "-" Then Err.Raise(9999)
        If n2 = "-" Then Err.Raise(9999)
        If n3 = "-" Then Err.Raise(9999)

        ' With blnDNA set, each base is replaced by its pairing RNA base, not simply by swapping T
        ' for U. For example, "TAC" becomes "AUG" and translates to Met.
        If blnDNA Then
            n1 = RNAFromDNA(n1)
            n2 = RNAFromDNA(n2)
            n3 = RNAFromDNA(n3)
        End If

        ' Without blnDNA, the only change is T to U, so the letters are read as the coding strand.
        ' For example, "ATG" becomes "AUG" and translates to Met. The loader uses this route.
        If Not blnDNA Then
            If n1 = "T"c Then n1 = "U"c
            If n2 = "T"c Then n2 = "U"c
            If n3 = "T"c Then n3 = "U"c
        End If


        ' In the standard table, the codons that share a first two bases and all give one amino
        ' acid (such as AC?, CC? and GC?) return on n2 alone, without testing n3.
        If Code = GeneticCodes.STANDARD Then
            'from http://www.ncbi.nlm.nih.gov/Taxonomy/Utils/wprintgc.cgi

            'A
            If n1 = "A"c Then
                'AA 
                If n2 = "A"c Then
                    'AAA Lys 
                    If n3 = "A"c Then
                        Return "Lys"
                    End If
                    'AAC Asn 
                    If n3 = "C"c Then
                        Return "Asn"
                    End If
                    'AAG Lys 
                    If n3 = "G"c Then
                        Return "Lys"
                    End If
                    'AAU Asn 
                    If n3 = "U"c Then
                        Return "Asn"
                    End If
                End If

                'AC 
                'ACA Thr 
                'ACC Thr 
                'ACG Thr 
                'ACU Thr 
                If n2 = "C"c Then
                    Return "Thr"
                    'O.K. we're done with big bunch of "Thr" 
                End If

                'AG 
                If n2 = "G"c Then
                    'AGA Arg 
                    If n3 = "A"c Then
                        Return "Arg"
                    End If
                    'AGC Ser 
                    If n3 = "C"c Then
                        Return "Ser"
                    End If
                    'AGG Arg 
                    If n3 = "G"c Then
                        Return "Arg"
                    End If
                    'AGU Ser 
                    If n3 = "U"c Then
                        Return "Ser"
                    End If
                End If

                'AU 
                'AUA Ile 
                'AUC Ile 
                'AUG Met 
                'AUU Ile 
                If n2 = "U"c Then
                    If n3 = "A"c Then
                        Return "Ile"
                    End If
                    If n3 = "C"c Then
                        Return "Ile"
                    End If
                    If n3 = "G"c Then
                        Return "Met"
                    End If
                    If n3 = "U"c Then
                        Return "Ile"
                    End If
                End If
            End If


            'C 
            If n1 = "C"c Then
                'CA 
                'CAA Gln 
                If n2 = "A"c Then
                    If n3 = "A"c Then
                        Return "Gln"
                    End If
                    'CAC His 
                    If n3 = "C"c Then
                        Return "His"
                    End If
                    'CAG Gln 
                    If n3 = "G"c Then
                        Return "Gln"
                    End If
                    'CAU His 
                    If n3 = "U"c Then
                        Return "His"
                    End If
                End If

                'CC 
                'CCA Pro 
                'CCC Pro 
                'CCG Pro 
                'CCU Pro 
                If n2 = "C"c Then
                    Return "Pro"
                End If


                'CG 
                'CGA Arg 
                'CGC Arg 
                'CGG Arg 
                'CGU Arg 
                If n2 = "G"c Then
                    Return "Arg"
                End If


                'CU 
                'CUA Leu 
                'CUC Leu 
                'CUG Leu 
                'CUU Leu 
                If n2 = "U"c Then
                    Return "Leu"
                End If
            End If

            'G 
            If n1 = "G"c Then
                'GA 
                If n2 = "A"c Then
                    'GAA Glu 
                    If n3 = "A"c Then
                        Return "Glu"
                    End If
                    'GAC Asp 
                    If n3 = "C"c Then
                        Return "Asp"
                    End If
                    'GAG Glu 
                    If n3 = "G"c Then
                        Return "Glu"
                    End If
                    'GAU Asp 
                    If n3 = "U"c Then
                        Return "Asp"
                    End If
                End If


                'GC 
                'GCA Ala 
                'GCC Ala 
                'GCG Ala 
                'GCU Ala 
                If n2 = "C"c Then
                    Return "Ala"
                End If


                'GG 
                'GGA Gly 
                'GGC Gly 
                'GGG Gly 
                'GGU Gly 
                If n2 = "G"c Then
                    Return "Gly"
                End If


                'GU 
                'GUA Val 
                'GUC Val 
                'GUG Val 
                'GUU Val 
                If n2 = "U"c Then
                    Return "Val"
                End If
            End If

            'U 
            If n1 = "U"c Then
                'UA 
                If n2 = "A"c Then
                    'UAA OP* 
                    If n3 = "A"c Then
                        ' Stop codons return "***", the same text TranslateSequences writes for a
                        ' codon that mixes gaps and bases.
                        Return "***"
                    End If
                    'UAC Tyr 
                    If n3 = "C"c Then
                        Return "Tyr"
                    End If
                    'UAG OP* 
                    If n3 = "G"c Then
                        Return "***"
                    End If
                    'UAU Tyr 
                    If n3 = "U"c Then
                        Return "Tyr"
                    End If
                End If


                'UC 
                'UCA Ser 
                'UCC Ser 
                'UCG Ser 
                'UCU Ser 
                If n2 = "C"c Then
                    Return "Ser"
                End If


                'UG 
                If n2 = "G"c Then
                    'UGA OP* 
                    If n3 = "A"c Then
                        Return "***"
                    End If
                    'UGC Cys 
                    If n3 = "C"c Then
                        Return "Cys"
                    End If
                    'UGG Trp 
                    If n3 = "G"c Then
                        Return "Trp"
                    End If
                    'UGU Cys 
                    If n3 = "U"c Then
                        Return "Cys"
                    End If
                End If


                'UU 
                If n2 = "U"c Then
                    'UUA Leu 
                    If n3 = "A"c Then
                        Return "Leu"
                    End If
                    'UUC Phe 
                    If n3 = "C"c Then
                        Return "Phe"
                    End If
                    'UUG Leu 
                    If n3 = "G"c Then
                        Return "Leu"
                    End If
                    'UUU Phe 
                    If n3 = "U"c Then
                        Return "Phe"
                    End If
                End If
            End If
        End If

        ' The vertebrate mitochondrial branch repeats the standard table except for four codons:
        ' AGA and AGG give "***", AUA gives Met, and UGA gives Trp.
        If Code = GeneticCodes.VERT_MITO Then
            'from http://www.ncbi.nlm.nih.gov/Taxonomy/Utils/wprintgc.cgi


            'A
            If n1 = "A"c Then
                'AA 
                If n2 = "A"c Then
                    'AAA Lys 
                    If n3 = "A"c Then
                        Return "Lys"
                    End If
                    'AAC Asn 
                    If n3 = "C"c Then
                        Return "Asn"
                    End If
                    'AAG Lys 
                    If n3 = "G"c Then
                        Return "Lys"
                    End If
                    'AAU Asn 
                    If n3 = "U"c Then
                        Return "Asn"
                    End If
                End If

                'AC 
                'ACA Thr 
                'ACC Thr 
                'ACG Thr 
                'ACU Thr 
                If n2 = "C"c Then
                    Return "Thr"
                    'O.K. we're done with big bunch of "Thr" 
                End If


                'AG 
                If n2 = "G"c Then
                    'AGA OP* 
                    If n3 = "A"c Then
                        ' In this table AGA and AGG are stop codons, so they return the stop
                        ' marker instead of Arg.
                        Return "***"
                    End If
                    'AGC Ser 
                    If n3 = "C"c Then
                        Return "Ser"
                    End If
                    'AGG OP* 
                    If n3 = "G"c Then
                        Return "***"
                    End If
                    'AGU Ser 
                    If n3 = "U"c Then
                        Return "Ser"
                    End If
                End If


                'AU 
                If n2 = "U"c Then
                    'AUA Met 
                    If n3 = "A"c Then
                        ' AUA returns Met here, whereas the standard branch returns Ile for it.
                        Return "Met"
                    End If
                    'AUC Ile 
                    If n3 = "C"c Then
                        Return "Ile"
                    End If
                    'AUG Met 
                    If n3 = "G"c Then
                        Return "Met"
                    End If
                    'AUU Ile 
                    If n3 = "U"c Then
                        Return "Ile"
                    End If
                End If
            End If

            'C 
            If n1 = "C"c Then
                'CA 
                If n2 = "A"c Then
                    'CAA Gln 
                    If n3 = "A"c Then
                        Return "Gln"
                    End If
                    'CAC His 
                    If n3 = "C"c Then
                        Return "His"
                    End If
                    'CAG Gln 
                    If n3 = "G"c Then
                        Return "Gln"
                    End If
                    'CAU His 
                    If n3 = "U"c Then
                        Return "His"
                    End If
                End If

                'CC 
                'CCA Pro 
                'CCC Pro 
                'CCG Pro 
                'CCU Pro 
                If n2 = "C"c Then
                    Return "Pro"
                End If

                'CG 
                'CGA Arg 
                'CGC Arg 
                'CGG Arg 
                'CGU Arg 
                If n2 = "G"c Then
                    Return "Arg"
                End If

                'CU 
                'CUA Leu 
                'CUC Leu 
                'CUG Leu 
                'CUU Leu 
                If n2 = "U"c Then
                    Return "Leu"
                End If
            End If

            'G 
            If n1 = "G"c Then
                'GA 
                If n2 = "A"c Then
                    'GAA Glu 
                    If n3 = "A"c Then
                        Return "Glu"
                    End If
                    'GAC Asp 
                    If n3 = "C"c Then
                        Return "Asp"
                    End If
                    'GAG Glu 
                    If n3 = "G"c Then
                        Return "Glu"
                    End If
                    'GAU Asp 
                    If n3 = "U"c Then
                        Return "Asp"
                    End If
                End If

                'GC 
                'GCA Ala 
                'GCC Ala 
                'GCG Ala 
                'GCU Ala 
                If n2 = "C"c Then
                    Return "Ala"
                End If

                'GG 
                'GGA Gly 
                'GGC Gly 
                'GGG Gly 
                'GGU Gly 
                If n2 = "G"c Then
                    Return "Gly"
                End If

                'GU 
                'GUA Val 
                'GUC Val 
                'GUG Val 
                'GUU Val 
                If n2 = "U"c Then
                    Return "Val"
                End If
            End If

            'U 
            If n1 = "U"c Then
                'UA 
                If n2 = "A"c Then
                    'UAA OP* 
                    If n3 = "A"c Then
                        Return "***"
                    End If
                    'UAC Tyr 
                    If n3 = "C"c Then
                        Return "Tyr"
                    End If
                    'UAG OP* 
                    If n3 = "G"c Then
                        Return "***"
                    End If
                    'UAU Tyr 
                    If n3 = "U"c Then
                        Return "Tyr"
                    End If
                End If

                'UC 
                'UCA Ser 
                'UCC Ser 
                'UCG Ser 
                'UCU Ser 
                If n2 = "C"c Then
                    Return "Ser"
                End If


                'UG 
                If n2 = "G"c Then
                    'UGA Trp 
                    If n3 = "A"c Then
                        ' UGA returns Trp here, whereas the standard branch treats it as a stop.
                        Return "Trp"
                    End If
                    'UGC Cys 
                    If n3 = "C"c Then
                        Return "Cys"
                    End If
                    'UGG Trp 
                    If n3 = "G"c Then
                        Return "Trp"
                    End If
                    'UGU Cys 
                    If n3 = "U"c Then
                        Return "Cys"
                    End If
                End If


                'UU 
                If n2 = "U"c Then
                    'UUA Leu 
                    If n3 = "A"c Then
                        Return "Leu"
                    End If
                    'UUC Phe 
                    If n3 = "C"c Then
                        Return "Phe"
                    End If
                    'UUG Leu 
                    If n3 = "G"c Then
                        Return "Leu"
                    End If
                    'UUU Phe 
                    If n3 = "U"c Then
                        Return "Phe"
                    End If
                End If
            End If
        End If

        ' The invertebrate mitochondrial branch differs from the vertebrate one only in the AG?
        ' codons, which all return Ser here.
        If Code = GeneticCodes.INVERT_MITO Then
            'from http://www.ncbi.nlm.nih.gov/Taxonomy/Utils/wprintgc.cgi

            'A
            If n1 = "A"c Then
                'AA 
                If n2 = "A"c Then
                    'AAA Lys 
                    If n3 = "A"c Then
                        Return "Lys"
                    End If
                    'AAC Asn 
                    If n3 = "C"c Then
                        Return "Asn"
                    End If
                    'AAG Lys 
                    If n3 = "G"c Then
                        Return "Lys"
                    End If
                    'AAU Asn 
                    If n3 = "U"c Then
                        Return "Asn"
                    End If
                End If

                'AC 
                'ACA Thr 
                'ACC Thr 
                'ACG Thr 
                'ACU Thr 
                If n2 = "C"c Then
                    Return "Thr"
                    'O.K. we're done with big bunch of "Thr" 
                End If


                'AG 
                If n2 = "G"c Then
                    'AGA Ser 
                    If n3 = "A"c Then
                        ' All four AG? codons give Ser in this branch, so AGA and AGG are not
                        ' stops as they are in the vertebrate branch.
                        Return "Ser"
                    End If
                    'AGC Ser 
                    If n3 = "C"c Then
                        Return "Ser"
                    End If
                    'AGG Ser 
                    If n3 = "G"c Then
                        Return "Ser"
                    End If
                    'AGU Ser 
                    If n3 = "U"c Then
                        Return "Ser"
                    End If
                End If


                'AU 
                If n2 = "U"c Then
                    'AUA Met 
                    If n3 = "A"c Then
                        Return "Met"
                    End If
                    'AUC Ile 
                    If n3 = "C"c Then
                        Return "Ile"
                    End If
                    'AUG Met 
                    If n3 = "G"c Then
                        Return "Met"
                    End If
                    'AUU Ile 
                    If n3 = "U"c Then
                        Return "Ile"
                    End If
                End If
            End If

            'C 
            If n1 = "C"c Then
                'CA 
                If n2 = "A"c Then
                    'CAA Gln 
                    If n3 = "A"c Then
                        Return "Gln"
                    End If
                    'CAC His 
                    If n3 = "C"c Then
                        Return "His"
                    End If
                    'CAG Gln 
                    If n3 = "G"c Then
                        Return "Gln"
                    End If
                    'CAU His 
                    If n3 = "U"c Then
                        Return "His"
                    End If
                End If

                'CC 
                'CCA Pro 
                'CCC Pro 
                'CCG Pro 
                'CCU Pro 
                If n2 = "C"c Then
                    Return "Pro"
                End If

                'CG 
                'CGA Arg 
                'CGC Arg 
                'CGG Arg 
                'CGU Arg 
                If n2 = "G"c Then
                    Return "Arg"
                End If

                'CU 
                'CUA Leu 
                'CUC Leu 
                'CUG Leu 
                'CUU Leu 
                If n2 = "U"c Then
                    Return "Leu"
                End If
            End If

            'G 
            If n1 = "G"c Then
                'GA 
                If n2 = "A"c Then
                    'GAA Glu 
                    If n3 = "A"c Then
                        Return "Glu"
                    End If
                    'GAC Asp 
                    If n3 = "C"c Then
                        Return "Asp"
                    End If
                    'GAG Glu 
                    If n3 = "G"c Then
                        Return "Glu"
                    End If
                    'GAU Asp 
                    If n3 = "U"c Then
                        Return "Asp"
                    End If
                End If

                'GC 
                'GCA Ala 
                'GCC Ala 
                'GCG Ala 
                'GCU Ala 
                If n2 = "C"c Then
                    Return "Ala"
                End If

                'GG 
                'GGA Gly 
                'GGC Gly 
                'GGG Gly 
                'GGU Gly 
                If n2 = "G"c Then
                    Return "Gly"
                End If

                'GU 
                'GUA Val 
                'GUC Val 
                'GUG Val 
                'GUU Val 
                If n2 = "U"c Then
                    Return "Val"
                End If
            End If

            'U 
            If n1 = "U"c Then
                'UA 
                If n2 = "A"c Then
                    'UAA OP* 
                    If n3 = "A"c Then
                        Return "***"
                    End If
                    'UAC Tyr 
                    If n3 = "C"c Then
                        Return "Tyr"
                    End If
                    'UAG OP* 
                    If n3 = "G"c Then
                        Return "***"
                    End If
                    'UAU Tyr 
                    If n3 = "U"c Then
                        Return "Tyr"
                    End If
                End If

                'UC 
                'UCA Ser 
                'UCC Ser 
                'UCG Ser 
                'UCU Ser 
                If n2 = "C"c Then
                    Return "Ser"
                End If


                'UG 
                If n2 = "G"c Then
                    'UGA Trp 
                    If n3 = "A"c Then
                        Return "Trp"
                    End If
                    'UGC Cys 
                    If n3 = "C"c Then
                        Return "Cys"
                    End If
                    'UGG Trp 
                    If n3 = "G"c Then
                        Return "Trp"
                    End If
                    'UGU Cys 
                    If n3 = "U"c Then
                        Return "Cys"
                    End If
                End If


                'UU 
                If n2 = "U"c Then
                    'UUA Leu 
                    If n3 = "A"c Then
                        Return "Leu"
                    End If
                    'UUC Phe 
                    If n3 = "C"c Then
                        Return "Phe"
                    End If
                    'UUG Leu 
                    If n3 = "G"c Then
                        Return "Leu"
                    End If
                    'UUU Phe 
                    If n3 = "U"c Then
                        Return "Phe"
                    End If
                End If
            End If
        End If

    End Function 'TranslateTriplet

    ''' <summary>
    ''' Loads a sequence file in this order of passes, reopening the file for each: check that some
    ''' line starts with '#', read the NOTE lines, find GENETIC_CODE, collect the IDs, measure the
    ''' first sequence, read every sequence, read the LABEL lines, and translate. The order matters,
    ''' because the IDs are needed by later error messages and Nbp sizes both Sequences and Label.
    ''' Every fatal problem shows a message and returns False. Problems with the notes, the genetic
    ''' code or the labels only show a message, and loading goes on.
    ''' </summary>
    Function OpenSequenceFile(ByVal strFileName As String) As Boolean

        Dim srFile As StreamReader
        Dim c As Integer
        Dim s As String, ss As String
        Dim nseqReading As Integer
        Dim i As Integer
        Dim strLine As String
        Dim strSite As String, strText As String, intSite As Integer
        Dim j As Integer

        ' Room for 1000 IDs. A file with more '#' characters overflows this array during counting,
        ' and that block's Catch then rejects the file.
        ReDim SequenceIDs(999)

        ' The path is stored before any checks, so it changes even when the load later fails.
        strPath = strFileName

        srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)

        Dim blnContainsSequences As Boolean

        ' This first pass looks only for a line whose first non-tab, non-space character is '#'.
        ' Passing it guarantees that the counting pass finds at least one ID.
        Do Until srFile.EndOfStream
            strLine = srFile.ReadLine()
            strLine = strLine.Trim(ControlChars.Tab, " "c)
            If Left(strLine, 1) = "#" Then
                blnContainsSequences = True
                Exit Do
            End If
        Loop

        srFile.Close()

        If Not blnContainsSequences Then
            MessageBox.Show("There does not seem to be any DNA sequences in this file. This may be because this file is not a DNA sequence file or because each sequence ID was not preceded with a '#' symbol.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        'read notes

        Try
            ' The header before the first '#' line is scanned for notes.
            srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)
            ' There is no end-of-file test here. The loop stops only at a line whose first
            ' character, after leading tabs and spaces, is "#", as the first pass found one.
            Do
                s = srFile.ReadLine()
                ' The test looks at the raw line, so an indented NOTE line is not picked up. For
                ' "Note  Sample A", the four letters are cut off and the rest is trimmed to
                ' "Sample A".
                If UCase(Left(s, 4)) = "NOTE" Then
                    ss = Right(s, s.Length - 4)
                    ss = ss.Trim(ControlChars.Tab, " "c)
                    Notes = Notes & ss & ControlChars.NewLine
                End If
                If Left(s.TrimStart(ControlChars.Tab, " "c), 1) = "#" Then Exit Do
            Loop
            srFile.Close()
        Catch
            MessageBox.Show(
                "There was some difficulty reading the NOTES at the beginning of the file. The program will try and read the rest of the file.",
                "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        'find genetic code to use

        Try
            ' The header is scanned again for a GENETIC_CODE line. The first line that names a
            ' known code wins.
            srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)
            Do
                s = srFile.ReadLine()

                If UCase(s).Contains("GENETIC_CODE") Then
                    If UCase(s).Contains("STANDARD") Then
                        GeneticCode = GeneticCodes.STANDARD
                        Exit Do
                    Else
                        ' Every "INVERTEBRATE" line also contains "VERTEBRATE", so INVERTEBRATE
                        ' must be excluded here. For example, "GENETIC_CODE
                        ' INVERTEBRATE_MITOCHONDRIAL" skips this test and matches the next one.
                        If UCase(s).Contains("VERTEBRATE") And Not UCase(s).Contains("INVERTEBRATE") And UCase(s).Contains("MITOCHONDRIAL") Then
                            GeneticCode = GeneticCodes.VERT_MITO
                            Exit Do
                        Else
                            If UCase(s).Contains("INVERTEBRATE") And UCase(s).Contains("MITOCHONDRIAL") Then
                                GeneticCode = GeneticCodes.INVERT_MITO
                                Exit Do
                            Else
                                If UCase(s).Contains("NONE") Then
                                    GeneticCode = GeneticCodes.NONE
                                    Exit Do
                                Else
                                    ' An unrecognised code only shows a message, and the scan goes
                                    ' on. If no later line matches, the '#' test below sets
                                    ' STANDARD.
                                    MessageBox.Show(
                                        "Unable to determine which genetic code to use. The choices are" & ControlChars.NewLine &
                                        ControlChars.NewLine & "STANDARD" & ControlChars.NewLine & "VERTEBRATE_MITOCHONDRIAL" & ControlChars.NewLine &
                                        "INVERTEBRATE_MITOCHONDRIAL",
                                        "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If
                End If
                ' Reaching the first sequence without finding a known code selects STANDARD.
                If Left(s.TrimStart(ControlChars.Tab, " "c), 1) = "#" Then
                    'just use standard
                    GeneticCode = GeneticCodes.STANDARD
                    Exit Do
                End If
            Loop
            srFile.Close()
        Catch
            MessageBox.Show(
                "There was some difficulty determining whether a GENETIC CODE as specified for this file, and if " &
                "so, which code to use. The program will try and read the rest of the file.",
                "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Try
            'count number of sequences

            srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)

            Do
                ' The file is read one character at a time, and 35 is '#'. Every '#' read starts a
                ' new ID, wherever it sits on its line, and the rest of that line becomes the ID.
                c = srFile.Read
                If c = 35 Then
                    NSequences += 1
                    strSite = srFile.ReadLine()
                    strSite = strSite.Trim(ControlChars.Tab, " "c)
                    ' Anything from '<' onwards is dropped from the ID. For example, "#Human
                    ' <clone 2>" gives "Human".
                    If strSite.Contains("<") Then
                        strSite = Left(strSite, strSite.IndexOf("<"))
                        strSite = strSite.Trim(ControlChars.Tab, " "c)
                    End If
                    SequenceIDs(NSequences - 1) = strSite
                End If
            Loop Until srFile.EndOfStream

            srFile.Close()

            ' The 1000-slot array is cut down to the number of IDs actually found.
            ReDim Preserve SequenceIDs(NSequences - 1)


        Catch
            srFile.Close()
            MessageBox.Show(
                "There was some difficulty counting the number of sequences in the file. Each sequence ID should be preceded with a # symbol.",
                "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try


        'find length of sequences

        srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)
        ' This pass measures only the first sequence. Nbp counts its bases and gaps, and the loop
        ' stops where that sequence ends.
        nseqReading = 0
        i = 0
        Do
            c = srFile.Read
            If c = 35 Then
                srFile.ReadLine()
                nseqReading += 1
            Else
                ' Everything before the first '#', such as notes and the GENETIC_CODE line, is
                ' skipped in this pass.
                If nseqReading <> 0 Then
                    Try
                        ' Only a, c, g and t in either case, plus '-', count as columns. Any other
                        ' letter, such as 'U' or 'N', falls through to the checks below.
                        If c = 97 Then
                            'a
                            Nbp = Nbp + 1
                        ElseIf c = 99 Then
                            'c
                            Nbp = Nbp + 1
                        ElseIf c = 116 Then
                            't
                            Nbp = Nbp + 1
                        ElseIf c = 103 Then
                            'g
                            Nbp = Nbp + 1
                        ElseIf c = 65 Then
                            'A
                            Nbp = Nbp + 1
                        ElseIf c = 67 Then
                            'C
                            Nbp = Nbp + 1
                        ElseIf c = 84 Then
                            'T
                            Nbp = Nbp + 1
                        ElseIf c = 71 Then
                            'G
                            Nbp = Nbp + 1
                        ElseIf c = 45 Then
                            '-
                            Nbp = Nbp + 1
                        ElseIf srFile.Peek = 35 Or srFile.Peek = -1 Then
                            ' A sequence ends at a non-base character that is directly followed by
                            ' '#' or by the end of data. For "ACGT\r\n#B", the '\r' sees '\n' next
                            ' and is skipped, and the '\n' sees '#' and ends the pass with Nbp =
                            ' 4. At end of file Read returns -1, which also lands here.
                            Exit Do
                        Else
                            ' Tabs, line feeds, carriage returns and spaces inside a sequence are
                            ' skipped by jumping to the end of the loop body.
                            If c = 9 Then GoTo continueNextC
                            If c = 10 Then GoTo continueNextC
                            If c = 13 Then GoTo continueNextC
                            If c = 32 Then GoTo continueNextC

                            ' Any other character inside the first sequence makes the file
                            ' unreadable.
                            MessageBox.Show("There was a problem reading the first DNA sequence." & ControlChars.NewLine & ControlChars.NewLine & "An  unexpected character was found: '" & Chr(c) & "'" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "The file can not be opened until this problem is fixed.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            srFile.Close()
                            Return False
                        End If
                    Catch
                        MessageBox.Show("The was a problem reading the first sequence: '" & SequenceIDs(nseqReading - 1) & "'" & "", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        srFile.Close()
                        Return False
                    End Try
                End If
            End If
continueNextC:
        Loop
        srFile.Close()

        ' Zero columns means the first '#' had no bases after it. Stopping here keeps the ReDim
        ' below from getting a negative bound.
        If Nbp = 0 Then
            MessageBox.Show("There does not seem to be any data in this file.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' Every row gets Nbp columns. The next pass fails the load if any sequence does not fill
        ' its row exactly.
        ReDim Sequences(NSequences - 1, Nbp - 1)

        'read sequences

        srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)
        ' In this pass nseqReading is the one-based number of the current sequence, and i counts
        ' the columns stored so far in that sequence.
        nseqReading = 0

        Do
            c = srFile.Read
            If c = 35 Then
                srFile.ReadLine()
                nseqReading += 1
                ' i restarts for each new sequence, so every row is filled from column 0.
                i = 0
            Else
                If nseqReading <> 0 Then
                    Try
                        ' Lower-case bases are stored in upper case, so later comparisons between
                        ' rows ignore case.
                        If c = 97 Then
                            'a
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "A"c
                        ElseIf c = 99 Then
                            'c
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "C"c
                        ElseIf c = 116 Then
                            't
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "T"c
                        ElseIf c = 103 Then
                            'g
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "G"c
                        ElseIf c = 65 Then
                            'A
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "A"c
                        ElseIf c = 67 Then
                            'C
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "C"c
                        ElseIf c = 84 Then
                            'T
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "T"c
                        ElseIf c = 71 Then
                            'G
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "G"c
                        ElseIf c = 45 Then
                            '-
                            i = i + 1
                            Sequences(nseqReading - 1, i - 1) = "-"c
                        ElseIf (srFile.Peek = 35 Or srFile.Peek = -1) AndAlso i < Nbp Then
                            ' A sequence that ends before it has filled Nbp columns is rejected.
                            ' For example, with Nbp = 4, "ACG\r\n#" reaches '\n' with '#' next and
                            ' i = 3.
                            MessageBox.Show(
                                "The first DNA sequence in this file, '" & SequenceIDs(0) & "', appears to have " & Nbp &
                                " base pairs. Sequence number #" & nseqReading & ", '" & SequenceIDs(nseqReading - 1) &
                                "', seems to have fewer base pairs than this." & ControlChars.NewLine & ControlChars.NewLine &
                                "All sequences must have the same number of base pairs." & ControlChars.NewLine & ControlChars.NewLine &
                                "The file can not be opened until this is fixed.",
                                "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            srFile.Close()
                            Return False
                        Else
                            ' Whitespace between bases is skipped, as in the length pass.
                            If c = 9 Then GoTo continueNextC2
                            If c = 10 Then GoTo continueNextC2
                            If c = 13 Then GoTo continueNextC2
                            If c = 32 Then GoTo continueNextC2

                            MessageBox.Show("There was a problem reading DNA sequence #" & nseqReading & ", '" & SequenceIDs(nseqReading - 1) & "'." & ControlChars.NewLine & ControlChars.NewLine & "An  unexpected character was found: '" & Chr(c) & "'" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "The file can not be opened until this problem is fixed.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            srFile.Close()
                            Return False
                        End If
                    Catch
                        ' A sequence longer than the first one is caught through the index error.
                        ' With Nbp = 4, a fifth base makes i = 5 and writes to column 4, which is
                        ' out of range, and since 5 > 4 the longer-sequence message is shown.
                        If (i > Nbp) Then
                            MessageBox.Show(
                                "All sequences in the DNA sequence file must be the same length." & ControlChars.NewLine & "The first sequence in the file, '" &
                                SequenceIDs(0) & "', seems to be " & Nbp & " base pairs long." & ControlChars.NewLine & "Sequence #" & nseqReading & ", '" &
                                SequenceIDs(nseqReading - 1) & "', seems to be longer." &
                                ControlChars.NewLine & ControlChars.NewLine & "The file can not be opened until this problem is fixed.",
                                "Sequence Viewer for Students",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                            srFile.Close()
                            Return False
                        Else
                            MessageBox.Show("The was a problem reading the sequence: '" & SequenceIDs(nseqReading - 1) & "'" & "", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            srFile.Close()
                            Return False
                        End If
                    End Try
                End If

            End If
' The loop runs until no characters remain and the current sequence has at least Nbp columns, so a
' file that stops in the middle of its last sequence still reaches the shorter-sequence check.
continueNextC2:
            ' A last sequence that ends short without a line break goes round once more, to the
            ' length check above.
        Loop Until srFile.Peek() = -1 AndAlso i >= Nbp
        srFile.Close()

        Try
            ' The header is read line by line for LABEL lines, stopping at the first sequence
            ' line.
            srFile = My.Computer.FileSystem.OpenTextFileReader(strFileName, Encoding.Default)

            Do
                strLine = srFile.ReadLine()
                ' The word may appear anywhere in the line and in any case.
                If UCase(strLine).Contains("LABEL") Then
                    If Not LabelPresent Then
                        ' The label row is created and filled with spaces on the first LABEL line
                        ' only. Later LABEL lines write into the same row, so where they overlap,
                        ' the later line wins.
                        ReDim Label(Nbp + 100)
                        LabelPresent = True
                        For i = 0 To Nbp + 100
                            Label(i) = " "
                        Next
                    End If
                    strLine = strLine.Trim(ControlChars.NullChar, ControlChars.Back, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, " "c)
                    ' The first five characters are dropped, which treats the trimmed line as
                    ' beginning with the word LABEL. For example, "LABEL 12 \"abc\"" becomes "12
                    ' \"abc\"" after the next trim.
                    strLine = Right(strLine, strLine.Length - 5)
                    strLine = strLine.Trim(ControlChars.NullChar, ControlChars.Back, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, " "c)
                    Strings_GetNextString(strLine, strSite, "TAB", "SPACE", "", "", "", "")
                    strText = strLine.Trim(ControlChars.Tab, " "c)
                    ' strSite, as left by Strings_GetNextString, is read as a one-based site
                    ' number. A value that is not a number raises an error, and the Catch below
                    ' reports it.
                    intSite = CInt(strSite)
                    strText = strText.Trim(ControlChars.Quote)
                    For j = 1 To strText.Length
                        ' Label text is written from the given site onwards. Site 5 with text
                        ' "abc" fills indexes 4, 5 and 6. Text reaching past index Nbp + 100
                        ' raises an error, and the Catch below reports it.
                        Label(intSite - 1 + j - 1) = Mid(strText, j, 1)
                    Next
                End If
                ' The '#' test runs on strLine, which on LABEL lines has already been cut down by
                ' the steps above.
                If Left(strLine.TrimStart(ControlChars.Tab, " "c), 1) = "#" Then Exit Do
            Loop
            srFile.Close()
        Catch
            MessageBox.Show(
                "There was a problem reading the labels for these DNA sequences.",
                "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Translation runs silently and without pairing, so T is read as U on the given strand. A
        ' file whose length is not a multiple of 3, or whose code is NONE, still loads, with
        ' AminoAcidSequencesAvailable set to False.
        AminoAcidSequencesAvailable = TranslateSequences(False, GeneticCode, False)



        srFile.Dispose()
        Return True
    End Function 'OpenSequenceFile

    ''' <summary>
    ''' Builds a text view of the selected sequences in blocks of NbpSegment columns. Each block has
    ''' a position ruler, a label row when any label falls in the block, and one line per selected
    ''' sequence. DisplaySequence needs an entry for each sequence index. Unless ShowAllBasePairs is
    ''' set, any base that matches the first selected sequence is shown as '.'.
    ''' </summary>
    Function SequencesToStringInterleaved(ByVal NbpSegment As Integer,
                                          ByVal ShowAllBasePairs As Boolean,
                                          ByVal DisplaySequence() As Boolean
                                         ) As String

        Dim sbSequences As StringBuilder
        Dim i As Integer
        Dim iFirstSeq As Integer
        Dim Nsegments As Integer
        Dim iseg As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim bp As String

        Dim blnNumberPrinted As Boolean

        sbSequences = New StringBuilder

        'determine number of segments

        If Nbp / NbpSegment <> Int(Nbp / NbpSegment) Then
            ' The block count is the ceiling of Nbp / NbpSegment. With Nbp = 25 and NbpSegment =
            ' 10 there are 3 blocks, covering columns 0-9, 10-19 and 20-24.
            Nsegments = Int(Nbp / NbpSegment) + 1
        Else
            Nsegments = CInt(Nbp / NbpSegment)
        End If

        ' The first selected sequence is the reference row that the other rows are compared
        ' against.
        iFirstSeq = -1
        For iseq = 0 To NSequences - 1
            If DisplaySequence(iseq) Then
                iFirstSeq = iseq
                Exit For
            End If
        Next

        If iFirstSeq = -1 Then
            Return "No sequences selected."
        End If

        With sbSequences
            .Append("File:       " & Path.GetFileName(strPath) & ControlChars.NewLine)
            .Append("NSequences: " & NSequences & ControlChars.NewLine)
            .Append("NBasePairs: " & Nbp & ControlChars.NewLine)
        End With

        ' Notes already ends in a line break, so it is appended with Append, not AppendLine.
        If Notes <> "" Then
            With sbSequences
                .AppendLine()
                .AppendLine()
                .Append(Notes)
            End With
        End If


        sbSequences.AppendLine()
        sbSequences.AppendLine()
        sbSequences.AppendLine()

        For iseg = 0 To Nsegments - 1
            i1 = iseg * NbpSegment
            ' The last block is clipped to the final column. With Nbp = 25, block 2 runs from i1 =
            ' 20 to i2 = 24.
            i2 = NbpSegment + iseg * NbpSegment - 1
            If i2 > Nbp - 1 Then
                i2 = Nbp - 1
            End If

            'add base-pair numbers
            sbSequences.Append(Space(MaxLSequenceIDs) & ControlChars.Tab)

            ' The ruler puts "1" over column 1 and each multiple of 10 over its own column. In
            ' block 0, "1" is followed by 8 spaces, so "10" starts over column 10. Once a number
            ' has been printed, the spaces stop, and the 10-character padding keeps the next
            ' number aligned.
            blnNumberPrinted = False
            For i = i1 To i2

                If i + 1 = 1 Then
                    'first interval
                    sbSequences.Append("1")
                ElseIf ((i + 1) / 10 = Int((i + 1) / 10)) Then
                    '1st position of each 10
                    bp = (i + 1).ToString()
                    ' Padding is added only when the block has at least 10 more columns. The last
                    ' number in a block is written bare, so the ruler line does not run past the
                    ' bases.
                    If i + 10 <= i2 Then
                        bp = bp.PadRight(10)
                    End If
                    sbSequences.Append(bp)
                    blnNumberPrinted = True
                Else
                    ' Before the first number in a block, each column gets a single space. In a
                    ' block starting at column 11, nine spaces put "20" over column 20.
                    If Not blnNumberPrinted Then
                        sbSequences.Append(" ")
                    End If
                End If

            Next i

            sbSequences.AppendLine()

            ' A label row is printed only when some site in this block has a label that is not a
            ' space.
            If LabelPresent Then
                Dim blnLabelPresent As Boolean
                blnLabelPresent = False
                For i = i1 To i2
                    If Label(i) <> " " Then
                        blnLabelPresent = True
                        Exit For
                    End If
                Next
                If blnLabelPresent Then
                    sbSequences.Append(Space(MaxLSequenceIDs) & ControlChars.Tab)
                    For i = i1 To i2
                        sbSequences.Append(Label(i))
                    Next

                    sbSequences.AppendLine()
                End If
            End If

            For iseq = 0 To NSequences - 1
                ' Unselected sequences are skipped by jumping past the line break that ends each
                ' sequence's row.
                If Not DisplaySequence(iseq) Then GoTo continueNextiseq

                'add sequence id

                sbSequences.Append(SequenceIDs(iseq).PadRight(MaxLSequenceIDs) & ControlChars.Tab)

                For i = i1 To i2
                    'add base pair
                    If iseq = iFirstSeq Then
                        sbSequences.Append(Sequences(iseq, i))
                    Else
                        If ShowAllBasePairs Then
                            sbSequences.Append(Sequences(iseq, i))
                        Else
                            ' Each base is compared with the reference row at the same column. A
                            ' match prints '.', so only differences stay visible.
                            If Sequences(iseq, i) = Sequences(iFirstSeq, i) Then
                                sbSequences.Append(".")
                            Else
                                sbSequences.Append(Sequences(iseq, i))
                            End If
                        End If
                    End If
                Next i

                sbSequences.AppendLine()
continueNextiseq:
            Next iseq

            sbSequences.AppendLine()
            sbSequences.AppendLine()
        Next iseg

        SequencesToStringInterleaved = sbSequences.ToString
    End Function

    ''' <summary>
    ''' Works like SequencesToStringInterleaved but prints AASequences. It compares whole codons
    ''' with the reference row, not single letters. AASequences must already be sized by
    ''' TranslateSequences, which OpenSequenceFile does, even when translation was not possible.
    ''' </summary>
    Function SequencesAminoAcidToStringInterleaved(ByVal NbpSegment As Integer,
                                          ByVal ShowAllBasePairs As Boolean,
                                          ByVal DisplaySequence() As Boolean
                                         ) As String

        Dim sbSequences As StringBuilder
        Dim i As Integer
        Dim iFirstSeq As Integer
        Dim Nsegments As Integer
        Dim iseg As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim bp As String

        Dim iaa1 As Integer, iaa2 As Integer, iaa3 As Integer
        Dim blnAAsMatch As Boolean

        Dim blnNumberPrinted As Boolean

        sbSequences = New StringBuilder

        'determine number of segments

        If Nbp / NbpSegment <> Int(Nbp / NbpSegment) Then
            Nsegments = Int(Nbp / NbpSegment) + 1
        Else
            Nsegments = CInt(Nbp / NbpSegment)
        End If

        iFirstSeq = -1
        For iseq = 0 To NSequences - 1
            If DisplaySequence(iseq) Then
                iFirstSeq = iseq
                Exit For
            End If
        Next

        If iFirstSeq = -1 Then
            Return "No sequences selected."
        End If

        With sbSequences
            .Append("File:       " & Path.GetFileName(strPath) & ControlChars.NewLine)
            .Append("NSequences: " & NSequences & ControlChars.NewLine)
            .Append("NBasePairs: " & Nbp & ControlChars.NewLine)
        End With

        If Notes <> "" Then
            With sbSequences
                .AppendLine()
                .AppendLine()
                .Append(Notes)
            End With
        End If


        sbSequences.AppendLine()
        sbSequences.AppendLine()
        sbSequences.AppendLine()

        For iseg = 0 To Nsegments - 1
            i1 = iseg * NbpSegment
            i2 = NbpSegment + iseg * NbpSegment - 1
            If i2 > Nbp - 1 Then
                i2 = Nbp - 1
            End If

            'add base-pair numbers
            sbSequences.Append(Space(MaxLSequenceIDs) & ControlChars.Tab)

            blnNumberPrinted = False
            For i = i1 To i2

                If i + 1 = 1 Then
                    'first interval
                    sbSequences.Append("1")
                ElseIf ((i + 1) / 10 = Int((i + 1) / 10)) Then
                    '1st position of each 10
                    bp = (i + 1).ToString()
                    If i + 10 <= i2 Then
                        bp = bp.PadRight(10)
                    End If
                    sbSequences.Append(bp)
                    blnNumberPrinted = True
                Else
                    If Not blnNumberPrinted Then
                        sbSequences.Append(" ")
                    End If
                End If

            Next i

            sbSequences.AppendLine()

            If LabelPresent Then
                Dim blnLabelPresent As Boolean
                blnLabelPresent = False
                For i = i1 To i2
                    If Label(i) <> " " Then
                        blnLabelPresent = True
                        Exit For
                    End If
                Next
                If blnLabelPresent Then
                    sbSequences.Append(Space(MaxLSequenceIDs) & ControlChars.Tab)
                    For i = i1 To i2
                        sbSequences.Append(Label(i))
                    Next

                    sbSequences.AppendLine()
                End If
            End If

            For iseq = 0 To NSequences - 1
                If Not DisplaySequence(iseq) Then GoTo continueNextiseq

                'add sequence id

                sbSequences.Append(SequenceIDs(iseq).PadRight(MaxLSequenceIDs) & ControlChars.Tab)

                For i = i1 To i2
                    'add base pair
                    If iseq = iFirstSeq Then
                        ' The reference row always prints its amino-acid letters in full.
                        sbSequences.Append(AASequences(iFirstSeq, i))
                    Else
                        If ShowAllBasePairs Then
                            sbSequences.Append(AASequences(iseq, i))
                        Else
                            ' Each column is mapped to the three columns of its codon. Column 7,
                            ' for example, gives 6, 7 and 8, because codons start at multiples of
                            ' 3.
                            If i Mod 3 = 0 Then
                                iaa1 = i : iaa2 = i + 1 : iaa3 = i + 2
                            End If
                            If i Mod 3 = 1 Then
                                iaa1 = i - 1 : iaa2 = i : iaa3 = i + 1
                            End If
                            If i Mod 3 = 2 Then
                                iaa1 = i - 2 : iaa2 = i - 1 : iaa3 = i
                            End If
                            ' A codon prints as dots only when all three letters match the
                            ' reference. "Leu" against "Lys" prints "Leu" in full, not "L"
                            ' followed by dots, so a partial name is never shown.
                            blnAAsMatch = True
                            If AASequences(iseq, iaa1) <> AASequences(iFirstSeq, iaa1) Then blnAAsMatch = False
                            If AASequences(iseq, iaa2) <> AASequences(iFirstSeq, iaa2) Then blnAAsMatch = False
                            If AASequences(iseq, iaa3) <> AASequences(iFirstSeq, iaa3) Then blnAAsMatch = False
                            If blnAAsMatch Then
                                sbSequences.Append(".")
                            Else
                                sbSequences.Append(AASequences(iseq, i))
                            End If
                        End If
                    End If
                Next i

                sbSequences.AppendLine()
continueNextiseq:
            Next iseq

            sbSequences.AppendLine()
            sbSequences.AppendLine()
        Next iseg

        SequencesAminoAcidToStringInterleaved = sbSequences.ToString
    End Function

    ''' <summary>
    ''' Writes every sequence in the layout OpenSequenceFile reads: a '#' line with the ID, then the
    ''' bases in lines of NbpSegment, then two blank lines. Only IDs and bases are written; notes,
    ''' labels and the genetic code line are not.
    ''' </summary>
    Function SequencesToString_ForFile(ByVal NbpSegment As Integer) As String
        Dim sbSequences As StringBuilder
        Dim i As Integer
        Dim Nsegments As Integer
        Dim iseg As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim iMinColumn As Integer
        Dim iMaxColumn As Integer

        sbSequences = New StringBuilder

        ' This range spans every column, so the check below passes for each site.
        iMinColumn = 0
        iMaxColumn = Nbp - 1

        'determine number of segments

        If Nbp / NbpSegment <> Int(Nbp / NbpSegment) Then
            Nsegments = Int(Nbp / NbpSegment) + 1
        Else
            Nsegments = CInt(Nbp / NbpSegment)
        End If

        For iseq = 0 To NSequences - 1

            ' The ID goes after '#' with nothing else on the line, so reading the output back
            ' gives the same ID.
            sbSequences.Append("#" & SequenceIDs(iseq) & ControlChars.NewLine)

            For iseg = 0 To Nsegments - 1
                i1 = iseg * NbpSegment
                i2 = NbpSegment + iseg * NbpSegment - 1
                If i2 > Nbp - 1 Then
                    i2 = Nbp - 1
                End If

                'add base pairs
                For i = i1 To i2
                    If i >= iMinColumn And i <= iMaxColumn Then
                        sbSequences.Append(Sequences(iseq, i))
                    End If
                Next

                ' Each segment ends its own line. The reader skips line breaks inside a sequence,
                ' so they do not change the column count.
                sbSequences.AppendLine()

            Next iseg

            sbSequences.AppendLine()
            sbSequences.AppendLine()

        Next iseq

        SequencesToString_ForFile = sbSequences.ToString
    End Function

    ''' <summary>
    ''' Marks each column where at least one sequence has a gap. The inner loop stops at the first
    ''' gap found in a column.
    ''' </summary>
    Function IndelAtSite() As Boolean()
        Dim i As Integer
        Dim j As Integer
        ' Array elements start out False, so columns without any gap need no assignment.
        Dim blnIndelAtSite(Nbp - 1) As Boolean
        For i = 0 To Nbp - 1
            For j = 0 To NSequences - 1
                If Sequences(j, i) = "-"c Then
                    blnIndelAtSite(i) = True
                    Exit For
                End If
            Next j
        Next i
        Return blnIndelAtSite
    End Function 'IndelAtSite

    ''' <summary>
    ''' Returns a symmetric NSequences by NSequences matrix of differing sites for each pair of
    ''' sequences. The diagonal stays 0.
    ''' </summary>
    Function NDifferences() As Integer(,)
        Dim i As Integer
        Dim j As Integer
        Dim ii As Integer
        Dim IndelAtSite() As Boolean
        Dim intNDifferences(NSequences - 1, NSequences - 1) As Integer

        ' The gap map is computed once and shared by every pair.
        IndelAtSite = Me.IndelAtSite()

        For i = 0 To NSequences - 1
            ' Only pairs with j < i are compared, and each result is mirrored below, which halves
            ' the work.
            For j = 0 To i - 1
                For ii = 0 To Nbp - 1
                    ' A column with a gap in any sequence is left out of every pair. With three
                    ' sequences and a gap only in the third, that column is still not counted
                    ' between the first and second.
                    If Not IndelAtSite(ii) Then
                        If Sequences(i, ii) <> Sequences(j, ii) Then
                            intNDifferences(i, j) += 1
                        End If
                    End If
                Next
                intNDifferences(j, i) = intNDifferences(i, j)
            Next
        Next

        Return intNDifferences
    End Function 'NDifferences

    ''' <summary>
    ''' Length of the longest ID, which the display functions use to pad IDs and headers. The result
    ''' is worked out on the first read that finds a nonzero length and is then reused from
    ''' mMaxLSequenceIDs.
    ''' </summary>
    Public ReadOnly Property MaxLSequenceIDs() As Integer
        Get
            ' If every ID is empty, the value stays 0 and the loop runs again on each read.
            If mMaxLSequenceIDs = 0 Then
                For Each ss As String In SequenceIDs
                    If ss.Length > mMaxLSequenceIDs Then mMaxLSequenceIDs = ss.Length
                Next
            End If
            Return mMaxLSequenceIDs
        End Get
    End Property
End Class
End Namespace
