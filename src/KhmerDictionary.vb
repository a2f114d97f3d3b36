Imports System.Collections
Imports System.IO
''' <summary>
''' Maps each key to an array of KhmerWord entries read from a tab-separated file. Each entry
''' carries a flag: the "Chounnat" methods look only at flagged entries, while the "ChAndRoyal"
''' methods look at every entry under the key.
''' </summary>
Public Class KhmerDictionary
    ''' <summary>
    ''' Filled by initialDictionary. Keys are the trimmed key text and values are KhmerWord arrays
    ''' in file order.
    ''' </summary>
    Protected khDicts As Hashtable
    Public Sub New()

        Try
            ' The path is built from the process working directory, so the Dictionary folder must
            ' sit under whatever directory the program was started from.
            initialDictionary(Environment.CurrentDirectory + "/Dictionary/chAndRoDictionary.talritec")
        Catch ex As Exception

            ' Only the message survives this rewrap; the original exception type and stack trace
            ' are not passed on.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each data line holds a count n, the key, then n word/flag pairs, all tab-separated. For
    ''' example, the fields 2, k, a, True, b, False give key k two words, with a flagged and b not;
    ''' lines starting with # are skipped.
    ''' </summary>
    Public Sub initialDictionary(ByVal filename As String)
        ' A fresh table is made on every call, so calling this again replaces the earlier contents
        ' rather than merging with them.
        khDicts = New Hashtable
        Dim strTemp As String = ""
        Dim fs As StreamReader = Nothing

        Try

            ' The file is opened twice: once by checkHeader to find the required author line, then
            ' here to read the data.
            If checkHeader(filename) Then
                fs = File.OpenText(filename)
                strTemp = ""

                Do
                    strTemp = fs.ReadLine

                    ' At end of file ReadLine returns Nothing, which VB compares equal to "", so
                    ' the last pass skips the body and the loop condition then ends the loop.
                    If strTemp <> "" AndAlso strTemp.Substring(0, 1) <> "#" Then
                        Dim str() As String = strTemp.Split(vbTab)

                        'create array of word
                        Dim kw() As KhmerWord = New KhmerWord(CInt(str(0).Trim) - 1) {}
                        'create word
                        For pos As Integer = 0 To kw.Length - 1
                            ' Word pos sits in field 2*pos+2 and its flag in 2*pos+3, so a count
                            ' of 2 reads fields 2,3 and 4,5. A line with fewer fields than its
                            ' count needs raises an index error, and CBool fails on flag text it
                            ' cannot convert.
                            kw(pos) = New KhmerWord(str(2 * pos + 2).Trim, CBool(str(2 * pos + 3)))
                        Next
                        ' Hashtable.Add throws on a key already present, so one duplicate key line
                        ' aborts the whole load.
                        khDicts.Add(str(1).Trim, kw)

                    End If
                Loop While Not strTemp Is Nothing
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " + filename + "> might have been changed. Please check again!!!")
            End If
        Catch ex As Exception

            Throw New Exception(ex.Message)
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

    Public Function getWordsFromChounnat(ByVal key As String) As KhmerWord()

        Try
            ' Indexing a Hashtable with a missing key yields Nothing, which is why no ContainsKey
            ' check comes before this cast.
            Dim kRootWord() As KhmerWord = CType(khDicts(key), KhmerWord())
            If Not kRootWord Is Nothing Then
                ' Sized for the case where every entry is flagged, then trimmed below.
                Dim kw() As KhmerWord = New KhmerWord(kRootWord.Length - 1) {}
                Dim i As Integer = 0
                For Each k As KhmerWord In kRootWord
                    If k.chDict Then
                        kw(i) = k
                        i += 1
                    End If
                Next
                If i <> 0 Then
                    ' Shrinks the array to the i entries actually copied; for flags True, False,
                    ' True, i is 2 and the array is cut to indices 0..1.
                    ReDim Preserve kw(i - 1)
                    Return kw
                End If
            End If

            ' Reached both when the key is absent and when it has no flagged entry, so callers
            ' cannot tell those two cases apart.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function


    Public Function existWordInChounnat(ByVal key As String, ByVal word As String) As Boolean

        Try
            If khDicts.ContainsKey(key) Then
                Dim kw() As KhmerWord = CType(khDicts(key), KhmerWord())
                For Each k As KhmerWord In kw
                    ' Requires both the flag and an exact, case-sensitive match of the word text.
                    If k.chDict AndAlso k.word = word Then
                        Return True
                    End If
                Next
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function

    Public Function existCEInChounnat(ByVal key As String) As Boolean

        Try
            If khDicts.ContainsKey(key) Then
                Dim kw() As KhmerWord = CType(khDicts(key), KhmerWord())
                For Each k As KhmerWord In kw
                    ' True as soon as one flagged entry exists under the key.
                    If k.chDict Then
                        Return True
                    End If
                Next
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function

    Public Function getWordsFromChAndRoyal(ByVal key As String) As KhmerWord()
        Dim kw() As KhmerWord = Nothing
        Try
            If khDicts.ContainsKey(key) Then
                kw = CType(khDicts(key), KhmerWord())
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' Returns the array held in the table itself, not a copy, so changing its elements changes
        ' the dictionary. Returns Nothing when the key is absent.
        Return kw


    End Function

    Public Function existWordInChAndRoyal(ByVal key As String, ByVal word As String) As Boolean

        Try
            If khDicts.ContainsKey(key) Then
                Dim kw() As KhmerWord = CType(khDicts(key), KhmerWord())
                For Each k As KhmerWord In kw
                    ' Unlike existWordInChounnat, this ignores the flag.
                    If k.word = word Then
                        Return True
                    End If
                Next
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function

    Public Function existCEInChAndRoyal(ByVal key As String) As Boolean

        Try
            Return khDicts.ContainsKey(key)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Function
    ''' <summary>
    ''' Returns True if any line, not just the first, trims to the fixed author comment text; the
    ''' scan stops at that line or at end of file.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim strTemp As String = ""

        Try
            Dim fs As StreamReader = File.OpenText(fileName)

            Do
                strTemp = fs.ReadLine

                If Not strTemp Is Nothing AndAlso strTemp <> "" AndAlso strTemp.Trim = "# Author : TordeTec Cambodia" Then
                    Exit Do
                End If
            Loop While (Not strTemp Is Nothing)
            fs.Close()

            ' True only when the loop left through Exit Do; reaching end of file leaves strTemp as
            ' Nothing and gives False.
            If Not strTemp Is Nothing AndAlso strTemp <> "" AndAlso strTemp.Trim = "# Author : TordeTec Cambodia" Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
