' Converts one parameter record between a fixed-width character string and the D_OP_PROFILE_PRM
' fields, in one of two layouts. FromString picks the layout from the format name and has the
' nested HPStruct or QDBIStruct copy the string through unmanaged ANSI memory into its fixed-size
' char arrays. It then converts each array into the matching field of a new record. The parsed
' layout stays in the shared sHPInt or sQDBIInt, the same values whose FromString is called. Both
' nested structures can write themselves back to a string with one character per marshaled byte,
' and every failure is shown in a message box and then rethrown as an ApplicationException.
Imports System.Text
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class SYSCTL


#Region "D_OP_PROFILE_PRM- record for OPM  PARM file"
    Partial Public Structure D_OP_PROFILE_PRM
        Implements IMasterfileRetriever

#Region "Read-Only Properties appended in modSysctlStringExtenions.vb"

#End Region

#Region " FromString for Server/Client transfers"
        ''' <summary>
        ''' Builds a new record from str, with DataFormatString choosing the layout: QDBI gives the
        ''' 194-character layout and anything else the 182-character one. The instance it is called
        ''' on is not changed, so callers must use the returned value.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_OP_PROFILE_PRM
            Try
                ' Starting from a fresh record means fields not set below keep whatever the
                ' constructor gave them. That constructor must leave OpmMiscFlag with slots 0
                ' through 19, or the flag assignments throw and end in the Catch.
                Dim Tmp As New D_OP_PROFILE_PRM(Nothing)
                ' Trim and UCase make the match ignore case and outer spaces, so " qdbi " selects
                ' the QDBI layout, while Nothing, an empty string or any other name falls to Case
                ' Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in the shared sQDBIInt before its fields are
                        ' read, so it stays there after this call returns. In this layout the
                        ' three text fields start at offsets 0, 60 and 90.
                        sQDBIInt = sQDBIInt.FromString(str)
                        Tmp.OpmUserProfile = HPSTrToVBStr(sQDBIInt.OpmUserProfile)
                        Tmp.OpmParmName = HPSTrToVBStr(sQDBIInt.OpmParmName)
                        Tmp.OpmParmValue = HPSTrToVBStr(sQDBIInt.OpmParmValue)
                        Tmp.OpmAuditId = HPSTrToVBStr(sQDBIInt.OpmAuditId)
                        ' Date and time come from 8-character fields here and go through the
                        ' HPUnsignedNum converters, while the other layout reads 4-character
                        ' fields through the COMP converters.
                        Tmp.OpmAuditDate = HPUnsignedNumToVBDate(sQDBIInt.OpmAuditDate)
                        Tmp.OpmAuditTime = HPUnsignedNumToVar(sQDBIInt.OpmAuditTime, 0)
                        ' Flag fields are numbered from 1 in the layout and stored from index 0,
                        ' so OpmMiscFlag_1 goes to OpmMiscFlag(0) and OpmMiscFlag_20 to
                        ' OpmMiscFlag(19).
                        Tmp.OpmMiscFlag(0) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_1) 'odd(1)
                        Tmp.OpmMiscFlag(1) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_2) 'odd(1)
                        Tmp.OpmMiscFlag(2) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_3) 'odd(1)
                        Tmp.OpmMiscFlag(3) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_4) 'odd(1)
                        Tmp.OpmMiscFlag(4) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_5) 'odd(1)
                        Tmp.OpmMiscFlag(5) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_6) 'odd(1)
                        Tmp.OpmMiscFlag(6) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_7) 'odd(1)
                        Tmp.OpmMiscFlag(7) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_8) 'odd(1)
                        Tmp.OpmMiscFlag(8) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_9) 'odd(1)
                        Tmp.OpmMiscFlag(9) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_10) 'odd(1)
                        Tmp.OpmMiscFlag(10) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_11) 'odd(1)
                        Tmp.OpmMiscFlag(11) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_12) 'odd(1)
                        Tmp.OpmMiscFlag(12) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_13) 'odd(1)
                        Tmp.OpmMiscFlag(13) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_14) 'odd(1)
                        Tmp.OpmMiscFlag(14) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_15) 'odd(1)
                        Tmp.OpmMiscFlag(15) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_16) 'odd(1)
                        Tmp.OpmMiscFlag(16) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_17) 'odd(1)
                        Tmp.OpmMiscFlag(17) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_18) 'odd(1)
                        Tmp.OpmMiscFlag(18) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_19) 'odd(1)
                        Tmp.OpmMiscFlag(19) = HPStrToVBStr(sQDBIInt.OpmMiscFlag_20) 'odd(1)

                    Case Else
                        ' Same mapping as the QDBI branch, but through the 182-character layout,
                        ' which is kept in the shared sHPInt afterwards.
                        sHPInt = sHPInt.FromString(str)
                        Tmp.OpmUserProfile = HPSTrToVBStr(sHPInt.OpmUserProfile)
                        Tmp.OpmParmName = HPSTrToVBStr(sHPInt.OpmParmName)
                        Tmp.OpmParmValue = HPSTrToVBStr(sHPInt.OpmParmValue)
                        Tmp.OpmAuditId = HPSTrToVBStr(sHPInt.OpmAuditId)
                        ' AuditDate and AuditTime here are the 4-character arrays at offsets 154
                        ' and 158.
                        Tmp.OpmAuditDate = COMPToVBDate(sHPInt.OpmAuditDate)
                        Tmp.OpmAuditTime = COMPToVar(sHPInt.OpmAuditTime, 0)
                        Tmp.OpmMiscFlag(0) = HPStrToVBStr(sHPInt.OpmMiscFlag_1) 'odd(1)
                        Tmp.OpmMiscFlag(1) = HPStrToVBStr(sHPInt.OpmMiscFlag_2) 'odd(1)
                        Tmp.OpmMiscFlag(2) = HPStrToVBStr(sHPInt.OpmMiscFlag_3) 'odd(1)
                        Tmp.OpmMiscFlag(3) = HPStrToVBStr(sHPInt.OpmMiscFlag_4) 'odd(1)
                        Tmp.OpmMiscFlag(4) = HPStrToVBStr(sHPInt.OpmMiscFlag_5) 'odd(1)
                        Tmp.OpmMiscFlag(5) = HPStrToVBStr(sHPInt.OpmMiscFlag_6) 'odd(1)
                        Tmp.OpmMiscFlag(6) = HPStrToVBStr(sHPInt.OpmMiscFlag_7) 'odd(1)
                        Tmp.OpmMiscFlag(7) = HPStrToVBStr(sHPInt.OpmMiscFlag_8) 'odd(1)
                        Tmp.OpmMiscFlag(8) = HPStrToVBStr(sHPInt.OpmMiscFlag_9) 'odd(1)
                        Tmp.OpmMiscFlag(9) = HPStrToVBStr(sHPInt.OpmMiscFlag_10) 'odd(1)
                        Tmp.OpmMiscFlag(10) = HPStrToVBStr(sHPInt.OpmMiscFlag_11) 'odd(1)
                        Tmp.OpmMiscFlag(11) = HPStrToVBStr(sHPInt.OpmMiscFlag_12) 'odd(1)
                        Tmp.OpmMiscFlag(12) = HPStrToVBStr(sHPInt.OpmMiscFlag_13) 'odd(1)
                        Tmp.OpmMiscFlag(13) = HPStrToVBStr(sHPInt.OpmMiscFlag_14) 'odd(1)
                        Tmp.OpmMiscFlag(14) = HPStrToVBStr(sHPInt.OpmMiscFlag_15) 'odd(1)
                        Tmp.OpmMiscFlag(15) = HPStrToVBStr(sHPInt.OpmMiscFlag_16) 'odd(1)
                        Tmp.OpmMiscFlag(16) = HPStrToVBStr(sHPInt.OpmMiscFlag_17) 'odd(1)
                        Tmp.OpmMiscFlag(17) = HPStrToVBStr(sHPInt.OpmMiscFlag_18) 'odd(1)
                        Tmp.OpmMiscFlag(18) = HPStrToVBStr(sHPInt.OpmMiscFlag_19) 'odd(1)
                        Tmp.OpmMiscFlag(19) = HPStrToVBStr(sHPInt.OpmMiscFlag_20) 'odd(1)

                End Select
                Return Tmp
            Catch e As Exception
                ' Any failure, including one thrown by the nested parsers, is shown to the user
                ' first. The exception thrown next carries the message and stack trace only as
                ' text, not the original exception as InnerException.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function
