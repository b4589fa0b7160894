' Converts one M_DED_SCHEDULE record between its fixed-width text form and the QDBIStruct layout.
' The field order and SizeConst widths of QDBIStruct fix each field's character offset. AsString
' marshals the structure into unmanaged memory, copies the bytes back out and turns each byte into
' one character through ByteArrayToString. FromString goes the other way: it copies a padded
' string into unmanaged ANSI memory and reads the structure back from it. Both directions depend
' on the same marshaled size, so widening, reordering or adding a field shifts every later offset
' in both. Every method shows a failure in a message box and then throws an ApplicationException
' that carries the message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

#Region " M_DED_SCHEDULE "

    Partial Public Structure M_DED_SCHEDULE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Each field's offset is the sum of the SizeConst widths declared before it, and the
        ''' widths add up to 509. That is the record length when each character marshals as one
        ''' byte. The first fields sit at MdsDiNo 0-2, MdsYrNo 3-6, MdsDedSched 7-8, MdsSeqNo 9-10
        ''' and MdsDedSchedDesc 11-40.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MdsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdsYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsDedSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MdsDedSchedDesc() As Char
            ''' <summary>
            ''' MdsClass takes offsets 41-42, and MdsPayroll_1 through _13 follow at 43-68, two
            ''' characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayroll_13() As Char
            ''' <summary>
            ''' The thirteen two-character MdsPayrollFlag fields occupy offsets 69-94.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdsPayrollFlag_13() As Char
            ''' <summary>
            ''' Each factor is held as 8 characters of text, not as a binary number. MdsEmprFactor_1
            ''' to _13 fill offsets 95-198, and MdsEmpeFactor_1 to _13 fill 199-302.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmprFactor_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsEmpeFactor_13() As Char
            ''' <summary>
            ''' The one-character flags alternate MdsEmprFlagN and MdsEmpeFlagN for N = 1 to 13. So
            ''' MdsEmprFlag2 sits at offset 305, not after all thirteen MdsEmprFlag fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmprFlag13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdsEmpeFlag13() As Char
            ''' <summary>
            ''' The thirteen 8-character user fields fill offsets 329-432.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsUserField_13() As Char
            ''' <summary>
            ''' MdsRfu spans offsets 433-484, so changing its width moves the three audit fields
            ''' that follow.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52)> Friend MdsRfu() As Char
            ''' <summary>
            ''' The three 8-character audit fields close the record at offsets 485-492, 493-500 and
            ''' 501-508.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdsAuditTime() As Char

            ''' <summary>
            ''' The result has one character per marshaled byte, so its length equals
            ''' Marshal.SizeOf(Me).
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim l_int_StructureSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim l_byteArray(0 To System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim l_intptr_ToByteArray As IntPtr
                    ' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
                    ' throws, and the outer Catch still receives that exception.
                    l_intptr_ToByteArray = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_int_StructureSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, l_intptr_ToByteArray, True)
                        System.Runtime.InteropServices.Marshal.Copy(l_intptr_ToByteArray, l_byteArray, 0, l_int_StructureSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_intptr_ToByteArray)
                    End Try

                    ' For example, a record whose MdsDiNo holds "001" gives a string that starts
                    ' with "001" at positions 0-2, followed by MdsYrNo at 3-6.
                    AsString = ByteArrayToString(l_byteArray)

                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The thrown
                    ' ApplicationException keeps the original message and stack trace only as
                    ' text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds a new record from str and leaves this one unchanged. A shorter str is first
            ''' padded with spaces to the marshaled record length, because PtrToStructure reads that
            ''' many bytes from the ANSI copy. Each character lands at the byte offset of its
            ''' position.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim retstruct As QDBIStruct
                    ' Me supplies only the size and the type for PtrToStructure; its own fields
                    ' are neither read nor changed.
                    Dim l_int_StructureSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim l_int_Ptr As IntPtr
                    ' For example, "ABC" is padded to the record length, so MdsDiNo gets "ABC" and
                    ' every other field gets spaces. A longer string is not cut, but only its
                    ' first record-length bytes are read. The ANSI conversion uses the system code
                    ' page, so characters outside that page change on the way in.
                    l_int_Ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_int_StructureSize)))
                    retstruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(l_int_Ptr, Me.GetType), QDBIStruct)
                    ' PtrToStructure has already copied every field into managed arrays, so the
                    ' unmanaged copy can be released here.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(l_int_Ptr)
                    Return retstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte through Chr, so the string has exactly one character per byte. Values
            ''' 0-127 keep their ASCII meaning; 128-255 depend on the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim l_int_Size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array gives a string of spaces as long as one marshaled sQDBIInt
                    ' record, not an empty string.
                    If byteArray Is Nothing Then Return New String(Chr(32), l_int_Size)

                    Dim stringBuilder As System.Text.StringBuilder = New System.Text.StringBuilder
                    ' Each Byte widens to an Integer from 0 to 255, so Chr always gets a code it
                    ' accepts. For example, bytes 48, 48, 49 give "001".
                    For Each l_int_Byte As Integer In byteArray
                        stringBuilder.Append(Chr(l_int_Byte))
                    Next
                    Return stringBuilder.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, with no
            ''' byte-order mark. So "AB" becomes 65, 0, 66, 0, twice the bytes that
            ''' ByteArrayToString would turn back into two characters.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
                    ' shows and rethrows as an ApplicationException.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region

End Class
