Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.IO
Imports System.Text

Partial Public Class PERPAY

#Region " D_PC_POS_REQ Structure "

    ''' <summary>
    ''' This class implements the D_PC_POS_REQ structures.  
    ''' </summary>
    ''' <remarks>
    ''' This class is structured to handle the 
    ''' interfaces to and from the D_PC_POS_REQ master files.
    ''' </remarks>
    Partial Public Structure D_PC_POS_REQ
        Implements IMasterfileRetriever

#Region " D_PC_POS_REQ Internal Structure Decleration (HPStruct) "

        ''' <summary>
        ''' This is the structure that holds the D_PC_POS_REQ record layout
        ''' </summary>
        ''' <remarks></remarks>
        Private Structure HPStruct

            ''' <summary>
            ''' Fields marshal in declaration order with no gaps, so each field's offset is the sum
            ''' of the widths above it. At one byte per char the record is 230 bytes: 26 for the key
            ''' and audit fields, 153 for the requirement and flag fields, 1 for ReqRf and 50 for
            ''' ReqRfu. Inserting, removing, reordering or resizing a field shifts every later
            ''' offset and changes the string AsString produces.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDi() As Char
            ''' <summary>
            ''' RefDi and RefYear are 2 chars each here, but 3 and 4 in QDBIStruct, so a string laid
            ''' out for one structure cannot be read with the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Position() As Char
            ''' <summary>
            ''' Dist and Year have no counterpart in QDBIStruct, which goes from Position straight
            ''' to AuditDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Year() As Char
            ''' <summary>
            ''' The three audit fields are 4 chars each here and 8 each in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            ''' <summary>
            ''' The requirement groups start at offset 26 and repeat 3 or 6 times. Each occurrence
            ''' has its own fixed slot, so an empty occurrence still takes its full width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_3() As Char
            ''' <summary>
            ''' ReqExpYears_1 to _3 are 2 chars here but 4 in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_6() As Char
            ''' <summary>
            ''' ReqTestScore_1 to _6 are 2 chars here but 4 in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_6() As Char
            ''' <summary>
            ''' These 27 one-char fields come after all the multi-char groups, not beside the values
            ''' they are paired with. ReqCr_1 sits at offset 152, after 26 key chars and 126
            ''' requirement chars.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_6() As Char
            ''' <summary>
            ''' ReqRf is at offset 179 and ReqRfu fills offsets 180 to 229. QDBIStruct ends at its
            ''' own ReqRf and has no ReqRfu.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqRf() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend ReqRfu() As Char

#Region " D_PC_POS_REQ Structure handling routines "

            ''' <summary>
            ''' This routine converts the HPStruct structure to a string that is
            ''' the exact same size as the HPStruct structure.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' Note: The second line of code merely determines the size of the structure
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' iSize and the array length both come from Marshal.SizeOf(Me), so the copy
                    ' below takes exactly one record, 230 bytes at one byte per char.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one char, so the string length equals the structure size
                    ' and FromString can read it back.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box appears before the exception is thrown, so the call waits
                    ' for it to be dismissed when run interactively. The new ApplicationException
                    ' carries the original message and stack trace only as text; the original
                    ' exception is not passed as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This routine converts a string into the HPStruct.  It assumes that
            ''' the string has been formatted to be the exact size of the HPStruct.
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As D_PC_POS_REQ.HPStruct
                Dim ptr As System.IntPtr
                Try
                    Dim Result As D_PC_POS_REQ.HPStruct
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts each char through the system ANSI code page and
                    ' adds a terminating zero byte. On a single-byte code page the buffer
                    ' therefore holds the padded length + 1 bytes. PtrToStructure on the next line
                    ' reads the full structure size from it, so a shorter str is first padded with
                    ' spaces to that length, 230 chars for this layout.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Me only supplies the target type here; none of this instance's field values
                    ' reach the result.
                    Result = CType(Marshal.PtrToStructure(ptr, Me.GetType), D_PC_POS_REQ.HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return Result
                Catch ex As Exception
                    ' Same reporting as in AsString: a message box, then an ApplicationException
                    ' that carries the original details only as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This routine converts a byte array to a string, 
            ''' it assumes the byte array was originally produced
            ''' by the AsString routine.
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' isize only sizes the blank string returned for a Nothing array. A non-empty
                    ' array is converted at its own length, one char per byte, whatever its size.
                    Dim isize As Integer = Marshal.SizeOf(sHPInt)
                    'add additional code here if you alter the byte array
                    If byteArray Is Nothing Then Return New String(Space(1), isize)
                    Dim builder As New StringBuilder()
                    ' A zero-length array gives an empty string, not the blank record of spaces
                    ' that Nothing gives.
                    For Each ch As Byte In byteArray
                        ' Chr maps 0 to 127 directly and 128 to 255 through the current ANSI code
                        ' page, which is the mapping StringToHGlobalAnsi reverses in FromString. A
                        ' record therefore round-trips only while both conversions run under the
                        ' same code page.
                        builder.Append(Chr(ch))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    ' Same reporting as in AsString.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This routine converts a string to a byte array.
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'This might seem like overkill, but it handles cases in which
                    'different code pages are used on client and server.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding.GetBytes writes UTF-16 little-endian with no byte order
                    ' mark, two bytes per char: "AB" gives 41 00 42 00. A full record string
                    ' becomes 460 bytes, twice its one-byte-per-char length, and does not match
                    ' the layout ByteArrayToString reads. A Nothing str throws, and the exception
                    ' is rewrapped below.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Same reporting as in AsString.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region  ' D_PC_POS_REQ Structure handling routines
        End Structure
#End Region  'the HPStruct structure

#Region " D_PC_POS_REQ Internal Structure Decleration (filler structure) "

        ''' <summary>
        ''' This is the structure that is used to read the D_PC_POS_REQ master file
        ''' </summary>
        ''' <remarks></remarks>
        Partial Private Structure QDBIStruct

            ''' <summary> <b>Position Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend RefDi() As Char

            ''' <summary> <b>Position Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend RefYear() As Char

            ''' <summary> <b>Position Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Position() As Char

            ''' <summary> <b>Standard Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char

            ''' <summary> <b>Standard Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char

            ''' <summary> <b>Standard Key</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char

            ''' <summary> <b>Position Credential  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_1() As Char

            ''' <summary> <b>Position Credential  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_2() As Char

            ''' <summary> <b>Position Credential  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_3() As Char

            ''' <summary> <b>Position Skill Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_1() As Char

            ''' <summary> <b>Position Skill Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_2() As Char

            ''' <summary> <b>Position Skill Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_3() As Char

            ''' <summary> <b>Position Experience Required1&2  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_1() As Char

            ''' <summary> <b>Position Experience Required1&2  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_2() As Char

            ''' <summary> <b>Position Experience Required1&2  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_3() As Char

            ''' <summary> <b>Position Experience Years Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqExpYears_1() As Char

            ''' <summary> <b>Position Experience Years Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqExpYears_2() As Char

            ''' <summary> <b>Position Experience Years Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqExpYears_3() As Char

            ''' <summary> <b>Position Degree Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_1() As Char

            ''' <summary> <b>Position Degree Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_2() As Char

            ''' <summary> <b>Position Degree Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_3() As Char

            ''' <summary> <b>Position Subject Grade  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_1() As Char

            ''' <summary> <b>Position Subject Grade  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_2() As Char

            ''' <summary> <b>Position Subject Grade  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_3() As Char

            ''' <summary> <b>Position Subject Grade  4th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_4() As Char

            ''' <summary> <b>Position Subject Grade  5th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_5() As Char

            ''' <summary> <b>Position Subject Grade  6th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_6() As Char

            ''' <summary> <b>Program Grad Code  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_1() As Char

            ''' <summary> <b>Program Grad Code  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_2() As Char

            ''' <summary> <b>Program Grad Code  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_3() As Char

            ''' <summary> <b>Position Test Code  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_1() As Char

            ''' <summary> <b>Position Test Code  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_2() As Char

            ''' <summary> <b>Position Test Code  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_3() As Char

            ''' <summary> <b>Position Test Code  4th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_4() As Char

            ''' <summary> <b>Position Test Code  5th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_5() As Char

            ''' <summary> <b>Position Test Code  6th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_6() As Char

            ''' <summary> <b>Position Test Score Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_1() As Char

            ''' <summary> <b>Position Test Score Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_2() As Char

            ''' <summary> <b>Position Test Score Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_3() As Char

            ''' <summary> <b>Position Test Score Required  4th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_4() As Char

            ''' <summary> <b>Position Test Score Required  5th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_5() As Char

            ''' <summary> <b>Position Test Score Required  6th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTestScore_6() As Char

            ''' <summary> <b>Position Credential  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_1() As Char

            ''' <summary> <b>Position Credential  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_2() As Char

            ''' <summary> <b>Position Credential  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_3() As Char

            ''' <summary> <b>Position Skill Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_1() As Char

            ''' <summary> <b>Position Skill Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_2() As Char

            ''' <summary> <b>Position Skill Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_3() As Char

            ''' <summary> <b>Position Experience Required1&2  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_1() As Char

            ''' <summary> <b>Position Experience Required1&2  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_2() As Char

            ''' <summary> <b>Position Experience Required1&2  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_3() As Char

            ''' <summary> <b>Position Experience Years Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_1() As Char

            ''' <summary> <b>Position Experience Years Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_2() As Char

            ''' <summary> <b>Position Experience Years Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_3() As Char

            ''' <summary> <b>Position Degree Required  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_1() As Char

            ''' <summary> <b>Position Degree Required  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_2() As Char

            ''' <summary> <b>Position Degree Required  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_3() As Char

            ''' <summary> <b>Position Subject Grade  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_4() As Char

            ''' <summary> <b>Position Subject Grade  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_5() As Char

            ''' <summary> <b>Position Subject Grade  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_6() As Char

            ''' <summary> <b>Program Grad Code  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_1() As Char

            ''' <summary> <b>Program Grad Code  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_2() As Char

            ''' <summary> <b>Program Grad Code  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_3() As Char

            ''' <summary> <b>Position Test Code  1st occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_1() As Char

            ''' <summary> <b>Position Test Code  2nd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_2() As Char

            ''' <summary> <b>Position Test Code  3rd occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_3() As Char

            ''' <summary> <b>Position Test Code  4th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_4() As Char

            ''' <summary> <b>Position Test Code  5th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_5() As Char

            ''' <summary> <b>Position Test Code  6th occurrence.</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_6() As Char

            ''' <summary> <b>Record Filler</b> <para></para></summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqRf() As Char
        End Structure
#End Region  'the D_PC_POS_REQ  structure

    End Structure
#End Region  'D_PC_POS_REQ

End Class 'PERPAY