#End Region

#Region "IMasterfileRetriever implementation"
        ''' <summary>
        ''' Implementation of the MasterfileRetriever interface.
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used. The text comes from the instance this is called on,
            ' through the AsString overload that takes the format name.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Implementation of the MasterfileRetriever interface.
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns a new record boxed as the interface, and the instance this is called on
            ' stays as it was.
            Return FromString(str, DataFormatString)
        End Function
#End Region

#Region "Internal HP Structure"
        ''' <summary>
        ''' Layout used for any format other than QDBI. Each field is a fixed-size char array laid
        ''' out in declaration order, so with one byte per character the record is 60 + 30 + 60 + 4
        ''' + 4 + 4 + 20 flags = 182 bytes.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets: OpmUserProfile 0 to 59, OpmParmName 60 to 89 and OpmParmValue 90 to 149,
            ''' then the three 4-character audit fields at 150, 154 and 158. Changing any SizeConst
            ''' moves every later field and changes the string length both methods expect.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend OpmUserProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend OpmParmName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend OpmParmValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OpmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OpmAuditDate() As Char 'X4 Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OpmAuditTime() As Char 'X8 Audit Time
            ''' <summary>
            ''' The twenty one-character flags fill offsets 162 to 181.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_1() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_2() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_3() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_4() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_5() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_6() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_7() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_8() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_9() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_10() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_11() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_12() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_13() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_14() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_15() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_16() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_17() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_18() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_19() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_20() As Char 'odd(1)

