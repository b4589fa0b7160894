' Maps fixed-width text records to two marshaled structures and back, so a record string can be
' split into named character fields and rebuilt from them. HPStruct and QDBIStruct each lay out
' their fields as fixed-length ByValArray character arrays, giving records of 150 and 188 one-byte
' characters. AsString copies a structure into unmanaged memory and turns each byte into one
' character through ByteArrayToString. FromString pads a string to the record length, copies it
' out as ANSI and reads it back as a new structure. Every method reports a failure in a message
' box and then raises an ApplicationException carrying the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETBase.TELTANORNetCodingToolsModule
Imports LorroZo.QSSNETShared
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class GLDSYS
    Partial Public Structure WARRANT : Implements IMasterfileRetriever
#Region "Methods"
        ''' <summary>
        ''' Fields are marshaled in declaration order, so each SizeConst fixes both a field's width
        ''' and the offset of every later field. For example, No takes bytes 0 to 7, DiNo 8 to 9,
        ''' YrNo 10 to 11 and DatePaid 12 to 15, and the widths add up to 150. Changing any width or
        ''' the order shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend VeNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend Ssn As Char()
            ''' <summary>
            ''' Name spans bytes 38 to 67, so a source string with more than 30 characters of name
            ''' text spills into Amount at bytes 68 to 75.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Amount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ReissueNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ProcessDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ProcessId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ProcessTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefYr As Char()
            ''' <summary>
            ''' RefNo is the last field, bytes 144 to 149, which ends the record at 150 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend RefNo As Char()

            ''' <summary>
            ''' Returns the record text by writing the fields back to back, one byte per character,
            ''' so the result is 150 characters long and matches the offsets above. FromString turns
            ''' such a string back into a structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'declare variables
                    Dim Size As Integer
                    Dim Buffer As Byte()
                    Dim Ptr As IntPtr

                    'set the variables
                    Size = Marshal.SizeOf(Me)
                    ' The buffer is sized to exactly the marshaled size, so Marshal.Copy below
                    ' fills it completely.
                    ReDim Buffer(Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block is only a staging area between the structure and the
                    ' byte buffer. It is released in the Finally below even when marshaling
                    ' throws.
                    Ptr = Marshal.AllocHGlobal(Size)

                    'copy to the allocated unmanaged memory, the contents of this instantiation of the UDT stored as a Byte array
                    Try
                        ' StructureToPtr writes each character array into its fixed slot in the
                        ' block, one byte per character.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Buffer, 0, Size)

                        'free the allocated memory
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try

                    'will copy a byte array to a string
                    Return (ByteArrayToString(Buffer))
                Catch ex As Exception
                    ' The error is shown to the user first and then raised as a new
                    ' ApplicationException. Only the original message and stack trace text are
                    ' passed on, not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new structure from a record string and leaves this instance unchanged; the
            ''' instance supplies only its type and marshaled size. A string longer than 150
            ''' characters is not padded, and only its first 150 bytes are read, so the rest is
            ''' dropped.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    'declare variables
                    Dim Size As Integer
                    Dim pArray As IntPtr
                    Dim UDT As HPStruct

                    'set the variables
                    Size = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character plus a terminating
                    ' zero. A shorter str is padded with spaces to the record length, 150 characters
                    ' here, because PtrToStructure reads that many bytes.
                    pArray = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure slices the ANSI bytes into the fields by their declared
                    ' widths, so zero-based characters 28 to 37 of str land in Ssn.
                    UDT = Marshal.PtrToStructure(pArray, Me.GetType)

                    'free the allocated memory
                    Marshal.FreeHGlobal(pArray)
                    ' The unmanaged copy is already freed at this point; the returned structure
                    ' holds its own managed arrays filled by PtrToStructure.
                    Return UDT

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts each byte to one character with Chr, so the string is exactly as long as
            ''' the array. For a Nothing array it instead returns a run of spaces as long as the
            ''' marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    'declare variables
                    Dim Length As Integer
                    Dim UDTstr As New StringBuilder

                    'set the variables
                    Length = Marshal.SizeOf(sHPInt)

                    'test if arry is empty
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Length)
                    End If

                    'loops through array, putting each byte as the appropriate character into the StringBuilder
                    For Each ch As Byte In byteArray
                        ' Chr maps bytes 0 to 127 to the same ASCII characters. Bytes above 127
                        ' are mapped through the system's ANSI code page, which is what makes them
                        ' match the ANSI conversion in FromString.
                        UDTstr.Append(Chr(ch))
                    Next

                    'return the completed string
                    Return (UDTstr.ToString)

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 little-endian, two bytes per character, so a
            ''' 150-character record becomes 300 bytes. This differs from the one-byte-per-character
            ''' form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Uses the same layout scheme as HPStruct, but several fields differ in width. DiNo is 3,
        ''' YrNo is 4, Amount is 16 and Ssn is 9, while DatePaid, DateStamp, AuditDate, AuditId,
        ''' AuditTime, ProcessDate and ProcessTime are 8 each. The widths sum to 188, so No takes
        ''' bytes 0 to 7, DiNo 8 to 10, YrNo 11 to 14 and DatePaid 15 to 22.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend VeNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name As Char()
            ''' <summary>
            ''' Amount spans bytes 78 to 93, twice the width of the HPStruct field of the same name.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Amount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ReissueNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProcessDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ProcessId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ProcessTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefYr As Char()
            ''' <summary>
            ''' RefNo, bytes 182 to 187, closes the record. RefType, RefDi, RefYr and RefNo keep the
            ''' same widths as in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend RefNo As Char()

            ''' <summary>
            ''' Works like HPStruct.AsString and gives a 188-character string that lines up with the
            ''' offsets above.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'declare variables
                    Dim Size As Integer
                    Dim Buffer As Byte()
                    Dim Ptr As IntPtr

                    'set the variables
                    Size = Marshal.SizeOf(Me)
                    ReDim Buffer(Marshal.SizeOf(Me) - 1)
                    Ptr = Marshal.AllocHGlobal(Size)

                    'copy to the allocated unmanaged memory, the contents of this instantiation of the UDT stored as a Byte array
                    Try
                        ' As in HPStruct, each array is written into its fixed slot of the staging
                        ' block, one byte per character.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Buffer, 0, Size)

                        'free the allocated memory
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try

                    'will copy a byte array to a string
                    Return (ByteArrayToString(Buffer))
                Catch ex As Exception
                    ' As in HPStruct, the user sees the error first, and the caller then receives
                    ' only its message and stack trace text inside a new ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works like HPStruct.FromString but reads a 188-byte record. Input past character 188
            ''' is ignored, and shorter input is padded with spaces, so its missing trailing fields
            ''' come back as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'declare variables
                    Dim Size As Integer
                    Dim pArray As IntPtr
                    Dim UDT As QDBIStruct

                    'set the variables
                    Size = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI with a terminating zero. A shorter str is padded
                    ' with spaces to 188 characters because PtrToStructure reads the full record
                    ' length.
                    pArray = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' In this layout, zero-based characters 48 to 77 of str fill Name and 78 to 93
                    ' fill Amount.
                    UDT = Marshal.PtrToStructure(pArray, Me.GetType)

                    'free the allocated memory
                    Marshal.FreeHGlobal(pArray)
                    ' The unmanaged copy is freed before this return, and the structure keeps its
                    ' own managed arrays.
                    Return UDT

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Performs the same byte-to-character conversion as in HPStruct. Only the fallback
            ''' length for a Nothing array differs, since it comes from the marshaled size of
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    'declare variables
                    Dim Length As Integer
                    Dim UDTstr As New StringBuilder

                    'set the variables
                    Length = Marshal.SizeOf(sQDBIInt)

                    'test if arry is empty
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Length)
                    End If

                    'loops through array, putting each byte as the appropriate character into the StringBuilder
                    For Each ch As Byte In byteArray
                        ' Each byte becomes one character, so a 188-byte buffer yields a
                        ' 188-character string.
                        UDTstr.Append(Chr(ch))
                    Next

                    'return the completed string
                    Return (UDTstr.ToString)

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as in HPStruct, so a 188-character record gives 376
            ''' bytes rather than 188.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>WARRANT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


#End Region
    End Structure

End Class
