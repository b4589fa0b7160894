' Converts a fixed-width text record into a PC_ASN_ALLOCATION value. The private HPStruct
' describes the record's layout as fixed-length character arrays. Its FromString lays a padded
' string over that layout, and its AsString turns the layout back into one character per byte. The
' public FromString chooses a raw layout by format code, fills sQDBIInt or sHPInt with it, and
' then converts each raw field into the typed members of the outer structure through the QSSHPNET
' helpers. ObjectToString and StringToObject expose the conversions through IMasterfileRetriever.
#Region "Option Statements"
Option Strict On
Option Explicit On
#End Region

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure PC_ASN_ALLOCATION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Raw record layout. A VB structure is laid out sequentially, so each field starts where
        ''' the previous one ends and its SizeConst gives its width. The widths add up to 225
        ''' characters, and every text slice is taken at these cumulative offsets. Changing,
        ''' inserting or reordering a field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets within the record: DiNo 0-2, Ssn 3-11, YrNo 12-15, Seq 16-17, DateStart
            ''' 18-25, DateEnd 26-33, Location 34-37, Function 38-43, Percentage 44-47, FundingClass
            ''' 48-51, Comment 52-81.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaaDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaaSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaLocation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaaFunction() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaPercentage() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaFundingClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PcaaComment() As Char
            ''' <summary>
            ''' Seven day groups follow, each 1 + 8 + 8 = 17 characters wide. Group 1 starts at
            ''' offset 82, group 2 at 99, and group 7 at 184, ending at offset 200.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime7() As Char
            ''' <summary>
            ''' The three audit fields close the record at offsets 201-208, 209-216 and 217-224,
            ''' which makes the total width 225.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditTime() As Char

            ''' <summary>
            ''' Serialises the structure by marshalling it into unmanaged memory, copying those
            ''' bytes into a managed array and mapping each byte to one character with
            ''' ByteArrayToString. The result is as long as the marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me) ' so number of bytes the structure takes
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte ' create a byte array of that size
                    Dim pStructure As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each char array as its fixed SizeConst slot, so
                        ' the bytes come out in the field order declared above.
                        Marshal.StructureToPtr(Me, pStructure, True)
                        Marshal.Copy(pStructure, arr, 0, iLen)
                    Finally
                        ' The Finally block releases the unmanaged buffer even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(pStructure)
                    End Try
                    ' The conversion happens after the buffer is freed, because it only reads the
                    ' managed copy in arr.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every handler in this file first shows a blocking message box and then
                    ' throws a new ApplicationException. The original exception survives only as
                    ' text inside the new message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct and leaves this one unchanged. Only Me.GetType and the layout
            ''' are used. A shorter input is first padded with spaces to one full record, because
            ''' PtrToStructure reads the whole marshalled size from the copied string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me) ' so number of bytes the structure takes
                    ' For example, a 10-character input against a 225-character layout gets 215
                    ' trailing spaces. Input longer than the layout is passed whole, but
                    ' PtrToStructure reads only the first marshalled-size bytes. A Nothing input
                    ' is passed through without padding.
                    Dim pStructure As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' Me.GetType gives HPStruct, so the unmanaged bytes are read back with the
                    ' same layout that AsString writes.
                    Dim myStruct As HPStruct = CType(Marshal.PtrToStructure(pStructure, Me.GetType), HPStruct)
                    ' The buffer is freed only after PtrToStructure has copied its bytes into
                    ' managed arrays, so myStruct does not depend on it.
                    Marshal.FreeHGlobal(pStructure)
                    Return myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a string with exactly one character per byte through Chr. Bytes below 128 map
            ''' to the same ASCII characters; higher bytes map through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The fallback length is taken from sHPInt's marshalled size, not from the
                    ' array that was passed in.
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a record made entirely of spaces, one for each
                        ' byte of the layout.
                        Return New String(CChar(Space(1)), iLen)
                    Else
                        Dim serializedString As String = ""
                        ' Each concatenation creates a new string, so a 225-byte record goes
                        ' through 225 intermediate strings.
                        For Each aByte As Byte In byteArray
                            serializedString += Chr(aByte).ToString
                        Next
                        Return serializedString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character. Its output is therefore
            ''' twice the length of the string and does not use the one-byte-per-character form of
            ''' ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Parses one raw record into a new PC_ASN_ALLOCATION. The record is first laid over a raw
        ''' structure chosen by format code, and each slice is then converted into a typed member.
        ''' Me is not filled; the result is a separate value.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, DataFormatString As String) As PC_ASN_ALLOCATION
            Dim newObject As PC_ASN_ALLOCATION
            Try
                ' Setting a structure to Nothing gives every member its default value. This
                ' initialises the local before any member is assigned, and each branch then
                ' assigns every member.
                newObject = Nothing
                ' The format code is matched without regard to case or surrounding spaces, so "
                ' qdbi " selects the QDBI branch. Every other code, including an empty one, falls
                ' to the Case Else layout.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed raw record is stored in the sQDBIInt field, not a local. Each
                        ' call overwrites it, and the field keeps the last record read in this
                        ' format.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Unlike the Case Else branch, DiNo here goes through DeflateString with
                        ' width 3 and fill "0". YrNo goes through QDBIYearToVBStr, and Percentage
                        ' through QDBISignedNumToVar.
                        newObject.PcaaDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PcaaDiNo), 3, "0", True)
                        ' The CType to Integer is a narrowing conversion that throws if the
                        ' helper's value does not fit. Nine decimal digits reach at most
                        ' 999,999,999, which is below Integer.MaxValue of 2,147,483,647.
                        newObject.PcaaSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaSsn), 0), Integer)
                        newObject.PcaaYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PcaaYrNo), "XX")
                        newObject.PcaaSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaSeq))
                        newObject.PcaaDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcaaDateStart))
                        newObject.PcaaDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcaaDateEnd))
                        newObject.PcaaLocation = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaLocation))
                        newObject.PcaaFunction = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaFunction))
                        newObject.PcaaPercentage = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcaaPercentage), 4))
                        newObject.PcaaFundingClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaFundingClass))
                        newObject.PcaaComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaComment))
                        newObject.PcaaWork_day1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day1))
                        ' The start and end times of all seven day groups go through the same
                        ' unsigned conversion and Integer narrowing. Eight digits reach at most
                        ' 99,999,999.
                        newObject.PcaaWork_startTime1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime1), 0), Integer)
                        newObject.PcaaWork_endTime1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime1), 0), Integer)
                        newObject.PcaaWork_day2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day2))
                        newObject.PcaaWork_startTime2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime2), 0), Integer)
                        newObject.PcaaWork_endTime2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime2), 0), Integer)
                        newObject.PcaaWork_day3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day3))
                        newObject.PcaaWork_startTime3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime3), 0), Integer)
                        newObject.PcaaWork_endTime3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime3), 0), Integer)
                        newObject.PcaaWork_day4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day4))
                        newObject.PcaaWork_startTime4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime4), 0), Integer)
                        newObject.PcaaWork_endTime4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime4), 0), Integer)
                        newObject.PcaaWork_day5 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day5))
                        newObject.PcaaWork_startTime5 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime5), 0), Integer)
                        newObject.PcaaWork_endTime5 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime5), 0), Integer)
                        newObject.PcaaWork_day6 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day6))
                        newObject.PcaaWork_startTime6 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime6), 0), Integer)
                        newObject.PcaaWork_endTime6 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime6), 0), Integer)
                        newObject.PcaaWork_day7 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaWork_day7))
                        newObject.PcaaWork_startTime7 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_startTime7), 0), Integer)
                        newObject.PcaaWork_endTime7 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaWork_endTime7), 0), Integer)
                        newObject.PcaaAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcaaAuditId))
                        newObject.PcaaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcaaAuditDate))
                        newObject.PcaaAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcaaAuditTime), 0), Integer)
                    Case Else
                        ' The Case Else branch lays the record over HPStruct through sHPInt. The
                        ' padding rule in HPStruct.FromString applies, so short input is filled
                        ' with spaces before marshalling.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout DiNo and YrNo are plain text slices, while the QDBI
                        ' branch runs them through special conversions.
                        newObject.PcaaDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaDiNo))
                        newObject.PcaaSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaSsn), 0), Integer)
                        newObject.PcaaYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaYrNo))
                        newObject.PcaaSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaSeq))
                        newObject.PcaaDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PcaaDateStart))
                        newObject.PcaaDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PcaaDateEnd))
                        newObject.PcaaLocation = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaLocation))
                        newObject.PcaaFunction = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaFunction))
                        ' Percentage is decoded from its 4-character slice with COMP3ToVar, given
                        ' 3 and 4, and then narrowed to Double.
                        newObject.PcaaPercentage = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.PcaaPercentage), 3, 4), Double)
                        newObject.PcaaFundingClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaFundingClass))
                        newObject.PcaaComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaComment))
                        newObject.PcaaWork_day1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day1))
                        newObject.PcaaWork_startTime1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime1), 0), Integer)
                        newObject.PcaaWork_endTime1 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime1), 0), Integer)
                        newObject.PcaaWork_day2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day2))
                        newObject.PcaaWork_startTime2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime2), 0), Integer)
                        newObject.PcaaWork_endTime2 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime2), 0), Integer)
                        newObject.PcaaWork_day3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day3))
                        newObject.PcaaWork_startTime3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime3), 0), Integer)
                        newObject.PcaaWork_endTime3 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime3), 0), Integer)
                        newObject.PcaaWork_day4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day4))
                        newObject.PcaaWork_startTime4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime4), 0), Integer)
                        newObject.PcaaWork_endTime4 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime4), 0), Integer)
                        newObject.PcaaWork_day5 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day5))
                        newObject.PcaaWork_startTime5 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime5), 0), Integer)
                        newObject.PcaaWork_endTime5 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime5), 0), Integer)
                        newObject.PcaaWork_day6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day6))
                        newObject.PcaaWork_startTime6 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime6), 0), Integer)
                        newObject.PcaaWork_endTime6 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime6), 0), Integer)
                        newObject.PcaaWork_day7 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaWork_day7))
                        newObject.PcaaWork_startTime7 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_startTime7), 0), Integer)
                        newObject.PcaaWork_endTime7 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaWork_endTime7), 0), Integer)
                        newObject.PcaaAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcaaAuditId))
                        newObject.PcaaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PcaaAuditDate))
                        newObject.PcaaAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcaaAuditTime), 0), Integer)
                End Select
                ' Assigning to the function name sets the return value, which is returned when the
                ' Try block ends.
                FromString = newObject
            Catch ex As Exception
                ' If the inner FromString fails, the user sees two message boxes: one from the
                ' inner handler and this one. The caller receives an ApplicationException whose
                ' text contains both messages.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this instance, not the obj parameter, by passing the format code to AsString.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result of FromString is boxed into the interface type because PC_ASN_ALLOCATION is a
        ''' structure. This instance's own members are not assigned.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function
    End Structure

End Class