#Region "Advanced Structure handling for Server/Client transfers"
            ''' <summary>
            ''' Turns this structure into a string with one character per marshaled byte. The fields
            ''' are written into a temporary unmanaged block of Marshal.SizeOf(Me) bytes, copied
            ''' into a managed array and then mapped to characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim stlen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(stlen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, stlen)
                        ' Freed after Marshal.Copy has taken the bytes out of the unmanaged
                        ' block, or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' For a filled array the result has exactly stlen characters, 182 here, the
                    ' same length FromString pads its input to.
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses str into a new HPStruct and returns it without changing Me, which supplies
            ''' only the type and size. Callers assign the result, as in sHPInt =
            ''' sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim stlen As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 182 characters, because
                    ' PtrToStructure reads the full marshaled size from this ANSI copy. Each
                    ' character becomes one byte in the system ANSI code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stlen)))
                    Dim ret As HPStruct
                    ' PtrToStructure reads exactly stlen bytes, so characters past position 182 in
                    ' a longer str are ignored, and each char array receives its own slice of the
                    ' bytes.
                    ret = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' Freed only after PtrToStructure has copied the data into the managed arrays
                    ' of ret.
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character through Chr, so the string length equals the byte
            ''' count. For bytes 0 to 127 the character code equals the byte, for example 65 gives
            ''' "A", and bytes above 127 go through an ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim strLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Given Nothing, it returns spaces as long as the marshaled sHPInt, 182
                        ' characters, so callers still get a full-width record.
                        Return New String(CChar(Space(1)), strLen)
                    End If
                    Dim str As New StringBuilder()
                    For Each b In byteArray
                        str.Append(Chr(b))
                    Next b
                    Return str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives UTF-16 little-endian, two bytes per
            ''' character, so "A" becomes 65, 0. This is a different form from the
            ''' one-byte-per-character strings ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Layout used when the format name is QDBI. It has the same fields as HPStruct, but
            ''' OpmAuditId, OpmAuditDate and OpmAuditTime are 8 characters each, giving 60 + 30 + 60
            ''' + 8 + 8 + 8 + 20 = 194 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend OpmUserProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend OpmParmName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend OpmParmValue() As Char
            ''' <summary>
            ''' The audit fields sit at offsets 150, 158 and 166, so resizing any of them shifts the
            ''' flags, which fill 174 to 193.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OpmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OpmAuditDate() As Char 'X4 Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OpmAuditTime() As Char 'X8 Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_1() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_2() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_3() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_4() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_5() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_6() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_7() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_8() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_9() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_10() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_11() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_12() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_13() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_14() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_15() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_16() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_17() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_18() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_19() As Char 'odd(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend OpmMiscFlag_20() As Char 'odd(1)

#Region "Advanced Structure handling for Server/Client transfers"
            ''' <summary>
            ''' Same unmanaged round trip as HPStruct.AsString, giving 194 characters for a filled
            ''' array.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim stlen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(stlen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, stlen)
                        ' Freed after Marshal.Copy has taken the bytes out of the unmanaged
                        ' block, or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString with the 194-character layout. Only the first
            ''' 194 characters of a longer str are read, and Me again supplies only the type and
            ''' size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim stlen As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 194 characters, because
                    ' PtrToStructure reads the full marshaled size from this ANSI copy.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stlen)))
                    Dim ret As QDBIStruct
                    ' Freed on the next step, after the data has been copied into the managed
                    ' arrays of ret.
                    ret = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim strLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Given Nothing, returns 194 spaces, the marshaled size of the shared
                        ' sQDBIInt.
                        Return New String(CChar(Space(1)), strLen)
                    End If
                    Dim str As New StringBuilder()
                    For Each b In byteArray
                        ' One character per byte, converted as in HPStruct.ByteArrayToString, so
                        ' the byte order of the layout is kept character for character.
                        str.Append(Chr(b))
                    Next b
                    Return str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

#End Region
        End Structure
#End Region

    End Structure
#End Region


End Class
