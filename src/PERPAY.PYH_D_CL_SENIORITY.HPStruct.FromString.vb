' Converts seniority records between fixed-width text lines and two marshaled record layouts, the
' HP layout and the QDBI layout, by passing them through unmanaged memory. Reading copies the line
' into an ANSI buffer padded to the layout size, then lets PtrToStructure fill each fixed-size
' field in declared order. Writing marshals the structure into a buffer, copies the raw bytes out
' and turns each byte back into one character through ByteArrayToString, so the text comes back at
' the layout's length. Every method shows a failure in a message box and then rethrows it as an
' ApplicationException carrying the same text.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
       
#Region "PYH_D_CL_SENIORITY LAYOUT"
    Partial Public Structure PYH_D_CL_SENIORITY

#Region "The HPStruct (Hp3000 internal data format)"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Builds a record from a fixed-width text line. The string is copied to unmanaged
            ''' memory as ANSI, one byte per character. The layout is then read from the start of
            ''' that buffer, so a shorter line is first padded with spaces to the layout's size. A
            ''' Nothing input gives a null pointer, PtrToStructure returns Nothing for it, and an
            ''' empty structure is returned.
            ''' </summary>
            Friend Function FromString(str As String) As PERPAY.PYH_D_CL_SENIORITY.HPStruct
                Try
                    ' Marshal.SizeOf(Me) is the unmanaged size of the layout. It sets both the
                    ' padding length and how many bytes PtrToStructure reads from the buffer.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A line longer than the layout is not cut. Its extra characters sit past the
                    ' bytes the layout reads and are ignored.
                    Dim strptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim retFromPtr As System.Object = System.Runtime.InteropServices.Marshal.PtrToStructure(strptr, Me.GetType)
                    ' A usable result comes back even when the pointer was null, so callers never
                    ' receive Nothing from this method.
                    FromString = If(retFromPtr Is Nothing, New PERPAY.PYH_D_CL_SENIORITY.HPStruct, CType(retFromPtr, PERPAY.PYH_D_CL_SENIORITY.HPStruct))
                    ' The buffer is freed only after PtrToStructure has copied its bytes into the
                    ' result's own arrays, so the returned value no longer depends on it.
                    Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                Catch ex As System.Exception
                    ' MsgBox is modal and holds the thread until dismissed. The rethrown exception
                    ' does not keep the original as its inner exception, so callers get its
                    ' message and stack trace only as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This size is used only for the Nothing case, where a line of that many
                    ' spaces stands in for an empty record.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim s As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so byte 65 gives
                        ' "A". Bytes 0 to 127 map to the same ASCII character, and the result
                        ' always has exactly one character per byte.
                        s.Append(Chr(b).ToString)
                    Next
                    Return s.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with no byte order mark, two
                    ' bytes per character. For example, "AB" becomes 41 00 42 00. That is twice as
                    ' many bytes as the one-byte-per-character buffers the other methods use. A
                    ' Nothing input makes GetBytes throw, and that exception ends up wrapped by
                    ' the handler below.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region "QDBI Structure"
        ''' <summary>
        ''' Sequential layout keeps the fields in declared order. Since every field is a character
        ''' array, there are no gaps between them. Reordering or resizing any field shifts every
        ''' later column of the line and changes the total length.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets 0 to 2 of the line; Ssn follows at 3 to 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime occupy offsets 12 to 35, eight characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PayPerBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PayPerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Position() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend JobCategory() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend JobFamily() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BuNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Location() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SalSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Range() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend MoYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend DaYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend HrDa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend SenHours() As Char
            ''' <summary>
            ''' Amounts such as Gross (offsets 145 to 156) and Net (157 to 168) are held as text
            ''' columns, not as numbers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Gross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Net() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Rate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Units() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend UnitType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PaySchedule() As Char
            ''' <summary>
            ''' The twenty one-character flags run from offset 197 (MiscFlag_1) to 216
            ''' (MiscFlag_20).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend MiscFlag_20() As Char
            ''' <summary>
            ''' Remarks covers offsets 217 to 232.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Remarks() As Char
            ''' <summary>
            ''' WorkCalendar covers offsets 233 to 236, the final bytes of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WorkCalendar() As Char

            ''' <summary>
            ''' Returns the Struct as a String.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The byte array is sized the same as the unmanaged block, so Marshal.Copy
                    ' below fills it exactly.
                    Dim array((Marshal.SizeOf(Me) - 1)) As Byte
                    Dim structureHandle As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' Each managed Char array is a separate object. StructureToPtr is what
                        ' lays the fields end to end in the unmanaged block, giving one flat run
                        ' of bytes.
                        Marshal.StructureToPtr(Me, structureHandle, True)
                        Marshal.Copy(structureHandle, array, 0, size)
                    Finally
                        ' The Finally frees the block even when marshaling or copying fails,
                        ' before the outer handler reports the error.
                        Marshal.FreeHGlobal(structureHandle)
                    End Try
                    ' Each byte becomes one character, so a record yields a line of the layout's
                    ' full length that FromString can read back.
                    AsString = ByteArrayToString(array)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads a QDBI line back into the layout under the same rules as the HP version. A
            ''' shorter input is first padded with spaces to 237 characters, the length AsString
            ''' produces. A Nothing input returns an empty structure.
            ''' </summary>
            Friend Function FromString(str As String) As PERPAY.PYH_D_CL_SENIORITY.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' For example, a 200-character line gains 37 trailing spaces to reach the
                    ' layout size, so the last columns read as blanks rather than as bytes beyond
                    ' the string.
                    Dim strptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim retFromPtr As System.Object = System.Runtime.InteropServices.Marshal.PtrToStructure(strptr, Me.GetType)
                    ' As in the HP version, this falls back to a new structure, so the method
                    ' never returns Nothing.
                    FromString = If(retFromPtr Is Nothing, New PERPAY.PYH_D_CL_SENIORITY.QDBIStruct, CType(retFromPtr, PERPAY.PYH_D_CL_SENIORITY.QDBIStruct))
                    ' Freed once PtrToStructure has copied the data out.
                    Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The blank-line length for a Nothing array comes from sQDBIInt, not from the
                    ' array.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim s As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' This is the same byte-to-character mapping as the HP version, giving one
                        ' character per byte through the ANSI code page.
                        s.Append(Chr(b).ToString)
                    Next
                    Return s.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' This returns two bytes per character in UTF-16, unlike the single-byte
                    ' buffers FromString and AsString work with.
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure
#End Region

End Class
