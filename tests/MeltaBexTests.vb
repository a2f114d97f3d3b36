' Checks MeltaBex against the shipped dictionary, name lists and bigram corpus. The tests cover
' flagged lookups versus all-entry lookups, the two combined lookups that differ only in that
' flag, and reloading from a temporary file. They also cover refusal of files lacking the header
' line, and bigram counts and totals. xUnit builds a new class instance for each test, so the mb
' field is fresh every time and the dictionary reload in one test does not reach the others.
Imports System.IO
Imports Xunit

''' <summary>
''' Runs against the shipped Dictionary/ and Bigram/ data, which the project copies next to the
''' test assembly, the working directory of the test host.
''' </summary>
Public Class MeltaBexTests
    Private ReadOnly mb As New MeltaBex()

    ''' <summary>
    ''' A new GUID name on each call keeps the files written by different tests apart.
    ''' </summary>
    Private Shared Function WriteTemp(ByVal text As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".talritec")
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    <Fact>
    Public Sub LoadsTheCorpusOnlyForBigram()
        Assert.True(mb.khDictionary.existCEInChAndRoyal("ភាសា"))
        Assert.Null(mb.talritecCorpus)
        Assert.NotNull(New MeltaBex(SegmentationAlgorithm.BIGRAM).talritecCorpus)
    End Sub

    <Fact>
    Public Sub FlaggedLookupsSeeOnlyFlaggedWords()
        Dim words() As KhmerWord = mb.khDictionary.getWordsFromChounnat("ភាសា")
        ' Only entries flagged True come back: of the three entries under this key, the one whose
        ' chDict is False is dropped.
        Assert.Equal(New String() {"ភាសា", "ភាសាខ្មែរ"}, words.Select(Function(k) k.word))
        Assert.True(mb.khDictionary.existWordInChounnat("ភាសា", "ភាសាខ្មែរ"))
        Assert.False(mb.khDictionary.existWordInChounnat("ភាសា", "ភាសាបរទេស"))
        Assert.True(mb.khDictionary.existCEInChounnat("ខ្មែរ"))
    End Sub

    <Fact>
    Public Sub AllEntryLookupsSeeEveryWord()
        Dim words() As KhmerWord = mb.khDictionary.getWordsFromChAndRoyal("ភាសា")
        Assert.Equal(New Boolean() {True, True, False}, words.Select(Function(k) k.chDict))
        Assert.True(mb.khDictionary.existWordInChAndRoyal("ភាសា", "ភាសាបរទេស"))
        Assert.True(mb.khDictionary.existCEInChAndRoyal("ព្រះ"))
    End Sub

    <Fact>
    Public Sub NameLookups()
        Assert.True(mb.existPlace("ភ្នំពេញ"))
        Assert.True(mb.existOrganization("អង្គការសហប្រជាជាតិ"))
        ' existRomans returns a String, so these assertions compare against "True" and "False"
        ' instead of Booleans.
        Assert.Equal("True", mb.existRomans("ម៉ារី"))
        Assert.False(mb.existPlace("ម៉ារី"))
        Assert.Equal("False", mb.existRomans("ភ្នំពេញ"))
    End Sub

    <Fact>
    Public Sub CombinedLookupsDifferOnlyInTheFlag()
        ' The compound is a dictionary entry whose flag is False, so only the Royal variant finds
        ' it. Names from the place, person and organization lists pass both variants.
        Assert.False(mb.existWordsInChAndOther("ខ្មែរ", "ខ្មែរក្រហម"))
        Assert.True(mb.existWordsInChRoyalAndOther("ខ្មែរ", "ខ្មែរក្រហម"))
        Assert.True(mb.existWordsInChAndOther("ខ្មែរ", "ខ្មែរ"))
        For Each name As String In {"សៀមរាប", "ចន", "ក្រសួងសុខាភិបាល"}
            Assert.True(mb.existWordsInChAndOther("ខ្មែរ", name))
            Assert.True(mb.existWordsInChRoyalAndOther("ខ្មែរ", name))
        Next
        Assert.False(mb.existWordsInChRoyalAndOther("ខ្មែរ", "ភាសា"))
    End Sub

    <Fact>
    Public Sub LoadsAnotherFile()
        ' A minimal valid file is the header line followed by tab-separated number, key, word and
        ' flag. Loading it replaces the shipped entries, as the next two assertions show.
        Dim file As String = WriteTemp("# Author : TordeTec Cambodia" + vbLf + "1" + vbTab + "ក" + vbTab + "កា" + vbTab + "True" + vbLf)
        mb.khDictionary.initialDictionary(file)
        Assert.True(mb.khDictionary.existWordInChounnat("ក", "កា"))
        Assert.False(mb.khDictionary.existCEInChAndRoyal("ភាសា"))
        ' Spaces around the name on its line are trimmed before it is stored as a key.
        Assert.True(New OtherCompound(WriteTemp("# Author : TordeTec Cambodia" + vbLf + " តាកែវ " + vbLf)).list.ContainsKey("តាកែវ"))
    End Sub

    <Fact>
    Public Sub BigramCountsAndTotals()
        Dim corpus As TALRITECCorpus = New MeltaBex(SegmentationAlgorithm.BIGRAM).talritecCorpus
        ' Counts are per ordered pair. For the key with two distinct following words, the type is
        ' 2, and their counts summed give a token total of 5.
        Assert.Equal(5, corpus.getBigramCount("ភាសា", "ខ្មែរ"))
        Assert.Equal(2, corpus.getBigramCount("រៀន", "ភាសា"))
        Assert.Equal(2, corpus.getBigramType("ខ្ញុំ"))
        Assert.Equal(5, corpus.getBigramToken("ខ្ញុំ"))
        ' Across the whole corpus there are 6 distinct pairs, 14 pair occurrences and 6 distinct
        ' words.
        Assert.Equal(6, corpus.AllBigramType)
        Assert.Equal(14, corpus.AllBigramToken)
        Assert.Equal(6, corpus.getVocabulary)
    End Sub

    <Fact>
    Public Sub RefusesFilesWithoutTheAuthorLineAndMissingFiles()
        Dim plain As String = WriteTemp("1" + vbTab + "ក" + vbTab + "កា" + vbTab + "True" + vbLf)
        ' Assert.Throws demands the exact type Exception, so a more specific exception from either
        ' loader would fail these checks.
        Assert.StartsWith("NOT TALRITEC FILE", Assert.Throws(Of Exception)(Sub() mb.khDictionary.initialDictionary(plain)).Message)
        Assert.StartsWith("NOT TALRITEC FILE", Assert.Throws(Of Exception)(Function() New OtherCompound(plain)).Message)
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Assert.Throws(Of Exception)(Sub() mb.khDictionary.initialDictionary(missing))
        Assert.Throws(Of Exception)(Function() New OtherCompound(missing))
    End Sub

    <Fact>
    Public Sub AbsentKeysAndUnflaggedKeys()
        Assert.Null(mb.khDictionary.getWordsFromChounnat("ក"))
        Assert.Null(mb.khDictionary.getWordsFromChAndRoyal("ក"))
        Assert.False(mb.khDictionary.existWordInChAndRoyal("ក", "ក"))
        Assert.False(mb.khDictionary.existCEInChounnat("ក"))
        ' A key whose entries are all unflagged behaves as absent for the Chounnat lookups, yet
        ' both of its entries come back from the all-entry lookup.
        Assert.Null(mb.khDictionary.getWordsFromChounnat("ព្រះ"))
        Assert.False(mb.khDictionary.existCEInChounnat("ព្រះ"))
        Assert.Equal(2, mb.khDictionary.getWordsFromChAndRoyal("ព្រះ").Length)
    End Sub

    <Fact>
    Public Sub UnknownWordsAndUncountedPairsGiveZero()
        Dim corpus As TALRITECCorpus = New MeltaBex(SegmentationAlgorithm.BIGRAM).talritecCorpus
        Assert.Equal(0, corpus.getBigramCount("ក", "ខ្មែរ"))
        Assert.Equal(0, corpus.getBigramCount("ភាសា", "ក"))
        ' Zero results from words missing from the corpus and also from known words that never
        ' occur together as this ordered pair.
        Assert.Equal(0, corpus.getBigramCount("ខ្មែរ", "ខ្ញុំ"))
        Assert.Equal(0, corpus.getBigramCount("ខ្ញុំ", "ភាសា"))
        Assert.Equal(0, corpus.getBigramType("ក"))
        Assert.Equal(0, corpus.getBigramToken("ក"))
    End Sub
End Class
