''' <summary>
''' Holds a display name, an integer ID exposed as ItemData, and two optional strings exposed as
''' Str1 and StrData2; the constructors fill progressively more of these. ToString returns only the
''' name, so controls that display objects through ToString, such as list and combo boxes, show the
''' name while the ID and strings travel with the item. Name defaults to an empty string and ID to
''' 0, while the strings default to Nothing.
''' </summary>
Public Class NLstItem

    Private _Name As String = ""
    Private _Str1 As String
    Private _Str2 As String
    Private _ID As Integer = 0

    Sub New()

    End Sub

    Sub New(ByVal Name As String, ByVal ID As Integer)

        _Name = Name
        _ID = ID

    End Sub

    Sub New(ByVal Name As String, ByVal ID As Integer, ByVal Str As String)

        _Name = Name
        _ID = ID
        _Str1 = Str

    End Sub

    Sub New(ByVal Name As String, ByVal ID As Integer, ByVal String1 As String, ByVal String2 As String)

        _Name = Name
        _ID = ID
        _Str1 = String1
        _Str2 = String2

    End Sub

    Public Property Str1() As String
        Get

            Return _Str1

        End Get

        Set(ByVal Value As String)

            _Str1 = Value

        End Set
    End Property

    Public Property StrData2() As String
        Get

            Return _Str2

        End Get

        Set(ByVal Value As String)

            _Str2 = Value

        End Set
    End Property

    Public Property Name() As String
        Get

            Return _Name

        End Get

        Set(ByVal Value As String)

            _Name = Value

        End Set
    End Property

    Public Property ItemData() As Integer
        Get

            Return _ID

        End Get

        Set(ByVal Value As Integer)

            _ID = Value

        End Set
    End Property

    Overrides Function ToString() As String
        Return _Name
    End Function

End Class
