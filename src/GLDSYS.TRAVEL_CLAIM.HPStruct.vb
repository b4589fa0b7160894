' Defines two fixed-width, byte-packed layouts of a travel claim record: HPStruct, a 474-byte
' HP-style record, and QDBIStruct, a 588-byte database-table record with wider fields and a
' different field set. Each layout converts itself to a flat string by marshaling its Char arrays
' into unmanaged memory and reading the bytes back. HPStruct can also rebuild itself from such a
' string by marshaling the string's ANSI bytes back into the layout. Field order and SizeConst
' values fix every byte offset, so each string form holds meaning only through its position. Every
' conversion that fails shows a message box and then throws an ApplicationException.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO

Imports TELTANOR.Globals
Imports LorroZo.GlobalsBase
Imports LorroZo.FileInfo
Imports LorroZo.Common
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure TRAVEL_CLAIM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Internal hpstruct layout of the travel claim record.
        ''' It is constructed in order to use the .net marshaling classes directly to simplify interoperability
        ''' </summary>
        ''' <remarks></remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> Private Structure HPStruct
            ''' <summary>
            ''' With Pack:=1 and CharSet.Ansi, each Char marshals to one byte with no padding, so a
            ''' field's offset is the sum of the sizes before it: RefDist is bytes 0-1, RefYear 2-3,
            ''' No 4-9, DiNo 10-11. Moving, adding or resizing any field shifts every later field
            ''' and changes the 474-byte total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            ''' <summary>
            ''' In this layout the dates DateEnt, DatePaid, InvDate and AuditDate are 4 characters
            ''' wide, while PaymentDueDate is 8; QDBIStruct gives each of these 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            ''' <summary>
            ''' The four Acctclass/Amount pairs take 48 bytes each, 192 bytes in all, from offset 70
            ''' through 261.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount_4() As Char
            ''' <summary>
            ''' The UOb fields alternate between the 4x and 2x names (41, 21, 42, 22 and so on);
            ''' this declared order is the byte order, and QDBIStruct keeps the same order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_4() As Char
            ''' <summary>
            ''' ViDi, ViVe and ViInv appear only in this layout and occupy bytes 394-431; QDBIStruct
            ''' has no counterpart for them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ViDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ViVe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ViInv() As Char
            ''' <summary>
            ''' Here VeAddrNo sits at bytes 432-433, near the end, whereas QDBIStruct places it
            ''' directly after VeNo.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            ''' <summary>
            ''' The four XDd fields take 19 bytes, offsets 442-460, and, like DiNo and YrNo, have no
            ''' field in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend XDdStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XDdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XDdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend XDdAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DescRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            ''' <summary>
            ''' AuditTime takes bytes 470-473, the last in the record, which brings the marshaled
            ''' size to 474.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            '' <summary>
            ''  Returns the structure as a string for internal use only, you should not call this directly you should use the externally available AsString()
            '' </summary>
            '' <returns>File structure as a string (used to write out to the database)</returns>
            '' <remarks></remarks>
            Friend Function AsString() As String
                ' Marshals this instance into a fresh unmanaged block, copies that block into a
                ' managed byte array, and turns each byte into one character. The result is
                ' therefore exactly 474 characters long, and each field is found at the offset
                ' shown at the top of the layout.
                Try
                    Dim strSize As Integer, bytBuff() As Byte, ptrBuff As IntPtr
                    ' Marshal.SizeOf on the instance returns the unmanaged size of the packed
                    ' layout (474 bytes), not the managed size of the structure with its array
                    ' references.
                    strSize = Marshal.SizeOf(Me)
                    ReDim bytBuff(Marshal.SizeOf(Me) - 1)
                    ' This block is released in the Finally below, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    ptrBuff = Marshal.AllocHGlobal(strSize)
                    'copy the structure to the pointer
                    Try
                        ' Writes each Char array into the block as ANSI bytes at its fixed offset.
                        Marshal.StructureToPtr(Me, ptrBuff, True)
                        Marshal.Copy(ptrBuff, bytBuff, 0, strSize)
                        'free the ptr
                    Finally
                        Marshal.FreeHGlobal(ptrBuff)
                    End Try
                    ' The 474 copied bytes become a 474-character string, one character per byte.
                    Return ByteArrayToString(bytBuff)
                Catch ex As Exception
                    ' The user sees the message box first, and then an ApplicationException goes
                    ' up whose text carries the original message and stack trace. The original
                    ' exception is not attached as an inner exception, so callers cannot catch it
                    ' by its type. If ByteArrayToString fails, its own handler shows a box and
                    ' throws, and this catch then shows a second box and wraps the text again.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '' <summary>
            ''  Creates a new structure from an existing one based off an input string, you should not call this directly, but use the externally callable method FromString()
            '' </summary>
            '' <param name="str">Input String</param>
            '' <returns>HPStruct object filled with data from string</returns>
            '' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As TRAVEL_CLAIM.HPStruct
                ' Uses Me only for its size and type; none of Me's field values reach the result.
                ' The structure it returns is built entirely from str, so callers must assign that
                ' result.
                Try
                    Dim strSize As Integer = Marshal.SizeOf(Me)
                    ' get pointer to the string
                    Dim ptrStr As IntPtr
                    ' The string is copied as ANSI bytes with a trailing null. PtrToStructure
                    ' then reads a fixed 474 bytes from that copy, whatever the string length,
                    ' so a shorter str in the HP layout is first padded with spaces to 474
                    ' characters.
                    ptrStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))

                    'convert pointer to object
                    Dim objNewStruct As Object
                    ' Reads the 474 bytes back into a new boxed HPStruct, filling each Char array
                    ' from its offset. For example, the input "0123" padded to 474 gives RefDist
                    ' "01", RefYear "23" and No as six spaces. A string longer than 474 is not cut
                    ' short, but only its first 474 bytes are read.
                    objNewStruct = Marshal.PtrToStructure(ptrStr, Me.GetType)
                    ' When str is Nothing, StringToHGlobalAnsi copies nothing and returns a zero
                    ' pointer. In that case this fallback yields a default HPStruct whose arrays
                    ' are Nothing, instead of a blank-filled record.
                    Dim k As HPStruct = If(IsNothing(objNewStruct), New HPStruct, CType(objNewStruct, HPStruct))
                    ' The unmanaged copy is no longer needed here, because the new structure
                    ' already holds its own managed arrays.
                    Marshal.FreeHGlobal(ptrStr)
                    Return k
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a string with one character per byte, so for n bytes the output has exactly n
            ''' characters and byte offsets equal character positions.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size of sHPInt is used only to size the blank string for Nothing input.
                    Dim intSize As Integer = Marshal.SizeOf(sHPInt)

                    ' A Nothing array gives a string of spaces as long as that size, while an
                    ' empty but non-Nothing array gives an empty string.
                    If (byteArray Is Nothing) Then
                        'if input is a nothing type, then return a string of blanks based on the size
                        Return New [String](Chr(32), intSize)
                    End If

                    Dim BString As String = ""
                    For Each B As Byte In byteArray
                        ' Chr maps each byte value to a single character, which keeps the string
                        ' the same length as the marshaled record.
                        BString += Chr(B).ToString
                    Next
                    Return BString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 (UnicodeEncoding), so each character becomes two bytes: "AB" becomes the
            ''' four bytes 41 00 42 00, and a 474-character string becomes 948 bytes. This is not
            ''' the inverse of ByteArrayToString, which maps one byte to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI structure for travel_claim table,  This is the representation in the actual database table of the TRAVEL_CLAIM
        ''' </summary>
        ''' <remarks></remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Packed the same way as HPStruct, one byte per Char, but most fields are wider and
            ''' the total is 588 bytes. RefDist is bytes 0-2, RefYear 3-6 and No 7-12, so no offset
            ''' matches the HP layout past the first field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            ''' <summary>
            ''' RefYear is 4 characters here against 2 in HPStruct, and all the dates below are 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            ''' <summary>
            ''' VeAddrNo follows VeNo at bytes 81-82, unlike its place near the end of HPStruct.
            ''' This layout has no DiNo or YrNo.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            ''' <summary>
            ''' Each Acctclass is 50 characters and each Amount 16 (against 40 and 8 in HPStruct),
            ''' so the four pairs take 264 bytes, from offset 83 through 346.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount4() As Char
            ''' <summary>
            ''' Batch is 4 characters here against 2 in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_4() As Char
            ''' <summary>
            ''' The UTrate fields are 7 characters each here against 2 in HPStruct, and UAmount is
            ''' 16 against 8. The UOb fields keep the same width of 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tc1099_4() As Char
            ''' <summary>
            ''' DiscountPct is 5 characters here against 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            ''' <summary>
            ''' DescRfu is 20 characters here against 1. No Vi or XDd fields come between
            ''' PaymentDueDate and DescRfu in this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend DescRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            ''' <summary>
            ''' The three Audit fields are 8 characters each, and AuditTime takes bytes 580-587,
            ''' giving the 588-byte total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            '' <summary>
            ''  Returns the structure as a string for internal use only, you should not call this directly you should use the externally available AsString()
            '' </summary>
            '' <returns>Database table structure as a string (used to write out to the database)</returns>
            '' <remarks></remarks>
            Friend Function AsString() As String
                ' Follows the same steps as HPStruct.AsString, but over this 588-byte layout. The
                ' resulting string uses QDBIStruct's offsets and cannot be passed to
                ' HPStruct.FromString, which reads the 474-byte HP layout.
                Try
                    Dim strSize As Integer, bytBuff() As Byte, ptrBuff As IntPtr
                    strSize = Marshal.SizeOf(Me)
                    ReDim bytBuff(Marshal.SizeOf(Me) - 1)
                    ' The block is freed in the Finally, even when StructureToPtr or Copy throws.
                    ptrBuff = Marshal.AllocHGlobal(strSize)
                    'copy the structure to the pointer
                    Try
                        Marshal.StructureToPtr(Me, ptrBuff, True)
                        Marshal.Copy(ptrBuff, bytBuff, 0, strSize)
                        'free the ptr
                    Finally
                        Marshal.FreeHGlobal(ptrBuff)
                    End Try
                    ' The byte array passed here holds the full 588 marshaled bytes.
                    Return ByteArrayToString(bytBuff)
                Catch ex As Exception
                    ' The text matches HPStruct's handler word for word, so only the stack trace
                    ' shows which of the two layouts failed to convert.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
