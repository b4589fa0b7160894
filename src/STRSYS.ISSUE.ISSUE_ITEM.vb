' Adds hand-written members to the ISSUE and ISSUE_ITEM structures nested in STRSYS, both of which
' implement IMasterfileRetriever. ISSUE's private QDBIStruct gains two shared helpers, one turning
' bytes into a string and one turning a string into bytes. ISSUE_ITEM declares its record fields,
' a GetSize that reports the marshalled byte size of one of two shared layout instances chosen by
' a format name, and a constructor that creates its Tag and ExtraData holders. Every helper
' handles failure the same way: it shows a message box, then throws an ApplicationException naming
' the method, class and structure.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
#End Region

Partial Public Class STRSYS

#Region "  MPE ITEMS  "

#Region "   Manual_Code   "
    Partial Public Structure ISSUE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Maps each byte to one character with Chr, so a 5-byte array yields a 5-character
            ''' string, with no padding or trimming to the record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Computed before the null check, so the marshalled size is read on every
                    ' call, not only for a null array.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A null array gives a string of spaces as long as the marshalled
                        ' QDBIStruct, standing in for a blank record.
                        Return New String(Space(1), size)
                    End If
                    Dim returnString As New StringBuilder
                    For Each b As Byte In byteArray
                        returnString.Append(Chr(b))
                    Next
                    Return returnString.ToString

                Catch ex As Exception
                    ' The message box blocks until dismissed, and only then is the exception
                    ' thrown.
                    MsgBox("Error in " & _
                           "ByteArrayToString" & _
                           ".  Class>" & _
                           "STRSYS" & _
                           " and structure>" & _
                           "ISSUE" & _
                           ".  message>" & _
                           ex.Message.ToString & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' in its message, not as an inner exception.
                    Throw New ApplicationException("Error in " & _
                           "ByteArrayToString" & _
                           ".  Class>" & _
                           "STRSYS" & _
                           " and structure>" & _
                           "ISSUE" & _
                           ".  message>" & _
                           ex.Message.ToString & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces UTF-16 little-endian bytes, two per character, so "AB" becomes 41 00 42 00.
            ''' Passing that result to ByteArrayToString gives four characters, not the original
            ''' two.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    ' A null string makes GetBytes throw ArgumentNullException, which reaches the
                    ' handler below and is rethrown as an ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & _
                           "StringToByteArray" & _
                           ".  Class>" & _
                           "STRSYS" & _
                           " and structure>" & _
                           "ISSUE" & _
                           ".  message>" & _
                           ex.Message.ToString & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & _
                           "StringToByteArray" & _
                           ".  Class>" & _
                           "STRSYS" & _
                           " and structure>" & _
                           "ISSUE" & _
                           ".  message>" & _
                           ex.Message.ToString & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
    Partial Public Structure ISSUE_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the String constructor runs, because a structure's
        ''' default construction leaves reference fields unset.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String
        Public IsNo As String
        Public Zero As String
        Public RefDiNo1 As String
        Public RefWhNo1 As String
        Public RefYrNo1 As String
        Public IsNo1 As String
        Public LineNo As String
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkYrNo As String
        Public SkNo As String
        Public SiDist As String
        Public SiteNo As String
        Public PlNo As String
        Public OrderAmt As Double
        Public UnitPrice As Double
        Public Surcharge As Double
        Public AddCharge As Double
        Public Acctclass As String
        Public WhScPer As Double
        Public WhScAcctclass As String
        Public ScScPer As Double
        Public ScScAcctclass As String
        Public SkScPer As Double
        Public SkScAcctclass As String
        Public CreditAmt As Double
        Public CancelAmt As Double
        Public Status As String
        Public DateAdded As DateTime
        Public DateChged As DateTime
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public RfuData As String
        ''' <summary>
        ''' Returns a byte count from Marshal.SizeOf on a shared instance, not from the fields of
        ''' this record.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in " & _
                               "GetSizeQDBI" & _
                               ".  Class>" & _
                               "STRSYS" & _
                               " and structure>" & _
                               "ISSUE_ITEM" & _
                               ".  message>" & _
                               ex.Message.ToString & _
                               "<stacktrace>" & _
                               ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in " & _
                               "GetSizeQDBI" & _
                               ".  Class>" & _
                               "STRSYS" & _
                               " and structure>" & _
                               "ISSUE_ITEM" & _
                               ".  message>" & _
                               ex.Message.ToString & _
                               "<stacktrace>" & _
                               ex.StackTrace.ToString)
                    End Try
                ' Any other name, including an empty one, selects the HPStruct layout, so a
                ' misspelt format name gives the HP size without raising an error.
                Case Else
                    Try
                        Return Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in " & _
                               "GetSizeMPE" & _
                               ".  Class>" & _
                               "STRSYS" & _
                               " and structure>" & _
                               "ISSUE_ITEM" & _
                               ".  message>" & _
                               ex.Message.ToString & _
                               "<stacktrace>" & _
                               ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in " & _
                               "GetSizeMPE" & _
                               ".  Class>" & _
                               "STRSYS" & _
                               " and structure>" & _
                               "ISSUE_ITEM" & _
                               ".  message>" & _
                               ex.Message.ToString & _
                               "<stacktrace>" & _
                               ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Each of these shared instances exists only so GetSize can ask Marshal.SizeOf for its
        ''' layout's size. Both are created once per type, not once per record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is there only so the structure can have an explicit constructor, since
        ''' Visual Basic structures cannot declare a parameterless one. Its value is not read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ' Starts empty; keys are strings and values are untyped objects.
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure
#End Region    '   Manual_Code   

#End Region

End Class
