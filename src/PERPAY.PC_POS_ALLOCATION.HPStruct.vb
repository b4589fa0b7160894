' Converts one employee position allocation record between a fixed-width text line and the
' PC_POS_ALLOCATION structure, in either a QDBI layout or, for any other format name, an HP
' layout. For the HP layout, the private HPStruct mirrors the record as 35 fixed-length character
' fields, and the marshaller maps it to and from a 220-byte block. The public FromString parses
' the text into the layout held in sHPInt or sQDBIInt, then converts each raw field into a typed
' field of a new PC_POS_ALLOCATION. ObjectToString and StringToObject expose this conversion
' through IMasterfileRetriever, so callers can work with the record without knowing its type.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Structure PC_POS_ALLOCATION  '  EMPLOYEE POSITION ALLOCATION
        Implements TELTANORNetBase.IMasterfileRetriever

        Private Structure HPStruct
            ''' <summary>
            ''' Declaration order and each SizeConst set the byte offsets, because every character
            ''' marshals to one byte. For example, PcpaPosition covers offsets 7 to 12 (after 3 plus
            ''' 4), and PcpaComment covers 47 to 76. Resizing or reordering a field shifts every
            ''' field after it and breaks existing records.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcpaDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcpaYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcpaPosition() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcpaLocation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcpaFunction() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcpaPercentage() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcpaFundingClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PcpaComment() As Char
            ''' <summary>
            ''' Each of the seven day blocks is 17 bytes: a 1-byte day, then an 8-byte start time
            ''' and an 8-byte end time. Day 1 starts at offset 77, so day 7 starts at 77 + 6 × 17 =
            ''' 179 and ends at 195.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcpaWork_day7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_startTime7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaWork_endTime7() As Char
            ''' <summary>
            ''' The three audit fields sit at offsets 196, 204 and 212, so the record ends at byte
            ''' 219, a total width of 220.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcpaAuditTime() As Char

            ''' <summary>
            ''' Copies this structure's marshalled bytes to an unmanaged block and back into a
            ''' managed array, then turns each byte into one character. The result is as long as the
            ''' marshalled size, which matches the width that FromString expects, so the two calls
            ''' round-trip the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte


                    ' The Finally below frees the block even if StructureToPtr or Copy throws, so
                    ' an error does not leak unmanaged memory.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Chr converts each byte on its own, using the current code page for values
                    ' above 127, so the output has exactly one character per byte.
                    AsString = ByteArrayToString(arr)

                Catch ex As Exception
                    ' The error is shown to the user and then raised again as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as InnerException, so callers
                    ' receive only that text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Me supplies only the type and size here, and the result is always a new structure.
            ''' A shorter input is first padded with spaces to the record length. Characters beyond
            ''' the record width are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' If PtrToStructure throws, control jumps to the Catch before FreeHGlobal runs.
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure always reads the full marshalled size, so padding a short
                    ' string makes sure that many bytes exist in the ANSI buffer.
                    ' StringToHGlobalAnsi writes one byte per character, which matches the
                    ' one-byte-per-character layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim newHPStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, [GetType]()), HPStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays in
                    ' newHPStruct, so the unmanaged buffer can be released here.
                    Marshal.FreeHGlobal(ptr)
                    FromString = newHPStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Shared helper used by AsString. It maps raw bytes to a string, one character per
            ''' byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    '  declare dimensions 
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A missing array yields a string of spaces as wide as sHPInt's marshalled
                    ' layout, which is 220 spaces for this record.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    ' The loop builds the string by appending one character at a time, so the
                    ' output length always equals the byte count.
                    For Each byteBuffer As Byte In byteArray
                        result &= Chr(byteBuffer).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 with two bytes per character, so 220 characters become
            ''' 440 bytes. This is not the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds a new PC_POS_ALLOCATION from one record line. The selected raw layout is parsed
        ''' into the matching member (sQDBIInt or sHPInt), and that member keeps the parsed result
        ''' after the call. Each typed field is then filled through a conversion helper chosen for
        ''' the kind of field: text, date, unsigned number or packed or signed number.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PC_POS_ALLOCATION
            Try
                Dim Obj As New PC_POS_ALLOCATION          '  remember the .net environment is case sensitive
                ' The format name is upper-cased and trimmed first, so " qdbi " also picks the
                ' QDBI branch. Every other value, including an empty one, falls through to the HP
                ' branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"     '  QDBI
                        ' This overwrites sQDBIInt with the parsed line before any field is read,
                        ' so the field reads below all see this record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In the QDBI layout, the district number goes through DeflateString with
                        ' width 3 and fill "0", and the year goes through QDBIYearToVBStr. The HP
                        ' branch passes both through HPStrToVBStr unchanged.
                        Obj.PcpaDiNo = DeflateString(sQDBIInt.PcpaDiNo, 3, "0", True)
                        Obj.PcpaYrNo = QDBIYearToVBStr(sQDBIInt.PcpaYrNo, "XX")
                        Obj.PcpaPosition = HPStrToVBStr(sQDBIInt.PcpaPosition)
                        Obj.PcpaDateStart = HPUnsignedNumToVBDate(sQDBIInt.PcpaDateStart)
                        Obj.PcpaDateEnd = HPUnsignedNumToVBDate(sQDBIInt.PcpaDateEnd)
                        Obj.PcpaLocation = HPStrToVBStr(sQDBIInt.PcpaLocation)
                        Obj.PcpaFunction = HPStrToVBStr(sQDBIInt.PcpaFunction)
                        ' The QDBI percentage is read as a signed number with argument 4. The HP
                        ' branch instead decodes it with COMP3ToVar(…, 3, 4).
                        Obj.PcpaPercentage = QDBISignedNumToVar(sQDBIInt.PcpaPercentage, 4)
                        Obj.PcpaFundingClass = HPStrToVBStr(sQDBIInt.PcpaFundingClass)
                        Obj.PcpaComment = HPStrToVBStr(sQDBIInt.PcpaComment)
                        Obj.PcpaWork_day1 = HPStrToVBStr(sQDBIInt.PcpaWork_day1)
                        ' Every start and end time, and the audit time below, is converted with
                        ' HPUnsignedNumToVar and a second argument of 0 in both branches. Only the
                        ' year, district number and percentage conversions differ between layouts.
                        Obj.PcpaWork_startTime1 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime1, 0)
                        Obj.PcpaWork_endTime1 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime1, 0)
                        Obj.PcpaWork_day2 = HPStrToVBStr(sQDBIInt.PcpaWork_day2)
                        Obj.PcpaWork_startTime2 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime2, 0)
                        Obj.PcpaWork_endTime2 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime2, 0)
                        Obj.PcpaWork_day3 = HPStrToVBStr(sQDBIInt.PcpaWork_day3)
                        Obj.PcpaWork_startTime3 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime3, 0)
                        Obj.PcpaWork_endTime3 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime3, 0)
                        Obj.PcpaWork_day4 = HPStrToVBStr(sQDBIInt.PcpaWork_day4)
                        Obj.PcpaWork_startTime4 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime4, 0)
                        Obj.PcpaWork_endTime4 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime4, 0)
                        Obj.PcpaWork_day5 = HPStrToVBStr(sQDBIInt.PcpaWork_day5)
                        Obj.PcpaWork_startTime5 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime5, 0)
                        Obj.PcpaWork_endTime5 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime5, 0)
                        Obj.PcpaWork_day6 = HPStrToVBStr(sQDBIInt.PcpaWork_day6)
                        Obj.PcpaWork_startTime6 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime6, 0)
                        Obj.PcpaWork_endTime6 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime6, 0)
                        Obj.PcpaWork_day7 = HPStrToVBStr(sQDBIInt.PcpaWork_day7)
                        Obj.PcpaWork_startTime7 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_startTime7, 0)
                        Obj.PcpaWork_endTime7 = HPUnsignedNumToVar(sQDBIInt.PcpaWork_endTime7, 0)
                        Obj.PcpaAuditId = HPStrToVBStr(sQDBIInt.PcpaAuditId)
                        Obj.PcpaAuditDate = HPUnsignedNumToVBDate(sQDBIInt.PcpaAuditDate)
                        Obj.PcpaAuditTime = HPUnsignedNumToVar(sQDBIInt.PcpaAuditTime, 0)
                    Case Else         '  HP
                        ' The HP path parses through HPStruct.FromString, so the line is padded to
                        ' 220 characters and split at the fixed offsets declared above.
                        sHPInt = sHPInt.FromString(str)
                        Obj.PcpaDiNo = HPStrToVBStr(sHPInt.PcpaDiNo)
                        Obj.PcpaYrNo = HPStrToVBStr(sHPInt.PcpaYrNo)
                        Obj.PcpaPosition = HPStrToVBStr(sHPInt.PcpaPosition)
                        Obj.PcpaDateStart = HPUnsignedNumToVBDate(sHPInt.PcpaDateStart)
                        Obj.PcpaDateEnd = HPUnsignedNumToVBDate(sHPInt.PcpaDateEnd)
                        Obj.PcpaLocation = HPStrToVBStr(sHPInt.PcpaLocation)
                        Obj.PcpaFunction = HPStrToVBStr(sHPInt.PcpaFunction)
                        ' PcpaPercentage occupies 4 bytes in HPStruct, and the record is decoded
                        ' with COMP3ToVar using arguments 3 and 4.
                        Obj.PcpaPercentage = COMP3ToVar(sHPInt.PcpaPercentage, 3, 4)
                        Obj.PcpaFundingClass = HPStrToVBStr(sHPInt.PcpaFundingClass)
                        Obj.PcpaComment = HPStrToVBStr(sHPInt.PcpaComment)
                        Obj.PcpaWork_day1 = HPStrToVBStr(sHPInt.PcpaWork_day1)
                        Obj.PcpaWork_startTime1 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime1, 0)
                        Obj.PcpaWork_endTime1 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime1, 0)
                        Obj.PcpaWork_day2 = HPStrToVBStr(sHPInt.PcpaWork_day2)
                        Obj.PcpaWork_startTime2 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime2, 0)
                        Obj.PcpaWork_endTime2 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime2, 0)
                        Obj.PcpaWork_day3 = HPStrToVBStr(sHPInt.PcpaWork_day3)
                        Obj.PcpaWork_startTime3 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime3, 0)
                        Obj.PcpaWork_endTime3 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime3, 0)
                        Obj.PcpaWork_day4 = HPStrToVBStr(sHPInt.PcpaWork_day4)
                        Obj.PcpaWork_startTime4 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime4, 0)
                        Obj.PcpaWork_endTime4 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime4, 0)
                        Obj.PcpaWork_day5 = HPStrToVBStr(sHPInt.PcpaWork_day5)
                        Obj.PcpaWork_startTime5 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime5, 0)
                        Obj.PcpaWork_endTime5 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime5, 0)
                        Obj.PcpaWork_day6 = HPStrToVBStr(sHPInt.PcpaWork_day6)
                        Obj.PcpaWork_startTime6 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime6, 0)
                        Obj.PcpaWork_endTime6 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime6, 0)
                        Obj.PcpaWork_day7 = HPStrToVBStr(sHPInt.PcpaWork_day7)
                        Obj.PcpaWork_startTime7 = HPUnsignedNumToVar(sHPInt.PcpaWork_startTime7, 0)
                        Obj.PcpaWork_endTime7 = HPUnsignedNumToVar(sHPInt.PcpaWork_endTime7, 0)
                        Obj.PcpaAuditId = HPStrToVBStr(sHPInt.PcpaAuditId)
                        Obj.PcpaAuditDate = HPUnsignedNumToVBDate(sHPInt.PcpaAuditDate)
                        Obj.PcpaAuditTime = HPUnsignedNumToVar(sHPInt.PcpaAuditTime, 0)
                End Select
                ' Only the new Obj is returned. Apart from the parse buffer assigned above, the
                ' instance this method is called on is not changed.
                FromString = Obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Ignores obj and returns AsString(DataFormatString) for the instance the call is made on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the record parsed by FromString. Converting the structure to
        ''' IMasterfileRetriever boxes a copy of it.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
