''' <summary>
''' Holds one path's description, space-separated tags, pending action with its date and system tag;
''' new entries start as a Remind action on a newFile, stamped now, and the tag methods edit tag
''' word by word.
''' </summary>
Public Class ClsFileDesc
    Public path As String
    Public desc As String
    Public tag As String
    Public actionDate As DateTime
    Public action As ActionType
    Public addedDate As DateTime
    Public systemTag As SystemTag
    Public isDirectory As Boolean
    Public flag As Boolean
    Sub New(ByVal _path As String, ByVal _actiondate As DateTime)
        path = _path
        actionDate = _actiondate
        action = ActionType.Remind
        systemTag = SystemTag.newFile
        addedDate = Now()
        desc = ""
        tag = ""
    End Sub
    ''' <summary>
    ''' Does nothing if name is already a word; a trailing space left by removeTag is reused, so "b
    ''' " plus "c" gives "b c".
    ''' </summary>
    Public Sub addTag(ByVal name As String)
        For Each t As String In tag.Split(" "c)
            If t = name Then Exit Sub
        Next
        If tag.Length = 0 Then
            tag = name
        ElseIf tag.Substring(tag.Length - 1, 1) = " " Then
            tag = tag & name
        Else
            tag = tag & " " & name
        End If
    End Sub
    ''' <summary>
    ''' Keeps every other word followed by a space, so "a b" minus "a" becomes "b "; an empty tag
    ''' becomes " ".
    ''' </summary>
    Public Sub removeTag(ByVal name As String)
        Dim s As String = ""
        For Each t As String In tag.Split(" "c)
            If t <> name Then
                s = s & t & " "
            End If
        Next
        tag = s
    End Sub

    ''' <summary>
    ''' True only if each term appears, case-insensitively, in path, desc or tag; an empty array
    ''' gives True.
    ''' </summary>
    Public Function isStringFound(ByVal strs() As String) As Boolean
        For Each s As String In strs
            If path.IndexOf(s, StringComparison.OrdinalIgnoreCase) <> -1 Then
                Continue For
            ElseIf desc.IndexOf(s, StringComparison.OrdinalIgnoreCase) <> -1 Then
                Continue For
            ElseIf tag.IndexOf(s, StringComparison.OrdinalIgnoreCase) <> -1 Then
                Continue For
            Else
                Return False
            End If
        Next
        Return True
    End Function
End Class
Public Enum SystemTag
    normal
    newFile
    deletedFile
End Enum
Public Enum ActionType
    Remind
    RecycleBin
    Delete
End Enum
