' Converts the record structures to and from fixed-length strings by marshaling them through
' unmanaged memory, and reports the marshaled size of the FTE table record in either of two
' layouts. AsString marshals a QDBIStruct into bytes and turns each byte into one character, while
' FromString pads a string to the structure's size and reads a structure back from ANSI memory.
' Each failure shows a message box and is rethrown as an ApplicationException carrying the
' original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Partial Public Class PERPAY
    Partial Structure M_FREEZE_SSR
        Implements IMasterfileRetriever

#Region "FromString"
        Partial Private Structure QDBIStruct


#Region "AsString"
            ''' <summary>
            ''' Allocates unmanaged memory of the marshaled size, marshals this structure into it,
            ''' copies it to a managed array and maps each byte to one character, so the result has
            ''' as many characters as the structure has bytes.
            ''' </summary>
            Friend Function AsString() As String
                Dim strRet As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, iSize)
                    Finally
                        ' Freeing in Finally releases the block even when marshaling or copying
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    strRet = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return strRet
            End Function
#End Region

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retVal As New QDBIStruct()
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Space padding makes the ANSI buffer at least as long as the structure; for a
                    ' 40-byte structure, "ABC" becomes "ABC" plus 37 spaces. Longer strings are
                    ' not cut, and characters past the structure's size are not read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' The text must follow this type's byte layout field by field.
                    retVal = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function
#Region "ByteArrayToString"
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With no bytes, returns spaces as long as the marshaled QDBI structure.
                        Return New String(Microsoft.VisualBasic.Space(1), iSize)
                    Else
                        Dim sb As New Text.StringBuilder
                        For Each i As Byte In byteArray
                            ' Chr maps byte values above 127 through the current ANSI code page,
                            ' matching the ANSI conversion in FromString.
                            sb.Append(Chr(i))
                        Next
                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

#Region "StringToByteArray"
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Gives UTF-16 bytes, two per character, unlike the one-character-per-byte
                    ' form ByteArrayToString produces.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_FREEZE_SSR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
#End Region
    End Structure
    Partial Structure M_FTE_TABLE
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'Start FTE variables
        Public FteDiNo As String
        Public FteCode As String
        ''' <summary>
        ''' The constructor gives each of these arrays 20 elements, indexes 0 to 19.
        ''' </summary>
        <ArraySize(19)> Public FteFromPer() As Double '9(10)
        <ArraySize(19)> Public FteToPer() As Double '9(10)
        <ArraySize(19)> Public FteAllowed() As Double '9(10)
        Public FteAuditId As String
        Public FteAuditDate As Date
        Public FteAuditTime As Integer
        'End FTE variables
        Private Shared sHPInt As New HPStruct()
        ''' <summary>
        ''' Default instances that GetSize measures, so no instance is built per call.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this one takes an argument; it
        ''' creates the objects and arrays a default value leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim FteFromPer(19)
            ReDim FteToPer(19)
            ReDim FteAllowed(19)
        End Sub

#Region "GetSize"
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim I As Integer
            ' Trimmed and upper-cased, so " qdbi" selects QDBI; anything else, empty included,
            ' selects the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    I = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    I = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return I
        End Function
#End Region

    End Structure
End Class
