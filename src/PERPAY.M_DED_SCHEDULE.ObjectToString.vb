' Converts a deduction schedule record between a fixed-width ANSI text record and a marshaled
' structure. The outer structure's ObjectToString and StringToObject satisfy the masterfile
' retriever interface by passing the format string on to AsString and FromString overloads. The
' nested HPStruct defines the record layout: every field is a fixed-length char array laid out in
' declaration order at one byte per character, 390 bytes in all. Its AsString marshals the
' structure into unmanaged memory and turns each byte into a character. Its FromString pads the
' text and marshals it back into a new instance. Every failure shows a message box and is then
' rethrown as an ApplicationException.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_DED_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Formats this instance rather than obj, which is never read here. The format string is
        ''' handed straight to AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through FromString with the same format string and returns the result typed
        ''' as the interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        '|  Define the internal string format.
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct

            ''' <summary>
            ''' Fields are marshaled in declaration order with no padding, and each char array takes
            ''' exactly SizeConst bytes. These first four 2-byte fields occupy offsets 0 to 7.
            ''' Changing any SizeConst, or the field order, shifts every later offset and changes
            ''' the 390-byte record length that AsString and FromString depend on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsDedSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsSeqNo() As Char
            ''' <summary>
            ''' This 30-byte field sits at offsets 8 to 37, and the 2-byte field after it covers 38
            ''' to 39.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MdsDedSchedDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsClass() As Char
            ''' <summary>
            ''' The thirteen numbered 2-byte fields run from offset 40 to 65, and the thirteen
            ''' 2-byte flag fields after them run from 66 to 91.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayroll_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MdsPayrollFlag_13() As Char
            ''' <summary>
            ''' The thirteen Empr 4-byte fields run from offset 92 to 143, and the thirteen Empe
            ''' 4-byte fields run from 144 to 195.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmprFactor_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsEmpeFactor_13() As Char
            ''' <summary>
            ''' Twenty-six 1-byte fields run from offset 196 to 221. They alternate between the Empr
            ''' and Empe names for each index from 1 to 13, so the layout does not follow the
            ''' grouped order used for the factor fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmprFlag13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdsEmpeFlag13() As Char
            ''' <summary>
            ''' Thirteen 8-byte fields run from offset 222 to 325.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MdsUserField_13() As Char
            ''' <summary>
            ''' This 52-byte field runs from offset 326 to 377.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52)>
            Friend MdsRfu() As Char
            ''' <summary>
            ''' The last three 4-byte fields run from offset 378 to 389, which ends the 390-byte
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MdsAuditTime() As Char

            '|  Define the instance routines to efficiently access the data.
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the marshaled size, not the managed size. With one-byte
                    ' Ansi chars that is 390. Both the byte array and the unmanaged buffer use
                    ' this size, so the copy fills the array exactly.
                    Dim intLen As Integer = Marshal.SizeOf(Me)   'SizeOf(Me)
                    Dim arrBytes(0 To Marshal.SizeOf(Me) - 1) As Byte
                    ' Memory from AllocHGlobal is not reclaimed by the garbage collector. The
                    ' inner Finally therefore releases it even when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intLen)
                    Try
                        ' StructureToPtr writes each char array as its SizeConst ANSI bytes at its
                        ' sequential offset, producing the flat record image.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arrBytes, 0, intLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string has as many
                    ' characters as the record has bytes, 390 for this layout.
                    AsString = ByteArrayToString(arrBytes)
                Catch ex As Exception
                    ' The user sees a message box first. Callers then get an ApplicationException
                    ' whose text carries the original message and stack trace, but the original
                    ' exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    '|  Standard processing.  Convert a string to a structure.
                    Dim ptr As IntPtr
                    Marshal.SizeOf(Me)
                    ' Padding with spaces to the marshaled size makes the unmanaged buffer at
                    ' least as long as the structure that PtrToStructure reads. For example,
                    ' "0101" becomes 390 characters. Text longer than 390 characters is not cut,
                    ' and only its first 390 bytes are read. StringToHGlobalAnsi writes one ANSI
                    ' byte per character plus a terminating null.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure fills fresh managed char arrays from the buffer. The returned
                    ' HPStruct therefore holds no reference to the unmanaged memory, which is why
                    ' the buffer can be freed on the next line.
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '|  The following are internal string processing methods.
            '|  Don't allow default values for fixed string definitions.
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    '|  Return the size specified on the definition.
                    Dim defSize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields defSize spaces instead of an empty string, so callers
                    ' still get a fixed-length value.
                    If byteArray Is Nothing Then
                        '|  Null variable paased in.  Make it the fixed length of the structure.
                        Return New String(CType(Space(1), Char), defSize)
                    End If
                    '|  Normal processing.
                    Dim buff As New Text.StringBuilder
                    For Each member As Byte In byteArray
                        ' Chr turns each byte value into one character. Values 0 to 127 map to
                        ' ASCII, while 128 to 255 depend on the current ANSI code page.
                        buff.Append(Chr(member))
                    Next
                    ' The result is never trimmed, so trailing spaces and any null bytes from the
                    ' marshaled fields stay in the string.
                    Return buff.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian at two bytes per character,
                    ' with no byte order mark from GetBytes. Its output therefore does not match
                    ' the one-byte record layout: a 390-character record becomes 780 bytes. A
                    ' Nothing string throws inside GetBytes and ends up in the Catch below.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


End Class
