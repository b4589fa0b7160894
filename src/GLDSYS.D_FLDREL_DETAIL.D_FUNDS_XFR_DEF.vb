' Converts D_FLDREL_DETAIL records between fixed-width text and structure values, and declares the
' fields of D_FUNDS_XFR_DEF. The public FromString picks a layout by DataFormatString: "QDBI" goes
' to QDBIStruct, and any other value goes to HPStruct. The chosen private structure's FromString
' marshals the padded ANSI string into fixed-size Char arrays, and QSSHPNET then converts each
' array into a public field. Each private AsString runs the other way, marshalling the structure
' to bytes and turning each byte into one character. Errors are shown in a MsgBox and then
' rethrown as ApplicationException.
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
    Partial Public Structure D_FLDREL_DETAIL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_FLDREL_DETAIL from one record string and leaves the current instance
        ''' unchanged. The parse goes through the private layout structure, and then every column is
        ''' converted to its VB type.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As GLDSYS.D_FLDREL_DETAIL
            Try
                ' FldrelDFieldValue is written at indexes 0 to 5 below, so the value built here
                ' must already hold an array with at least six slots.
                Dim Tempstructure As New D_FLDREL_DETAIL(Nothing)
                ' Trim and UCase make the match forgiving: "qdbi" or " QDBI " still selects the
                ' QDBI layout. Any other value, such as "HP" or an empty string, falls to the HP
                ' branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in sQDBIInt before its columns are copied
                        ' out, so that field keeps the last QDBI record parsed.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With Tempstructure
                            .FldrelDId = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDId)
                            ' The six numbered columns FldrelDFieldValue_1 to _6 map to array
                            ' indexes 0 to 5, one lower than their suffix.
                            .FldrelDFieldValue(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_1)
                            .FldrelDFieldValue(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_2)
                            .FldrelDFieldValue(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_3)
                            .FldrelDFieldValue(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_4)
                            .FldrelDFieldValue(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_5)
                            .FldrelDFieldValue(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDFieldValue_6)
                            ' QDBIStruct has no separate key column, so the key is filled from the
                            ' same FldrelDId characters as the Id.
                            .FldrelDIdKey = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDId)
                            .FldrelDRuleType = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDRuleType)
                            .FldrelDEnabledFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDEnabledFlag)
                            .FldrelDYearStart1 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearStart1)
                            .FldrelDYearEnd1 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearEnd1)
                            .FldrelDYearStart2 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearStart2)
                            .FldrelDYearEnd2 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearEnd2)
                            .FldrelDYearStart3 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearStart3)
                            .FldrelDYearEnd3 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearEnd3)
                            .FldrelDYearStart4 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearStart4)
                            .FldrelDYearEnd4 = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDYearEnd4)
                            ' QDBI dates are 8-character columns read with HPUnsignedNumToVBDate,
                            ' while the HP branch reads 4-character columns with COMPToVBDate. The
                            ' two layouts store these values differently.
                            .FldrelDCdeModDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FldrelDCdeModDate)
                            .FldrelDAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FldrelDAuditDate)
                            .FldrelDAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.FldrelDAuditId)
                            .FldrelDAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FldrelDAuditTime, 0)
                        End With
                    Case Else 'default to HP for backward compatibility.
                        ' The HP parse result is likewise kept in sHPInt until the next HP parse
                        ' replaces it.
                        sHPInt = sHPInt.FromString(str)
                        With Tempstructure
                            .FldrelDId = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDId)
                            .FldrelDFieldValue(0) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_1)
                            .FldrelDFieldValue(1) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_2)
                            .FldrelDFieldValue(2) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_3)
                            .FldrelDFieldValue(3) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_4)
                            .FldrelDFieldValue(4) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_5)
                            .FldrelDFieldValue(5) = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDFieldValue_6)
                            ' Unlike the QDBI branch, the HP layout carries its own 12-character
                            ' FldrelDIdKey column, separate from FldrelDId.
                            .FldrelDIdKey = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDIdKey)
                            .FldrelDRuleType = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDRuleType)
                            .FldrelDEnabledFlag = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDEnabledFlag)
                            .FldrelDYearStart1 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearStart1)
                            .FldrelDYearEnd1 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearEnd1)
                            .FldrelDYearStart2 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearStart2)
                            .FldrelDYearEnd2 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearEnd2)
                            .FldrelDYearStart3 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearStart3)
                            .FldrelDYearEnd3 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearEnd3)
                            .FldrelDYearStart4 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearStart4)
                            .FldrelDYearEnd4 = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDYearEnd4)
                            ' These 4-character HP date columns are read with COMPToVBDate, and
                            ' the audit time below is read with COMPToVar.
                            .FldrelDCdeModDate = QSSHPNET.COMPToVBDate(sHPInt.FldrelDCdeModDate)
                            .FldrelDAuditDate = QSSHPNET.COMPToVBDate(sHPInt.FldrelDAuditDate)
                            .FldrelDAuditId = QSSHPNET.HPStrToVBStr(sHPInt.FldrelDAuditId)
                            .FldrelDAuditTime = QSSHPNET.COMPToVar(sHPInt.FldrelDAuditTime, 0)
                        End With
                End Select
                Return Tempstructure
            Catch ex As Exception
                ' The user sees the message first, and then the caller gets an
                ' ApplicationException. That exception holds only the message and stack-trace
                ' text, not the original exception object.
                MsgBox($"Error in Public FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>{ex.Message.ToString}<stacktrace>{ex.StackTrace.ToString}")
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance, in the layout named by DataFormatString, through AsString.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a newly parsed structure boxed as the interface, and leaves this instance
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        'structure specific to interfacing to preserve backward compatibility with the HP DBMS.
        Private Structure HPStruct
            ''' <summary>
            ''' HP record layout, one byte per character: FldrelDId occupies bytes 0-11, and the six
            ''' field values fill 12-59 at 8 bytes each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FldrelDId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_6() As Char
            ''' <summary>
            ''' Bytes 60-71 hold the key, a column that exists only in the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FldrelDIdKey() As Char
            ''' <summary>
            ''' The rule type is byte 72 and the enabled flag is byte 73. The eight 4-byte year
            ''' columns follow at bytes 74-105.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FldrelDRuleType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FldrelDEnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd4() As Char
            ''' <summary>
            ''' The last four 4-byte columns fill bytes 106-121, which brings the record to its full
            ''' 122-byte width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDCdeModDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDAuditTime() As Char
            ''' <summary>
            ''' Produces a 122-character string from this structure's current field contents.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf gives the marshalled width, not the managed size. Here that width is
                    ' 122, the sum of the SizeConst values.
                    Dim tempSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tempSize)
                    Try
                        ' StructureToPtr writes each Char array as SizeConst bytes into the
                        ' unmanaged block, in declaration order.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, tempSize)
                    Finally
                        ' The Finally block releases the unmanaged block whether or not the copy
                        ' succeeds.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result has exactly as many characters as the array has bytes, so the
                    ' record width is kept.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct and does not change Me. Only the first 122 characters of str
            ''' matter, and any extra characters are ignored.
            ''' </summary>
            Friend Function FromString(str As String) As GLDSYS.D_FLDREL_DETAIL.HPStruct
                Try
                    Dim tempSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes and a terminator is added.
                    ' PtrToStructure then reads SizeOf(Me) bytes from it, so str is padded with
                    ' spaces to at least the full record width of 122 characters. Characters
                    ' outside the ANSI code page do not survive the conversion.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(tempSize))
                    ' Reads the buffer field by field in declaration order. For example, the
                    ' characters at positions 12-19 of str become FldrelDFieldValue_1, and
                    ' position 72 becomes FldrelDRuleType.
                    Dim tempObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' If PtrToStructure returns Nothing, an empty HPStruct whose arrays are
                    ' Nothing is substituted instead.
                    Dim myStructure As HPStruct = If(tempObject Is Nothing, New HPStruct, DirectCast(tempObject, HPStruct))
                    ' The buffer is no longer needed once PtrToStructure has copied its contents
                    ' into managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return myStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character. Chr uses the current ANSI code page, so byte 65
            ''' becomes "A".
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The width is taken from sHPInt rather than from the array, and it is used
                    ' only for the Nothing case.
                    Dim numberOfBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record: the full record width filled with
                        ' spaces.
                        Return New String(Space(1), numberOfBytes)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, so "AB" becomes 4 bytes.
                    ' That does not match the one-byte-per-character layout used by AsString and
                    ' FromString.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        'structure specific to interfacing to preserve backward compatibility with the QDBI DBMS.
        Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record layout, one byte per character: FldrelDId occupies bytes 0-11, and the
            ''' field values fill 12-59. There is no key column.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FldrelDId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDFieldValue_6() As Char
            ''' <summary>
            ''' The rule type is byte 60 and the enabled flag is byte 61. The year columns fill
            ''' bytes 62-93.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FldrelDRuleType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FldrelDEnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearStart4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FldrelDYearEnd4() As Char
            ''' <summary>
            ''' The four 8-byte columns fill bytes 94-125, for a total width of 126.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDCdeModDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FldrelDAuditTime() As Char
            ''' <summary>
            ''' Produces a 126-character string. The steps are the same as in HPStruct.AsString, but
            ''' with the wider QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tempSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tempSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, tempSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct, and Me is not modified. Characters beyond position 126 in
            ''' str are ignored.
            ''' </summary>
            Friend Function FromString(str As String) As GLDSYS.D_FLDREL_DETAIL.QDBIStruct
                Try
                    Dim tempSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to 126 characters, the full QDBI record
                    ' width, because PtrToStructure reads that many bytes from this buffer.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tempSize)))
                    Dim tempObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim myStructure As QDBIStruct = If(tempObject Is Nothing, New QDBIStruct, DirectCast(tempObject, QDBIStruct))
                    ' Freeing IntPtr.Zero, as happens for a Nothing str, does nothing.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return myStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The width comes from sQDBIInt, so a blank record here is 126 spaces.
                    Dim numberOfBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), numberOfBytes)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        ' Each byte becomes one character, so a 126-byte array gives a
                        ' 126-character string.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' Each character becomes two bytes. The output is twice the length of str, not
                    ' the record width.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_FLDREL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_FUNDS_XFR_DEF
        Implements IMasterfileRetriever

        'temp workarounds for getting rid of warning message from base interface.
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is set to an empty dictionary by the constructor below. A default-initialized
        ''' structure leaves both Tag and ExtraData as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        'end of temp workaround.
        Public IsDirty As Boolean 'not part of database data!
        ''' <summary>
        ''' Every database column is held as a String except the audit date and audit time, which
        ''' are typed below.
        ''' </summary>
        Public FxdRefDist As String 'distibution.
        Public FxdRefYear As String 'year.
        Public FxdRefType As String 'reference type.
        Public FxdClass As String 'class.
        Public FxdDiNo As String 'dist serial number.
        Public FxdYrNo As String 'year serial number.
        Public FxdType As String 'type. B=balance sheet. I=income statement.
        Public FxdCtl As String 'control account.
        Public FxdRfu1 As String 'na.
        Public FxdName As String 'name.
        Public FxdAcctclass As String 'account class. a=asset. l=liability. i=income statement.
        Public FxdDueFromOb As String 'due from other balance.
        Public FxdDueToOb As String 'due to other balance.
        Public FxdVdNo As String 'vendor number.
        Public FxdPaymentOb As String 'payment object balance.
        Public FxdRfu2 As String 'na.
        ''' <summary>
        ''' Date and time are kept as separate fields, so a full audit timestamp needs both
        ''' FxdAuditDate and FxdAuditTime.
        ''' </summary>
        Public FxdAuditDate As Date 'last change date.
        Public FxdAuditId As String 'last change id.
        Public FxdAuditTime As Integer 'last change time of day.
        ''' <summary>
        ''' Being Shared, one HPStruct and one QDBIStruct exist for all D_FUNDS_XFR_DEF values.
        ''' Whatever one value writes into them can be seen by every other value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument value is not read. Any string, including Nothing, gives the same result:
        ''' Tag gets a new object, and ExtraData gets an empty dictionary.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure
End Class
