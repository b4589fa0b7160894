''' <summary>
''' This code module holds major classes and various other data
''' structures for database access.
''' </summary>

Friend Module _0SupportRoutines
    ''' <summary>
    ''' Only pads and never truncates, so longer strings come back unchanged. A Nothing input or a
    ''' negative length returns Nothing.
    ''' </summary>
    Public Function MakeStringProperLength(ByVal theString As String, ByVal TotalLength As Integer, Optional ByVal PadRight As Boolean = True) As String
        Try
            If PadRight Then
                Return theString.PadRight(TotalLength)
            Else
                Return theString.PadLeft(TotalLength)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gets a string of fixed length from an existing string by either truncating
    ''' or padding to fit. If the string is null, it is assumed the padding
    ''' character is desired in the result at that length. If the padding character
    ''' is chr(0), a space is used instead.
    ''' </summary>
    ''' <param name="theString">The original string.</param>
    ''' <param name="totalLength">The desired length of <paramref name="theString"/>.</param>
    ''' <param name="paddingChar">The character to add to <paramref name="theString"/> to
    ''' pad it up to the desired length.</param>
    ''' <param name="PadRight">If True (the default) the padding characters are added
    ''' on the <em>right</em> of <paramref name="theString"/>.</param>
    ''' <returns>A string with length <paramref name="totalLength"/>.</returns>
    ''' <remarks>Use this function to properly pad strings with non-blank character. 
    ''' Otherwise, use standard <c>String.PadLeft</c> and <c>String.PadRight</c> functions.</remarks>
    Public Function GetFixedLengthString(ByVal theString As String, ByVal totalLength As Integer, ByVal paddingChar As String, _
     Optional ByVal PadRight As Boolean = True) As String
        ' With a space as padding, the later replacement leaves spaces as they are, so the result
        ' is plain space padding.
        If paddingChar = Chr(0) Then paddingChar = CChar(Space(1))   'needs to be a real character
        ' Only the first character of paddingChar is used.
        Dim pad As Char = CChar(paddingChar)
        If theString Is Nothing Then
            ' Nothing input yields a field made only of pad characters. Example: length 3, pad "*"
            ' gives "***".
            Return New String(pad, totalLength)
        End If
        Dim returnString As String = Nothing
        Try
            If (theString.Length >= totalLength) Then

                ' Over-long input keeps its leftmost characters whatever PadRight says. Example:
                ' "ABCDEF", length 4 gives "ABCD".
                Return theString.Substring(0, totalLength)

            ElseIf PadRight Then
                returnString = theString.PadRight(totalLength)
            Else
                returnString = theString.PadLeft(totalLength)
            End If
            ' Every space becomes paddingChar, including spaces already inside theString, not just
            ' the added padding. Example: "A B", length 5, pad "0" gives "A0B00".
            For i As Integer = 0 To returnString.Length - 1
                If Mid(returnString, i + 1, 1) = Space(1) Then Mid(returnString, i + 1, 1) = paddingChar
            Next
        Catch ex As Exception
            ' If building the string fails, the result falls back to a string made only of pad
            ' characters.
            returnString = New String(pad, totalLength)
        End Try

        Return returnString

    End Function

    ''' <summary>
    ''' Gets a string of fixed length from an existing string by either truncating
    ''' or padding to fit. If the string is null, it is assumed the padding
    ''' character is desired in the result at that length.
    ''' </summary>
    ''' <param name="theNumber">The original number, treated as a string.</param>
    ''' <param name="totalLength">The desired length of <paramref name="theNumber"/>.</param>
    ''' <param name="paddingChar">The character to add to <paramref name="theNumber"/> to
    ''' pad it up to the desired length.</param>
    ''' <param name="PadRight">If True (the default) the padding characters are added
    ''' on the <em>right</em> of <paramref name="theNumber"/>.</param>
    ''' <returns>A string with length <paramref name="totalLength"/>.</returns>
    ''' <remarks>Use this function to properly pad strings with non-blank character. 
    ''' Otherwise, use standard <c>String.PadLeft</c> and <c>String.PadRight</c> functions.</remarks>
    Public Function GetFixedLengthString(ByVal theNumber As Integer, ByVal totalLength As Integer, ByVal paddingChar As String, _
     Optional ByVal PadRight As Boolean = True) As String

        ' The number is padded as its decimal text. Example: 42, length 5, pad "0", PadRight False
        ' gives "00042".
        Return GetFixedLengthString(CStr(theNumber), totalLength, paddingChar, PadRight)

    End Function


End Module
''' <summary>
''' This custom attribute purpose is to let you specify the length of a character array
''' for a string in case the field is an array and doesn't specify length when declared
''' i.e. with character(length).
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class ArraySizeAttribute
    Inherits Attribute


    Public ReadOnly Property ArraySize() As Integer
        Get
            Return _ArraySize
        End Get
    End Property
    Private _ArraySize As Integer

    ''' <summary>
    ''' The size is stored as given, with no range check.
    ''' </summary>
    Public Sub New(ByVal arraySize As Integer)
        _ArraySize = arraySize
    End Sub

End Class
