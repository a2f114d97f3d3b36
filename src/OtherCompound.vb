Imports System.IO
Imports System.Collections
''' <summary>
''' Loads a name list, one entry per line, into a table where only the presence of a key matters;
''' each value is just True.
''' </summary>
Public Class OtherCompound
    Public list As Hashtable
    Public Sub New(ByVal filename As String)
        Dim strText As String = ""
        Dim fs As StreamReader = Nothing

        list = New Hashtable
        Try
            If checkHeader(filename) Then
                fs = File.OpenText(filename)
                strText = ""
                Do
                    strText = fs.ReadLine

                    ' The # test looks at the untrimmed first character, so a comment line with
                    ' leading spaces is stored as an entry. Stored keys are trimmed, so lookups
                    ' must pass trimmed text, and the Nothing returned at end of file compares
                    ' equal to "" and is skipped.
                    If strText <> "" AndAlso strText.Substring(0, 1) <> "#" Then
                        ' A duplicate name makes Add throw, which aborts the whole load.
                        list.Add(strText.Trim, True)
                    End If
                Loop While Not strText Is Nothing
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " + filename + "> might have been changed. Please check again!!!")
            End If
        Catch ex As Exception

            Throw New Exception(ex.Message)
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub
    'check weather a file is our talritec file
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

            If Not strTemp Is Nothing AndAlso strTemp <> "" AndAlso strTemp.Trim = "# Author : TordeTec Cambodia" Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
