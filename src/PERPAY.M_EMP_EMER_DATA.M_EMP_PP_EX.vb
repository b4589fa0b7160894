' Converts a fixed-layout record to and from a string in which each character stands for one byte,
' and reports record sizes for M_EMP_PP_EX by format name. AsString marshals the QDBI structure
' into unmanaged memory, copies the bytes out, and turns them into characters through
' ByteArrayToString. FromString goes the other way: it marshals the string to ANSI and reads a new
' structure back from that memory. GetSize chooses between the QDBI and HP layouts and measures
' shared instances of them. Each routine that can fail shows a message box and then throws an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices


Partial Public Class PERPAY

    Partial Public Structure M_EMP_EMER_DATA

#Region "INTERNAL STRUCTURES NOT FOR PUBLIC USE IN DB MASTERFILE CONTROLLERS"

#Region "QDBI"

        Partial Private Structure QDBIStruct


            ''' <summary>
            ''' The result has one character per byte of the marshaled record, so its length equals
            ''' Marshal.SizeOf of the structure. For example, the bytes 72 and 73 become "HI".
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iRecLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim tmpArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim tmpIntPtr As IntPtr

                    ' The block is sized to exactly the record length, and Marshal.Copy reads that
                    ' same count back into tmpArray.
                    tmpIntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iRecLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, tmpIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(tmpIntPtr, tmpArray, 0, iRecLen)
                    Finally
                        ' Finally releases the unmanaged block whether or not StructureToPtr or
                        ' Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(tmpIntPtr)
                    End Try
                    AsString = ByteArrayToString(tmpArray)

                Catch ex As Exception
                    ' The original exception is not attached as InnerException; only its message
                    ' and stack trace reach the caller, as text inside the new exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' PtrToStructure reads a full record from the ANSI copy of str, so a shorter str is
            ''' first padded with spaces to the record size in characters. The result is returned
            ''' and Me is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim iRecLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim tmpIntPtr As IntPtr

                    ' PadRight only lengthens the string, so input longer than the record is
                    ' passed through in full, and PtrToStructure reads just the first iRecLen
                    ' bytes of it. With a 10-byte record, "AB" becomes "AB" followed by eight
                    ' spaces.
                    tmpIntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iRecLen)))
                    ' The structure is built from the unmanaged copy by its runtime type. The new
                    ' value is the function result, which the caller has to assign.
                    FromString = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(tmpIntPtr, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(tmpIntPtr)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields a string of spaces whose length is the marshaled size of
            ''' sQDBIInt, so callers still get a full-length record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim strSize As Integer

                Try
                    strSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), strSize)
                        Exit Function
                    End If

                    Dim strResult As New System.Text.StringBuilder
                    For Each b As [Byte] In byteArray
                        ' Chr maps each byte to a character. Bytes 0 to 127 keep the same code, so
                        ' ASCII content survives unchanged.
                        strResult.Append(Chr(b))
                    Next
                    ByteArrayToString = strResult.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian without a byte order mark, two bytes per
            ''' character, so "AB" becomes the four bytes 65, 0, 66, 0.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region 'qdbi

#End Region 'internal non public structures in master controller

    End Structure

    Partial Public Structure M_EMP_PP_EX
        Implements IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' The constructor creates this dictionary; a structure made with its default value has
        ''' Nothing here.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public Street As String
        Public StreetX As String
        Public City As String
        Public State As String
        Public ZipCode As String
        Public CitCountry As String
        ''' <summary>
        ''' VBFixedArray(2) gives bounds 0 to 2, so three elements are marshaled.
        ''' </summary>
        <ArraySize(2), VBFixedArray(2)> Public LcLangCode() As String 'numeric>2
        Public RetMemberNo As String
        Public BtpAcpFlag As String
        Public BtpCStatus As String
        Public BtpEntryDate As Date
        Public BtpExitDate As Date
        Public BtpExpYears As String
        Public BtpEvalScore As String
        Public MdFlag As String
        Public Rffu As String
        ''' <summary>
        ''' VBFixedArray(3) gives bounds 0 to 3, so four elements are marshaled.
        ''' </summary>
        <ArraySize(3), VBFixedArray(3)> Public MdDi() As String 'numeric>2
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AddtlAreaCode As Integer
        Public AddtlPhoneNo As Integer

        ''' <summary>
        ''' The two shared instances serve only as samples whose marshaled sizes GetSize measures,
        ''' one per layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' dummy is never read. The constructor allocates Tag, ExtraData and both arrays, which the
        ''' default structure value leaves as Nothing, and it sizes the arrays to match their
        ''' VBFixedArray bounds.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim LcLangCode(2)
            ReDim MdDi(3)
        End Sub

#Region "PUBLIC STRUCTURES ARE NOT NEEDED BY THE DB MASTERFILE CONTROLLERS OF EITHER SCDDB or QDDB"


        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The match ignores case and surrounding spaces, so " qdbi " selects QDBI. Any other
            ' text, including an empty string or Nothing, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

#End Region

    End Structure

End Class
