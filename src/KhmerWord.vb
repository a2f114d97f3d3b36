''' <summary>
''' Plain holder for a word plus an optional part-of-speech character, frequency and flag. Each
''' constructor sets only some fields, and the rest keep their defaults of Char zero, 0 and False.
''' </summary>
Public Class KhmerWord
    Protected w As String
    Protected P As Char
    Protected f As Int32
    ''' <summary>
    ''' Backs chDict; the dictionary's "Chounnat" lookups keep only entries where it is True.
    ''' </summary>
    Protected ch As Boolean


    ''' <summary>
    ''' Used by the dictionary loader, so entries built there always have POS and frequency left at
    ''' their defaults.
    ''' </summary>
    Public Sub New(ByVal word As String, ByVal inChDict As Boolean)
        w = word
        ch = inChDict
    End Sub

    Public Sub New(ByVal word As String, ByVal POS As Char)
        w = word
        P = POS
    End Sub

    Public Sub New(ByVal word As String, ByVal frequency As Int32)
        w = word
        f = frequency
    End Sub

    Public Sub New(ByVal word As String, ByVal POS As Char, ByVal frequency As Int32)
        w = word
        P = POS
        f = frequency
    End Sub

    Public Property word() As String
        Get
            Return w
        End Get
        Set(ByVal Value As String)
            w = Value
        End Set
    End Property

    Public Property POS() As Char
        Get
            Return P
        End Get
        Set(ByVal Value As Char)
            P = Value
        End Set
    End Property

    Public Property frequency() As Int32
        Get
            Return f
        End Get
        Set(ByVal Value As Int32)
            f = Value
        End Set
    End Property
    Public Property chDict() As Boolean
        Get
            Return ch
        End Get
        Set(ByVal Value As Boolean)
            ch = Value
        End Set
    End Property

End Class
