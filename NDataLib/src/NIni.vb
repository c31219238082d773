''' <summary>
''' INI file in Shift_JIS (code page 932), as written by Japanese Windows. The file is read once
''' by the constructor; every SetIniString writes the whole file through at once. Sections and
''' keys are found whatever their case; a missing file, section or key gives the default.
''' </summary>
Public Class NIni

    Private _Path As String
    Private _Lines As List(Of String)
    Private Shared ReadOnly _Enc As Encoding = Encoding.GetEncoding(932)

    ''' <summary>
    ''' A file that cannot be read is taken as empty; it is made by the first SetIniString.
    ''' </summary>
    Public Sub New(ByVal IniPath As String)
        _Path = IniPath
        _Lines = New List(Of String)
        Try
            Using sr As New StreamReader(New FileStream(IniPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), _Enc)
                Do While sr.Peek >= 0
                    _Lines.Add(sr.ReadLine())
                Loop
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetIniString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        If _Lines Is Nothing Then Return DefaultValue
        Dim Last As Integer
        Dim i As Integer = FindKey(_Lines, Section, Key, Last)
        If i < 0 Then Return DefaultValue
        Return _Lines(i).Substring(_Lines(i).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>
    ''' Returns False, leaving file and memory as they were, when the file cannot be written or
    ''' the instance is closed.
    ''' </summary>
    Public Function SetIniString(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        Try
            Dim Lines As New List(Of String)(_Lines)
            Dim Last As Integer
            Dim i As Integer = FindKey(Lines, Section, Key, Last)
            If i >= 0 Then
                Lines(i) = Key & "=" & Value
            ElseIf Last >= 0 Then
                Lines.Insert(Last + 1, Key & "=" & Value)
            Else
                Lines.Add("[" & Section & "]")
                Lines.Add(Key & "=" & Value)
            End If
            Using sw As New StreamWriter(New FileStream(_Path, FileMode.Create, FileAccess.Write), _Enc)
                For Each s As String In Lines
                    sw.Write(s & vbCrLf)
                Next
            End Using
            _Lines = Lines
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Close()
        _Lines = Nothing
    End Sub

    ''' <summary>
    ''' Index of the key's line, or -1. Last gets the index of the section's last non-blank line
    ''' (-1 when the section is missing), after which a new key goes.
    ''' </summary>
    Private Shared Function FindKey(ByVal Lines As List(Of String), ByVal Section As String, ByVal Key As String, ByRef Last As Integer) As Integer
        Dim InSection As Boolean = False
        Last = -1
        For i As Integer = 0 To Lines.Count - 1
            Dim s As String = Lines(i).Trim()
            If s.StartsWith("[") Then
                If InSection Then Exit For
                InSection = String.Equals(s, "[" & Section & "]", StringComparison.OrdinalIgnoreCase)
                If InSection Then Last = i
            ElseIf InSection And s <> "" Then
                Last = i
                Dim p As Integer = s.IndexOf("="c)
                If p > 0 AndAlso String.Equals(s.Substring(0, p).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

End Class
