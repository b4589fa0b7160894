' Converts fixed-width record text to and from marshaled structures for two retirement masterfile
' records. D_STRS_TRANS nests a QDBIStruct with helpers that copy padded text into unmanaged
' memory and read it back as the structure, and that turn bytes into text and text into bytes.
' D_UT_RET_DETAIL holds the public fields of one detail record, plus shared HP and QDBI layout
' instances whose marshaled sizes GetSize returns for a named format. Each helper shows a message
' box and then rethrows any failure as an ApplicationException.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Reflection

Partial Public Class RETSYS
#Region "Structure Definitions"
#Region "Masterfile RETSYS - D_STRS_TRANS"
#Region "Retiree Transaction Master"
    Partial Public Structure D_STRS_TRANS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The text is copied into unmanaged memory as ANSI, one byte per character, and that
            ''' block is read back as a QDBIStruct. The structure's field layout therefore decides
            ''' which characters land in which field.
            ''' </summary>
            Friend Shadows Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim rtnSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing input is passed on as it is, without padding. For example, a
                    ' 10-character string with a marshaled size of 12 gets two trailing spaces.
                    Dim tempstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(rtnSize)))
                    ' The text is padded with spaces to at least the marshaled size of QDBIStruct,
                    ' because PtrToStructure reads that many bytes from the copy.
                    Dim p As QDBIStruct = CType(Marshal.PtrToStructure(tempstr, Me.GetType()), QDBIStruct)
                    ' The returned structure is a managed copy, so the unmanaged block can be
                    ' released before returning it.
                    Marshal.FreeHGlobal(tempstr)
                    Return p
                Catch ex As Exception
                    ' The message shows the original message and stack trace as text. The new
                    ' exception does not carry the original as its inner exception.
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Nothing yields a string of spaces as long as the QDBI layout. Otherwise each byte
            ''' becomes one character through Chr, so the output length equals the byte count. For
            ''' example, bytes {65, 66} give "AB".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim rtnSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), rtnSize)
                    Else
                        Dim tempString As String = ""
                        For Each bite In byteArray
                            tempString += Chr(bite).ToString
                        Next
                        Return tempString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The text is encoded as UTF-16 little-endian, two bytes per character. For example,
            ''' "AB" gives {65, 0, 66, 0}, so the result is twice the string length.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
#End Region
#End Region

#Region "Masterfile RETSYS - D_UT_RET_DETAIL"
#Region "UT Retirement Detail File"
    Partial Public Structure D_UT_RET_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public UtrdSsn0 As String
        Public UtrdSsn As String
        Public UtrdSsn02 As String
        Public UtrdSsn2 As String
        Public UtrdRepYear As String
        Public UtrdRepMonth As String
        Public UtrdWrNo As String
        Public UtrdDiNo As String
        Public UtrdSeqNo As Integer
        Public UtrdRetAcctCode As String
        Public UtrdServMonth As String
        Public UtrdServYear As String
        Public UtrdRetPayCode As String
        Public UtrdPayGross As Double
        Public UtrdAdjGross As Double
        Public UtrdTaxGross As Double
        Public UtrdRetContCode As String
        Public UtrdRetContAmt As Double
        Public UtrdBoContAmt As Double
        Public UtrdRetTsAmt As Double
        Public UtrdRate As Double
        Public UtrdUnits As Double
        Public UtrdRetSystem As String
        Public UtrdVdNo As String
        Public UtrdFund As String
        Public UtrdExemptFlag As String
        Public UtrdOther401k As String
        Public UtrdUsrsType As String
        Public UtrdEeTs As String
        Public UtrdAuditId As String
        Public UtrdAuditDate As DateTime
        Public UtrdAuditTime As Integer

        ''' <summary>
        ''' These shared instances are only used to measure the marshaled size of each layout in
        ''' GetSize.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The parameter is never read, and any value initialises Tag and ExtraData. A structure
        ''' made by default or by a parameterless New leaves both Nothing and every field at its
        ''' default value.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' For example, " qdbi " becomes "QDBI" and selects the QDBI size, while "HP" or an empty
        ''' string selects the HP size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' This is a match on "QDBI" after Trim and UCase. Any other value, including Nothing,
            ' returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The GetSizeQDBI and GetSizeMPE labels in the messages show which branch
                    ' failed. The MPE label belongs to the HP size branch.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region
#End Region
#End Region
End Class
