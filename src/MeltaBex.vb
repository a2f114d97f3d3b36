''' <summary>
''' Bundles the word dictionary, three name lists and, for the bigram algorithm only, the pair
''' corpus, and answers whether a string is a known word or name.
''' </summary>
Public Class MeltaBex
    Public khDictionary As KhmerDictionary
    Private PlaceNames As OtherCompound
    Private OrgNames As OtherCompound
    Private RomanNames As OtherCompound
    Public talritecCorpus As TALRITECCorpus

    ''' <summary>
    ''' All files load from folders under the working directory, and any failure is rethrown with
    ''' just its message, so the caller gets no instance.
    ''' </summary>
    Public Sub New(Optional ByVal algo As SegmentationAlgorithm = SegmentationAlgorithm.MAXIMUM_MATCHING)

        Try
            khDictionary = New KhmerDictionary

            PlaceNames = New OtherCompound(Environment.CurrentDirectory + "/Dictionary/places.talritec")
            OrgNames = New OtherCompound(Environment.CurrentDirectory + "/Dictionary/organizations.talritec")
            RomanNames = New OtherCompound(Environment.CurrentDirectory + "/Dictionary/romanNames.talritec")

            ' Under MAXIMUM_MATCHING, talritecCorpus stays Nothing, so code that uses it must
            ' first know which algorithm was chosen.
            If algo = SegmentationAlgorithm.BIGRAM Then
                'for bigram, we need corpus
                talritecCorpus = New TALRITECCorpus
            End If
        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try


    End Sub


    Public Function existPlace(ByVal place As String) As Boolean

        Try
            Return PlaceNames.list.ContainsKey(place)

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try



    End Function

    Public Function existOrganization(ByVal org As String) As Boolean

        Try
            Return OrgNames.list.ContainsKey(org)

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try


    End Function

    Public Function existRomans(ByVal roman As String) As String

        Try
            ' Returns the Boolean as the text "True" or "False", which the lookups below convert
            ' back with CBool.
            Return CStr(RomanNames.list.ContainsKey(roman))

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Checks in order: flagged dictionary words under key, then places, romanized names and
    ''' organizations; the first hit returns True. The name lists match on word alone and ignore
    ''' key.
    ''' </summary>
    Public Function existWordsInChAndOther(ByVal key As String, ByVal word As String) As Boolean
        Try
            ' look up from chuonnat
            If khDictionary.existWordInChounnat(key, word) Then
                Return True
            End If
            ' look up from place
            If existPlace(word) Then
                Return True
            End If
            ' look up from romanNames
            If CBool(existRomans(word)) Then
                Return True
            End If
            ' look up from organizations
            If existOrganization(word) Then
                Return True
            End If

            Return False

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Same order as existWordsInChAndOther, but the dictionary step accepts any word under key,
    ''' flagged or not.
    ''' </summary>
    Public Function existWordsInChRoyalAndOther(ByVal key As String, ByVal word As String) As Boolean
        Try
            ' look up from ChAndRo
            If khDictionary.existWordInChAndRoyal(key, word) Then
                Return True
            End If
            ' look up from place
            If existPlace(word) Then
                Return True
            End If
            ' look up from romanNames
            If CBool(existRomans(word)) Then
                Return True
            End If
            ' look up from organizations
            If existOrganization(word) Then
                Return True
            End If

            Return False

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try


    End Function

End Class

''' <summary>
''' Chosen at construction; BIGRAM is the only value that loads the pair corpus.
''' </summary>
Public Enum SegmentationAlgorithm
    MAXIMUM_MATCHING = 0
    BIGRAM = 1
End Enum
