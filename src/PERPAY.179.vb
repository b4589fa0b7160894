Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.StringExtensions
Imports LorroZo.TELTANORNetShared.ByteArrayExtensions
Imports LorroZo.TELTANORNetShared.StructExtensions
Partial Public Class PERPAY
'***********************************************************************************************
'*  Replicable Data Structures for Class Member properties and methods                         *
'***********************************************************************************************
    Partial Structure D_PC_ASN_HEADER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is not read; this instance is the one that gets formatted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Field order and SizeConst values fix each field's byte offset, so reordering or
        ''' resizing any field shifts every later field. With the default Ansi marshaling each
        ''' Char is one byte, so the record is 242 bytes. For example, EohPositNo starts at
        ''' offset 26, after 2+1+9+2+1+9+2 bytes.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohPositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohPositionNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohDist2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSsn20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohYear2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAdvanceDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohRangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAdvanceRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohContractType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohPrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenefitsFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSchedEditFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohFrozenPlacement() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohTotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohWorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohSalYears() As Char
            ''' <summary>
            ''' Sixty-four one-character flags occupy offsets 110 through 173, one character per
            ''' flag position.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_39() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_49() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_51() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_52() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_53() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_54() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_55() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_56() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_57() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_58() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_59() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_60() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_61() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_62() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_63() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_64() As Char
            ''' <summary>
            ''' EohLongBaseDate starts at offset 174 and EohAnnvBaseDate at 182, eight
            ''' characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohLongBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAnnvBaseDate() As Char
            ''' <summary>
            ''' Fills offsets 190 through 241, so the record totals 242 bytes. Changing this
            ''' width changes the record length the other conversions rely on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52)> Friend EohRfu() As Char
            ''' <summary>
            ''' Converts the struct to one character per marshaled byte, so the result has the
            ''' same length as the record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(byteSize)
                    ' Each Char array is written as its fixed SizeConst width in single bytes.
                    Marshal.StructureToPtr(Me, ptr, True)
                    Marshal.Copy(ptr, arr, 0, byteSize)
                    ' The unmanaged block is released before the string is built, so only the
                    ' managed byte copy is used afterwards.
                    Marshal.FreeHGlobal(ptr)
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog is modal, so the throw below runs only after the user closes
                    ' it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException. Only its
                    ' message and stack trace text reach the caller.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from str and returns it. Me supplies only the type and is
            ''' not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Copies str as ANSI bytes with a terminating zero. The struct below is
                    ' read as a full SizeOf bytes from this buffer, so str should hold at
                    ' least the record width in characters.
                    Dim bytes As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    ' Each field takes the next SizeConst bytes in order, so a string produced
                    ' by AsString restores the same field values.
                    Dim t As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(bytes, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(bytes)
                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character, so the string length always equals the array
            ''' length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim byteSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank record of spaces, sized by
                    ' Marshal.SizeOf, rather than an empty string.
                    If byteArray Is Nothing Then Return New String(Space(1), byteSize)
                    Dim rtn As String = ""
                    For Each b As Byte In byteArray
                        ' Bytes 0 through 127 become the matching ASCII character. Higher
                        ' bytes are mapped through the current ANSI code page, so a round trip
                        ' through FromString keeps them only when the same code page is in
                        ' effect.
                        rtn = rtn & Chr(b)
                    Next
                    Return rtn
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding is UTF-16 and gives two bytes per character. For example, a
            ''' 242-character record string becomes 484 bytes, twice the marshaled width.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
