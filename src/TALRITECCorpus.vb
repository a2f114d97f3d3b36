Imports System
Imports System.IO
''' <summary>
''' One record of the map file: a range of word numbers from LBound to UBound inclusive, and the
''' number naming the data file that holds pairs whose first word falls in that range.
''' </summary>
Structure stcMap
    Dim LBound As Integer
    Dim UBound As Integer
    Dim FileName As Integer
End Structure

''' <summary>
''' Answers pair counts from files under the Bigram folder. An index text file gives each word its
''' number and two counts, and a map file assigns ranges of word numbers to numbered data files;
''' getBigramCount uses both to open one data file and scan it.
''' </summary>
Public Class TALRITECCorpus

    ''' <summary>
    ''' Key is the word text; value is a three-Integer array holding the word number, then the
    ''' second and third numbers from its index line.
    ''' </summary>
    Private HTIndex As Collections.Hashtable ' Index of TALRITECBigram Corpus
    Private MapSet() As stcMap
    Private ABType As Integer
    Private ABToken As Integer
    Private AVocabulary As Integer
    Private CurrentPath As String

    Sub New()
        Try
            Dim fsMap As FileStream
            Dim brMap As BinaryReader
            Dim sr As StreamReader

            Dim SubIndex(2) As Integer

            Dim j As Integer
            Dim ArrStr() As String

            'Load HashTable Index for Bigram
            CurrentPath = Environment.CurrentDirectory() + "/Bigram"
            sr = New StreamReader(CurrentPath + "/Index.talritec")

            HTIndex = New Collections.Hashtable

            j = -1
            'Read Token Type of All Bigram
            sr.ReadLine()
            ArrStr = sr.ReadLine.Split(vbTab)
            ABType = CInt(ArrStr(0))
            ABToken = CInt(ArrStr(1))
            AVocabulary = CInt(ArrStr(2))

            'SubIndex: IndexOfWord,Type,Token
            sr.ReadLine()
            While sr.Peek >= 0
                ArrStr = sr.ReadLine.Split(vbTab)

                SubIndex(0) = CInt(ArrStr(1))
                SubIndex(1) = CInt(ArrStr(2))
                SubIndex(2) = CInt(ArrStr(3))

                HTIndex.Add(ArrStr(0), SubIndex)
                ' A new array is needed per line because the table stores the array reference;
                ' reusing one array would make every key share the last line's numbers.
                SubIndex = New Int32(2) {}
            End While

            sr.Close()

            Dim TotalIndex As Integer = -1
            fsMap = New FileStream(CurrentPath + "/Map.talritec", FileMode.Open)
            brMap = New BinaryReader(fsMap)

            ' This first pass only counts the 12-byte records to size MapSet. TotalIndex starts at
            ' -1 so it ends on the last index: three records give 2, and ReDim MapSet(2) makes
            ' three slots.
            While Not brMap.PeekChar() = -1
                TotalIndex += 1
                brMap.ReadInt32()
                brMap.ReadInt32()
                brMap.ReadInt32()
            End While

            sr.Close()
            fsMap.Close()

            'Load Map Corpus 
            ReDim MapSet(TotalIndex) 'Define Size of Map
            fsMap = New FileStream(CurrentPath + "/Map.talritec", FileMode.Open)
            brMap = New BinaryReader(fsMap)
            j = -1
            ' The second pass fills the records in file order, and GetFileName's binary search
            ' needs that order to be ascending by range.
            While Not brMap.PeekChar() = -1
                j += 1
                MapSet(j).LBound = brMap.ReadInt32
                MapSet(j).UBound = brMap.ReadInt32
                MapSet(j).FileName = brMap.ReadInt32
            End While
            sr.Close()
            fsMap.Close()

        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Sub

    Public Function getBigramType(ByVal Wn_1 As String) As Integer
        Try
            ' A word not in the index gives 0 rather than an error.
            If Not HTIndex.Contains(Wn_1) Then
                Return 0
            Else : Return CInt(HTIndex.Item(Wn_1)(1))
            End If
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    Public Function getBigramToken(ByVal Wn_1 As String) As Integer
        Try
            If Not HTIndex.Contains(Wn_1) Then
                Return 0
            Else : Return CInt(HTIndex.Item(Wn_1)(2))
            End If
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns how often Wn follows Wn_1. Both words must be in the index, and Wn_1's number picks
    ''' the data file, which is read as records of three Int32 values: first word number, second
    ''' word number, count.
    ''' </summary>
    Public Function getBigramCount(ByVal Wn_1 As String, ByVal Wn As String) As Integer
        Dim FNum, IndWn_1, IndWn As Integer
        Dim brInd As BinaryReader
        Dim fsInd As FileStream
        Try

            If Not HTIndex.Contains(Wn_1) Then
                Return 0
            Else : IndWn_1 = CInt(HTIndex.Item(Wn_1)(0))
            End If

            If Not HTIndex.Contains(Wn) Then
                Return 0
            Else : IndWn = CInt(HTIndex.Item(Wn)(0))
            End If

            FNum = GetFileName(IndWn_1)
            If FNum = -1 Then
                Return 0
            End If

            fsInd = New FileStream(CurrentPath & "/" & FNum & ".talritec", FileMode.Open)
            brInd = New BinaryReader(fsInd)
            While brInd.PeekChar <> -1
                ' Example: with stored records (5,8,2) and (5,9,3) and words numbered 5 and 9, the
                ' first record matches 5 but not 8, so its count is skipped; the second record
                ' returns 3.
                If brInd.ReadInt32 = IndWn_1 Then
                    If brInd.ReadInt32 = IndWn Then
                        Dim count As Integer = brInd.ReadInt32()
                        brInd.Close()
                        fsInd.Close()
                        Return count
                    Else : brInd.ReadInt32()
                    End If
                Else
                    ' Skips the second number and the count so the reader stays aligned on 12-byte
                    ' record boundaries.
                    brInd.ReadInt32()
                    brInd.ReadInt32()
                End If

            End While

            brInd.Close()
            fsInd.Close()
            ' No matching record means the pair was never counted, which is reported as 0.
            Return 0
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    ReadOnly Property AllBigramType() As Integer
        Get
            Return ABType
        End Get
    End Property

    ReadOnly Property AllBigramToken() As Integer
        Get
            Return ABToken
        End Get
    End Property

    ''' <summary>
    ''' Binary search over the map ranges, which must be sorted and must not overlap. For ranges
    ''' 0-99, 100-199, 200-299 and number 150, the first Mid is 1, whose range contains 150, so that
    ''' record's file number is returned; -1 means no range holds the number.
    ''' </summary>
    Private Function GetFileName(ByVal IndWn_1 As Integer) As Integer
        'This Function is Top-down Design. 
        'Binary Search:Midle Position
        Dim Up, Down, Mid As Integer
        Try
            Down = 0
            Up = UBound(MapSet)
            While Down <= Up
                Mid = (Down + Up) \ 2 'Get Middle Position
                If (MapSet(Mid).LBound <= IndWn_1) And (MapSet(Mid).UBound >= IndWn_1) Then
                    Return MapSet(Mid).FileName
                ElseIf MapSet(Mid).LBound > IndWn_1 Then
                    Up = Mid - 1 'Go up
                ElseIf MapSet(Mid).UBound < IndWn_1 Then
                    Down = Mid + 1 'Go down
                End If
            End While

            'Check Again With First and Last Token
            If (MapSet(Mid).LBound <= IndWn_1) And (MapSet(Mid).UBound >= IndWn_1) Then
                Return MapSet(Mid).FileName
            End If
            Return -1
        Catch e As Exception
            Throw New Exception(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' The third total from the index's second line.
    ''' </summary>
    ReadOnly Property getVocabulary() As Integer
        Get
            Return AVocabulary
        End Get
    End Property
End Class
