''' <summary>
''' Example: Example KEY WORD [NEXTWORD], started from the folder that holds Dictionary/ and Bigram/.
''' </summary>
Module Example
    Sub Main(ByVal args() As String)
        ' The BIGRAM choice matters: the parameterless constructor leaves talritecCorpus unset, so
        ' the calls under the optional third argument would fail on it.
        Dim mb As New MeltaBex(SegmentationAlgorithm.BIGRAM)
        Dim key As String = args(0)
        Dim word As String = args(1)

        ' This returns Nothing rather than an empty array when the key has no entries, hence the
        ' check below. chDict marks the entries that the flagged lookups also see.
        Dim words() As KhmerWord = mb.khDictionary.getWordsFromChAndRoyal(key)
        If words Is Nothing Then
            Console.WriteLine("no words under " + key)
        Else
            For Each k As KhmerWord In words
                Console.WriteLine(k.word + " chDict=" + k.chDict.ToString())
            Next
        End If

        Console.WriteLine("existWordsInChAndOther: " + mb.existWordsInChAndOther(key, word).ToString())
        Console.WriteLine("existWordsInChRoyalAndOther: " + mb.existWordsInChRoyalAndOther(key, word).ToString())

        If args.Length > 2 Then
            Console.WriteLine("getBigramCount: " + mb.talritecCorpus.getBigramCount(word, args(2)).ToString())
            Console.WriteLine("getBigramType: " + mb.talritecCorpus.getBigramType(word).ToString())
            Console.WriteLine("getBigramToken: " + mb.talritecCorpus.getBigramToken(word).ToString())
        End If
    End Sub
End Module
