' Two fixed-width record layouts nested in RATE, HPStruct and QDBIStruct, each convert between a
' structure of fixed-size Char arrays and a flat string whose length is the marshalled record
' size. AsString marshals the instance into a new unmanaged buffer, copies the bytes back into a
' managed array and turns each byte into one character. FromString pads a string to the record
' size, copies it to unmanaged memory as ANSI and reads a new structure out of that memory. The
' shared instances sHPInt and sQDBIInt are used only to measure the record size for a blank
' result. Every method reports a failure in a message box and then rethrows it as an
' ApplicationException whose text carries the original message and stack trace.
Imports TELTANOR.Interfaces
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

    Partial Public Structure RATE
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Field order and SizeConst values define the fixed-width HP record, in the order and at
            ''' the widths the HP branch of AsString writes: 2+2+2+6 header bytes, four benefit groups
            ''' of 50 bytes and 12 audit bytes, 224 in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FyNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RecType() As Char
            ''' <summary>
            ''' SeqNo fills offsets 6 to 11 and closes the 12-byte header, so Name1 starts at record
            ''' offset 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend SeqNo() As Char
            ''' <summary>
            ''' Each benefit group runs from Name through Rfu: 8+1+1+4+4+4+2+4+2+6+14 = 50 bytes.
            ''' The amounts are COMP-3, (5, 2) in 4 bytes and LimitBig (9, 2) in 6 bytes. Groups 2
            ''' to 4 repeat the same widths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name1() As Char
            ''' <summary>
            ''' Within a group, BenType and PrjType are one byte each at group offsets 8 and 9, and
            ''' the three 4-byte amounts follow at group offsets 10, 14 and 18.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BaseAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend LimitAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ProjAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo1() As Char
            ''' <summary>
            ''' BigLimitOk and LimitBig sit at group offsets 28 and 30; QDBIStruct has neither
            ''' field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BigLimitOk1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend LimitBig1() As Char
            ''' <summary>
            ''' Rfu1 takes the last 14 bytes of the group, group offsets 36 to 49, so group 1 ends
            ''' at record offset 61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=14)> Friend Rfu1() As Char
            ''' <summary>
            ''' Group 2 starts at record offset 62 (12 + 50), and each later group starts 50 bytes
            ''' further on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BaseAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend LimitAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ProjAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BigLimitOk2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend LimitBig2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=14)> Friend Rfu2() As Char
            ''' <summary>
            ''' Group 3 starts at record offset 112.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BaseAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend LimitAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ProjAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BigLimitOk3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend LimitBig3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=14)> Friend Rfu3() As Char
            ''' <summary>
            ''' Group 4 starts at record offset 162 and ends at 211.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BaseAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend LimitAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ProjAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BigLimitOk4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend LimitBig4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=14)> Friend Rfu4() As Char
            ''' <summary>
            ''' AuditId is 4 characters here; AuditDate and AuditTime are 4-byte COMP values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            ''' <summary>
            ''' AuditId takes offsets 212 to 215, AuditDate 216 to 219 and AuditTime 220 to 223, the
            ''' last byte of the 224-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, two bytes per character, so "AB" gives 4
            ''' bytes; that differs from the one-byte-per-character form ByteArrayToString reads, so
            ''' the result is not a record image. A Nothing argument makes GetBytes throw, which
            ''' ends in the ApplicationException below.
            ''' </summary>
            Private Overloads Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Return (New UnicodeEncoding).GetBytes(str)

                Catch ex As Exception

                    ' The dialog is modal, so the caller receives the exception only after a user
                    ' closes it.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    ' Only the text of the original exception survives; it is not attached as
                    ' InnerException, so callers cannot catch by the original exception type.
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

            End Function


            ''' <summary>
            ''' This writes the record out at one character per marshalled byte, so the string
            ''' length equals Marshal.SizeOf, which is 224.
            ''' </summary>
            Friend Function AsString() As String
                Dim I1 As Integer
                Dim btArray() As Byte
                Dim tPtr As IntPtr
                Dim RetStr As String

                Try

                    ' Marshal.SizeOf measures the unmanaged layout set by the MarshalAs widths,
                    ' not the managed size of the array references.
                    I1 = Marshal.SizeOf(Me)

                    ReDim btArray(Marshal.SizeOf(Me) - 1)

                    ' The buffer is exactly one record long; StructureToPtr writes each field at
                    ' its fixed offset inside it.
                    tPtr = Marshal.AllocHGlobal(I1)

                    ' The inner Try releases the buffer even when StructureToPtr or Copy throws,
                    ' before the outer Catch reports the error.
                    Try
                        Marshal.StructureToPtr(Me, tPtr, True)

                        ' Copies all I1 bytes back into managed memory, so btArray holds the
                        ' record image with fields in declaration order.
                        Marshal.Copy(tPtr, btArray, 0, I1)

                    Finally
                        Marshal.FreeHGlobal(tPtr)
                    End Try

                    ' This runs after the buffer is freed, which is fine because btArray is a
                    ' managed copy.
                    RetStr = ByteArrayToString(btArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                ' Reached only on success, because the Catch above always throws.
                Return RetStr

            End Function

            ''' <summary>
            ''' This returns a new structure and leaves this instance unchanged. The string should
            ''' hold one character per record byte, as AsString produces. StringToHGlobalAnsi
            ''' converts it with the system ANSI code page, and PtrToStructure then reads
            ''' Marshal.SizeOf bytes, 224, from that buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim I1 As Integer
                Dim tPtr As IntPtr

                Dim theStruct As HPStruct

                Try

                    ' The size depends only on the structure type; this instance's field values do
                    ' not affect it.
                    I1 = Marshal.SizeOf(Me)

                    ' Padding with spaces gives PtrToStructure a full record to read: a
                    ' 10-character string becomes 224 characters, and the 214 trailing spaces fill
                    ' the later fields. Longer strings are not cut, and only the first I1 bytes
                    ' are read. Nothing is passed through unpadded because PadRight cannot be
                    ' called on Nothing, and StringToHGlobalAnsi returns IntPtr.Zero for it.
                    tPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(I1)))

                    ' Boxing Me lets GetType return HPStruct. PtrToStructure builds a new boxed
                    ' instance from the buffer and DirectCast unboxes it, so Me is not modified.
                    theStruct = DirectCast(Marshal.PtrToStructure(tPtr, DirectCast(Me, Object).GetType()), HPStruct)

                    ' The ANSI buffer can go once PtrToStructure has copied its bytes into the new
                    ' structure's managed arrays.
                    Marshal.FreeHGlobal(tPtr)

                    Return theStruct

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                Return theStruct

            End Function

            ''' <summary>
            ''' Each byte becomes one character, so a 224-byte array gives a 224-character string. A
            ''' Nothing array gives a blank record of the full record length instead of failing.
            ''' </summary>
            Private Overloads Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim SizeOfStruct As Integer
                Dim retStr As String
                Dim bt As Byte

                Try

                    ' The blank length comes from the shared sHPInt instance, not from the
                    ' argument, so a blank result always has the full HP record size.
                    SizeOfStruct = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then

                        ' Space(1) yields a one-space string that converts to a Char, so the
                        ' result is SizeOfStruct spaces, 224 for this layout.
                        Return New String(Space(1), SizeOfStruct)

                    End If

                    retStr = ""
                    ' Chr maps bytes 0 to 127 to the same-numbered ASCII characters and higher
                    ' values through the current ANSI code page. A zero byte becomes a NUL
                    ' character, not a space.
                    For Each bt In byteArray
                        retStr = retStr & Chr(bt).ToString
                    Next

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                Return retStr

            End Function

        End Structure

        ''' <summary>
        ''' This layout has the same shape as HPStruct, a header, four benefit groups and an audit
        ''' trailer, but different widths: a 15-byte header (DiNo 3, FyNo 4, RecType 2, SeqNo 6),
        ''' 64-byte groups and 24 audit bytes, 295 in all by its SizeConst values. Its groups have
        ''' no BigLimitOk or LimitBig fields, and BaseAmt, LimitAmt and ProjAmt are 8, 12 and 8
        ''' bytes. Its methods follow the same steps as HPStruct's, measured against this layout and
        ''' sQDBIInt.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FyNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RecType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend SeqNo() As Char
            ''' <summary>
            ''' Group 1 runs from offset 15 to 78: 8+1+1+8+12+8+2+4+20 = 64 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BaseAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend LimitAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ProjAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend Rfu1() As Char
            ''' <summary>
            ''' Group 2 starts at offset 79, group 3 at 143 and group 4 at 207.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BaseAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend LimitAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ProjAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend Rfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BaseAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend LimitAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ProjAmt3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend Rfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Name4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend BenType4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PrjType4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BaseAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend LimitAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ProjAmt4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BenNo4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend VdNo4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend Rfu4() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 8 bytes each here, twice their HPStruct widths,
            ''' so the trailer takes offsets 271 to 294.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' The string length is this layout's marshalled size, so HP and QDBI strings differ in
            ''' length and one cannot be read as the other.
            ''' </summary>
            Friend Function AsString() As String
                Dim I1 As Integer
                Dim btArray() As Byte
                Dim tPtr As IntPtr
                Dim RetStr As String

                Try

                    I1 = Marshal.SizeOf(Me)

                    ReDim btArray(Marshal.SizeOf(Me) - 1)

                    tPtr = Marshal.AllocHGlobal(I1)

                    Try
                        Marshal.StructureToPtr(Me, tPtr, True)

                        Marshal.Copy(tPtr, btArray, 0, I1)

                    Finally
                        Marshal.FreeHGlobal(tPtr)
                    End Try

                    RetStr = ByteArrayToString(btArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                Return RetStr

            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves this instance unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Dim I1 As Integer
                Dim tPtr As IntPtr

                Dim theStruct As QDBIStruct

                Try

                    I1 = Marshal.SizeOf(Me)

                    ' A shorter string is padded with spaces to the QDBI size, so a 224-character
                    ' HP-length string would gain 71 spaces.
                    tPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(I1)))

                    theStruct = DirectCast(Marshal.PtrToStructure(tPtr, DirectCast(Me, Object).GetType()), QDBIStruct)

                    Marshal.FreeHGlobal(tPtr)

                    Return theStruct

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                Return theStruct

            End Function

            Private Overloads Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim SizeOfStruct As Integer
                Dim retStr As String
                Dim bt As Byte

                Try

                    ' Measuring sQDBIInt gives the QDBI record size, so a Nothing array yields a
                    ' blank string of that length rather than the HP length.
                    SizeOfStruct = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then

                        Return New String(Space(1), SizeOfStruct)

                    End If

                    retStr = ""
                    For Each bt In byteArray
                        retStr = retStr & Chr(bt).ToString
                    Next

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

                Return retStr

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct's StringToByteArray, two bytes per
            ''' character.
            ''' </summary>
            Private Overloads Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Return (New UnicodeEncoding).GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RATE." & "  message>" & _
                                                     ex.Message.ToString & _
                                                     "<stacktrace>" & _
                                                     ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

End Class
