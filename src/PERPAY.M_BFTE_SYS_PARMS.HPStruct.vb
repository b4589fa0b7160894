' Converts one fixed-width parameter record between its stored text form and the M_BFTE_SYS_PARMS
' structure. Reading goes through the public FromString, which picks a raw layout from the
' data-format code: "QDBI" is read into sQDBIInt, and anything else is read into sHPInt using the
' nested HPStruct layout. It then converts each raw field into a typed member of a new structure.
' Writing uses HPStruct.AsString, which marshals the raw fields back into one string of the same
' length. The IMasterfileRetriever methods only forward to AsString and FromString. Each method
' shows a message box before rethrowing any failure as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_BFTE_SYS_PARMS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Byte image of one stored record. Marshalling lays the fields out in declaration order
        ''' with exactly the SizeConst widths, so adding, removing, reordering or resizing a field
        ''' moves every later field. The widths add up to 136 characters.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' BfspDist and BfspYear, followed by the eight BfspAcField slots, are 2 characters
            ''' each. Public FromString turns the eight slots into BfspAcField(0) through
            ''' BfspAcField(7) on the outer structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BfspAcHeading() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BfspAcPrompt() As Char
            ''' <summary>
            ''' The ids, dates and times from here to BfspLastRfuTime are 4 characters each. The
            ''' default branch of Public FromString reads the ids as text, the dates through
            ''' COMPToVBDate and the times through COMPToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastSynchId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp0020Id() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp02poId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastRfuId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastSynchDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp0020Date() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp02poDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastRfuDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastSynchTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp0020Time() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastPp02poTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspLastRfuTime() As Char
            ''' <summary>
            ''' Eight single-character flags, read as text by Public FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspCtlReqSchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspCtlReqRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspUseFteAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspManufactureFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspLockPos() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspQuestionPreset() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspEnforceBfte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspRequireDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BfspFlagRfu() As Char
            ''' <summary>
            ''' BfspNextId and BfspAuditTime are read as numbers through COMPToVar, BfspAuditDate as
            ''' a date, and BfspAuditId as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspNextId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspAuditTime() As Char

            ''' <summary>
            ''' Marshals this instance into unmanaged memory, copies those bytes into a managed
            ''' buffer of the same size, and turns the buffer into a string with one character per
            ''' byte. The result is the fixed-width record text that FromString reads back.
            ''' </summary>
            Friend Function AsString() As String 'makes a string from this structure in preparation for writing to disk
                Try
                    'IF YOU CHANGE THE STRINGS YOU MUST CHANGE THEIR LENGTHS THERE ALSO - IF THEY DO NOT BECOME EQUAL
                    'DURING STRUCT MARSHALLING, BAD THINGS WILL HAPPEN.
                    Dim lngStructSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer is sized from the same SizeOf value as the allocation, so Copy
                    ' fills it exactly, with no trailing bytes left unset.
                    Dim buffer(0 To Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    ' Unmanaged scratch memory holds the marshalled record for the length of the
                    ' copy only.
                    Dim NavPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lngStructSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, NavPtr, True)
                        Runtime.InteropServices.Marshal.Copy(NavPtr, buffer, 0, (lngStructSize))
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(NavPtr)
                    End Try

                    ' For example, the 2-character BfspDist "01" becomes the first two characters
                    ' of the returned string, and BfspYear follows at offsets 2 and 3.
                    Return ByteArrayToString(buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct parsed from str and leaves this instance unchanged. Me is
            ''' used only for its size and its type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_BFTE_SYS_PARMS.HPStruct 'takes in a string and puts the data into this structure
                Try
                    ' This size is both the padded text length and the byte count that
                    ' PtrToStructure reads.
                    Dim lngStructSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text as ANSI bytes plus a terminating zero.
                    ' PtrToStructure then reads SizeOf(Me) bytes, so a shorter str is first padded
                    ' with spaces to the record length; extra characters are ignored.
                    Dim temp As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngStructSize)))

                    ' PtrToStructure slices the unmanaged bytes into the fixed-size Char arrays in
                    ' field order. A 136-character string fills every field from its own offset.
                    Dim MyStruct As PERPAY.M_BFTE_SYS_PARMS.HPStruct = _
                        CType(Runtime.InteropServices.Marshal.PtrToStructure(temp, Me.GetType), _
                                   PERPAY.M_BFTE_SYS_PARMS.HPStruct)

                    ' The ANSI copy is no longer needed once PtrToStructure has copied the data
                    ' into managed arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(temp)
                    Return MyStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the string length always equals the
            ''' array length. For example, byte 65 gives "A", and 136 bytes give a 136-character
            ''' record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' sHPInt is an HPStruct, so this is the same record size that AsString
                    ' allocates.
                    Dim lngStructSize As Integer = Runtime.InteropServices.Marshal.SizeOf(PERPAY.M_BFTE_SYS_PARMS.sHPInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a record of all spaces at the full record length,
                        ' rather than an empty string.
                        Return New String(Space(1), lngStructSize)
                    End If

                    Dim temp As String = ""
                    For Each b As Byte In byteArray
                        temp = temp & Chr(b).ToString
                    Next
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character (UTF-16 little-endian, no byte-order
            ''' mark). A 136-character record would give 272 bytes, not the one byte per character
            ''' that ByteArrayToString reads back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


#Region "Built In Functions"

        ''' <summary>
        ''' Parses record text into a new M_BFTE_SYS_PARMS, choosing the raw layout and the numeric
        ''' and date converters by format code. The raw record it parses stays in sQDBIInt or sHPInt
        ''' after the call returns.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BFTE_SYS_PARMS
            Try

                ' Every member is filled from a fresh structure. A member that the chosen branch
                ' does not assign keeps whatever the Nothing constructor gave it.
                Dim structTemp As New M_BFTE_SYS_PARMS(Nothing)
                ' The format code is matched without regard to case or surrounding spaces, so "
                ' qdbi " selects the QDBI branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI" '"QDBI"
                        ' The QDBI branch reads through sQDBIInt and its own FromString, so its
                        ' raw layout is the one for that format, not HPStruct.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Only in this branch are BfspDist and BfspYear passed through
                        ' DeflateString and QDBIYearToVBStr instead of HPStrToVBStr.
                        structTemp.BfspDist = CStr(DeflateString(sQDBIInt.BfspDist, 2, "0", True))
                        structTemp.BfspYear = QDBIYearToVBStr(sQDBIInt.BfspYear, "XX")
                        structTemp.BfspAcField(0) = HPStrToVBStr(sQDBIInt.BfspAcField_1)
                        structTemp.BfspAcField(1) = HPStrToVBStr(sQDBIInt.BfspAcField_2)
                        structTemp.BfspAcField(2) = HPStrToVBStr(sQDBIInt.BfspAcField_3)
                        structTemp.BfspAcField(3) = HPStrToVBStr(sQDBIInt.BfspAcField_4)
                        structTemp.BfspAcField(4) = HPStrToVBStr(sQDBIInt.BfspAcField_5)
                        structTemp.BfspAcField(5) = HPStrToVBStr(sQDBIInt.BfspAcField_6)
                        structTemp.BfspAcField(6) = HPStrToVBStr(sQDBIInt.BfspAcField_7)
                        structTemp.BfspAcField(7) = HPStrToVBStr(sQDBIInt.BfspAcField_8)
                        structTemp.BfspAcHeading = HPStrToVBStr(sQDBIInt.BfspAcHeading)
                        structTemp.BfspAcPrompt = HPStrToVBStr(sQDBIInt.BfspAcPrompt)
                        structTemp.BfspLastSynchId = HPStrToVBStr(sQDBIInt.BfspLastSynchId)
                        structTemp.BfspLastPp0020Id = HPStrToVBStr(sQDBIInt.BfspLastPp0020Id)
                        structTemp.BfspLastPp02poId = HPStrToVBStr(sQDBIInt.BfspLastPp02poId)
                        structTemp.BfspLastRfuId = HPStrToVBStr(sQDBIInt.BfspLastRfuId)
                        ' QDBI dates and times use the HPUnsigned converters, where the default
                        ' branch uses the COMP converters for the same members.
                        structTemp.BfspLastSynchDate = HPUnsignedNumToVBDate(sQDBIInt.BfspLastSynchDate)
                        structTemp.BfspLastPp0020Date = HPUnsignedNumToVBDate(sQDBIInt.BfspLastPp0020Date)
                        structTemp.BfspLastPp02poDate = HPUnsignedNumToVBDate(sQDBIInt.BfspLastPp02poDate)
                        structTemp.BfspLastRfuDate = HPUnsignedNumToVBDate(sQDBIInt.BfspLastRfuDate)
                        ' The converted number is forced to Integer with CInt. The 0 argument is
                        ' passed to the converter along with the raw field.
                        structTemp.BfspLastSynchTime = CInt(HPUnsignedNumToVar(sQDBIInt.BfspLastSynchTime, 0))
                        structTemp.BfspLastPp0020Time = CInt(HPUnsignedNumToVar(sQDBIInt.BfspLastPp0020Time, 0))
                        structTemp.BfspLastPp02poTime = CInt(HPUnsignedNumToVar(sQDBIInt.BfspLastPp02poTime, 0))
                        structTemp.BfspLastRfuTime = CInt(HPUnsignedNumToVar(sQDBIInt.BfspLastRfuTime, 0))
                        structTemp.BfspCtlReqSchedule = HPStrToVBStr(sQDBIInt.BfspCtlReqSchedule)
                        structTemp.BfspCtlReqRange = HPStrToVBStr(sQDBIInt.BfspCtlReqRange)
                        structTemp.BfspUseFteAdj = HPStrToVBStr(sQDBIInt.BfspUseFteAdj)
                        structTemp.BfspManufactureFte = HPStrToVBStr(sQDBIInt.BfspManufactureFte)
                        structTemp.BfspLockPos = HPStrToVBStr(sQDBIInt.BfspLockPos)
                        structTemp.BfspQuestionPreset = HPStrToVBStr(sQDBIInt.BfspQuestionPreset)
                        structTemp.BfspEnforceBfte = HPStrToVBStr(sQDBIInt.BfspEnforceBfte)
                        structTemp.BfspRequireDesc = HPStrToVBStr(sQDBIInt.BfspRequireDesc)
                        structTemp.BfspFlagRfu = HPStrToVBStr(sQDBIInt.BfspFlagRfu)
                        structTemp.BfspNextId = CInt(HPUnsignedNumToVar(sQDBIInt.BfspNextId, 0))
                        structTemp.BfspAuditId = HPStrToVBStr(sQDBIInt.BfspAuditId)
                        structTemp.BfspAuditDate = HPUnsignedNumToVBDate(sQDBIInt.BfspAuditDate)
                        structTemp.BfspAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.BfspAuditTime, 0))
                        ' The five BfspAcDisp members are filled only for QDBI, because HPStruct
                        ' has no matching fields.
                        structTemp.BfspAcDisp(0) = HPStrToVBStr(sQDBIInt.BfspAcDisp_1)
                        structTemp.BfspAcDisp(1) = HPStrToVBStr(sQDBIInt.BfspAcDisp_2)
                        structTemp.BfspAcDisp(2) = HPStrToVBStr(sQDBIInt.BfspAcDisp_3)
                        structTemp.BfspAcDisp(3) = HPStrToVBStr(sQDBIInt.BfspAcDisp_4)
                        structTemp.BfspAcDisp(4) = HPStrToVBStr(sQDBIInt.BfspAcDisp_5)

                    ' Any other code, including an empty or missing one, is parsed with the
                    ' HPStruct layout.
                    Case Else 'Includes vbnull strings as well

                        ' The parsed raw record is stored in sHPInt before conversion, so sHPInt
                        ' holds the last record read in this format.
                        sHPInt = sHPInt.FromString(str)

                        structTemp.BfspDist = HPStrToVBStr(sHPInt.BfspDist)
                        structTemp.BfspYear = HPStrToVBStr(sHPInt.BfspYear)
                        structTemp.BfspAcField(0) = HPStrToVBStr(sHPInt.BfspAcField_1)
                        structTemp.BfspAcField(1) = HPStrToVBStr(sHPInt.BfspAcField_2)
                        structTemp.BfspAcField(2) = HPStrToVBStr(sHPInt.BfspAcField_3)
                        structTemp.BfspAcField(3) = HPStrToVBStr(sHPInt.BfspAcField_4)
                        structTemp.BfspAcField(4) = HPStrToVBStr(sHPInt.BfspAcField_5)
                        structTemp.BfspAcField(5) = HPStrToVBStr(sHPInt.BfspAcField_6)
                        structTemp.BfspAcField(6) = HPStrToVBStr(sHPInt.BfspAcField_7)
                        structTemp.BfspAcField(7) = HPStrToVBStr(sHPInt.BfspAcField_8)
                        structTemp.BfspAcHeading = HPStrToVBStr(sHPInt.BfspAcHeading)
                        structTemp.BfspAcPrompt = HPStrToVBStr(sHPInt.BfspAcPrompt)
                        structTemp.BfspLastSynchId = HPStrToVBStr(sHPInt.BfspLastSynchId)
                        structTemp.BfspLastPp0020Id = HPStrToVBStr(sHPInt.BfspLastPp0020Id)
                        structTemp.BfspLastPp02poId = HPStrToVBStr(sHPInt.BfspLastPp02poId)
                        structTemp.BfspLastRfuId = HPStrToVBStr(sHPInt.BfspLastRfuId)
                        ' The 4-character date fields are converted with COMPToVBDate, and the
                        ' time, NextId and AuditTime fields with COMPToVar.
                        structTemp.BfspLastSynchDate = COMPToVBDate(sHPInt.BfspLastSynchDate)
                        structTemp.BfspLastPp0020Date = COMPToVBDate(sHPInt.BfspLastPp0020Date)
                        structTemp.BfspLastPp02poDate = COMPToVBDate(sHPInt.BfspLastPp02poDate)
                        structTemp.BfspLastRfuDate = COMPToVBDate(sHPInt.BfspLastRfuDate)
                        structTemp.BfspLastSynchTime = CInt(COMPToVar(sHPInt.BfspLastSynchTime, 0))
                        structTemp.BfspLastPp0020Time = CInt(COMPToVar(sHPInt.BfspLastPp0020Time, 0))
                        structTemp.BfspLastPp02poTime = CInt(COMPToVar(sHPInt.BfspLastPp02poTime, 0))
                        structTemp.BfspLastRfuTime = CInt(COMPToVar(sHPInt.BfspLastRfuTime, 0))
                        structTemp.BfspCtlReqSchedule = HPStrToVBStr(sHPInt.BfspCtlReqSchedule)
                        structTemp.BfspCtlReqRange = HPStrToVBStr(sHPInt.BfspCtlReqRange)
                        structTemp.BfspUseFteAdj = HPStrToVBStr(sHPInt.BfspUseFteAdj)
                        structTemp.BfspManufactureFte = HPStrToVBStr(sHPInt.BfspManufactureFte)
                        structTemp.BfspLockPos = HPStrToVBStr(sHPInt.BfspLockPos)
                        structTemp.BfspQuestionPreset = HPStrToVBStr(sHPInt.BfspQuestionPreset)
                        structTemp.BfspEnforceBfte = HPStrToVBStr(sHPInt.BfspEnforceBfte)
                        structTemp.BfspRequireDesc = HPStrToVBStr(sHPInt.BfspRequireDesc)
                        structTemp.BfspFlagRfu = HPStrToVBStr(sHPInt.BfspFlagRfu)
                        structTemp.BfspNextId = CInt(COMPToVar(sHPInt.BfspNextId, 0))
                        structTemp.BfspAuditId = HPStrToVBStr(sHPInt.BfspAuditId)
                        structTemp.BfspAuditDate = COMPToVBDate(sHPInt.BfspAuditDate)
                        structTemp.BfspAuditTime = CInt(COMPToVar(sHPInt.BfspAuditTime, 0))

                End Select
                ' The caller gets the new structure, and the raw copy remains in sHPInt or
                ' sQDBIInt.
                Return structTemp

            Catch ex As Exception
                ' A failure inside HPStruct.FromString has already shown its own box and thrown,
                ' so it reaches this handler and is reported a second time, with the inner message
                ' nested in this one.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region

#Region "IMasterfileRetriever Functions"
        ''' <summary>
        ''' The obj argument is not read. The text always comes from this instance, through the
        ''' AsString overload that takes a format code.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns the parsed structure boxed as IMasterfileRetriever, so callers must cast it
            ' back to M_BFTE_SYS_PARMS to read its members.
            Return CType(FromString(str, DataFormatString), M_BFTE_SYS_PARMS)
        End Function
#End Region

    End Structure

End Class
