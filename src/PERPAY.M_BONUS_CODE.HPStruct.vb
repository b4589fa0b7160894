' Lays out the two fixed-width text forms of a bonus-code record, a host form (HPStruct) and a
' QDBI form (QDBIStruct), and converts each between a structure and a flat string. Both carry the
' same fields in the same order, but the QDBI form widens the first two fields and the last four,
' which gives 123 characters against 104. AsString marshals the structure into unmanaged memory
' and reads the bytes back as one character per byte. FromString goes the other way: it writes an
' ANSI copy of a padded string and reads a structure from it. Every method shows a message box
' before throwing, so a failure waits on the user before it reaches the caller.
Imports System
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY
    Partial Public Structure M_BONUS_CODE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' A VB Structure is laid out sequentially, and each ByValArray field is placed inline with
        ''' exactly SizeConst elements. The widths 2+2+6+30+8+30, then ten 1-wide flags, then four
        ''' 4-wide fields, add up to the 104-character record. Changing any SizeConst or the field
        ''' order moves every offset after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MbcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MbcYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MbcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MbcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MbcStubName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcDPFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcFteFactor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcManualFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcLoadPcFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRfuFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRfuFlag10() As Char
            ''' <summary>
            ''' The four trailing fields are 4 wide here but 8 wide in QDBIStruct. That accounts for
            ''' 16 of the 19 characters between 104 and 123; the wider MbcDiNo and MbcYrNo account
            ''' for the other 3.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbcAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbcAuditTime() As Char
            ''' <summary>
            ''' Marshals the structure into a buffer of Marshal.SizeOf bytes and copies it into a
            ''' managed array of the same length. ByteArrayToString then maps each byte to one
            ''' character, so the result is 104 characters long for this structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of SizeOf - 1 gives exactly
                    ' lSize elements, which is the count Marshal.Copy fills below.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, lSize)
                    Finally
                        ' The Finally frees the unmanaged buffer even when marshaling or copying
                        ' throws, and it runs before the outer Catch reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error text repeats the message and stack trace in a message box and then
                    ' in a new ApplicationException. The original exception is not attached as its
                    ' inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new record from str and leaves Me unchanged. StringToHGlobalAnsi converts
            ''' str to the ANSI code page, and PtrToStructure reads Marshal.SizeOf bytes from that
            ''' buffer. So a shorter str is first padded with spaces to one full record, 104
            ''' characters here.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens a string, so a str longer than 104 characters is
                    ' passed whole, and only its leading bytes are read into the fields.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                    ' Each fixed-width field is copied out of the ANSI buffer in declaration
                    ' order, so a character's position decides its field. For example, characters
                    ' 4 to 9 (zero-based) fill MbcCode.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim iStruct As HPStruct
                    ' PtrToStructure returns a boxed copy, which DirectCast unboxes into the
                    ' result. The Nothing branch yields a default structure whose array fields are
                    ' all Nothing.
                    If obj Is Nothing Then : iStruct = Nothing
                    Else : iStruct = DirectCast(obj, HPStruct)
                    End If
                    ' The ANSI buffer is released only after the structure has been copied out of
                    ' it.
                    Marshal.FreeHGlobal(ptr)
                    Return iStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Appends Chr of every byte, one character per byte, so the string is as long as the
            ''' array. A Nothing array instead yields a blank string as long as the marshaled size
            ''' of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New [String](Space(1), lSize)
                    Dim sBuff As New StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        sBuff.Append(Chr(b))
                    Next
                    Return sBuff.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character and GetBytes adds no
            ''' preamble. So a 104-character string gives 208 bytes, twice the record length of the
            ''' one-byte-per-character form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Has the same fields in the same order as HPStruct, but MbcDiNo is 3 wide, MbcYrNo 4, and
        ''' the four trailing fields 8 each, giving 3+4+6+30+8+30+10+32 = 123 characters. Because of
        ''' this, a record in one form cannot be read with the other form's structure.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend MbcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbcYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MbcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MbcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MbcStubName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcDPFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcFteFactor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcManualFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcLoadPcFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRetLoadCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRfuFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MbcRfuFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbcAuditTime() As Char
            ''' <summary>
            ''' Follows the same marshaling path as HPStruct.AsString, but yields a 123-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, lSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same rule as HPStruct.FromString: a shorter str is first padded with spaces to 123
            ''' characters, because a full QDBI record is read from the converted buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' As in HPStruct, a longer str is not cut, and only its first 123 bytes reach
                    ' the fields. Here characters 7 to 12 (zero-based) fill MbcCode, because the
                    ' first two fields are wider.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim iStruct As QDBIStruct
                    If obj Is Nothing Then : iStruct = Nothing
                    Else : iStruct = DirectCast(obj, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(ptr)
                    Return iStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Differs from the HPStruct version only in taking the length of the blank result for
            ''' a Nothing array from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New [String](Space(1), lSize)
                    Dim sBuff As New StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        sBuff.Append(Chr(b))
                    Next
                    Return sBuff.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses two bytes per character as in HPStruct, so 123 characters become 246 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
