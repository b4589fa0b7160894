' Converts a record between its typed fields and a fixed-width text image in one of two layouts,
' picked by a format string: "QDBI", or the HPStruct layout for any other value. AsString fills
' one of the buffer fields, sQDBIInt or sHPInt, from the public fields and then has that buffer
' marshal itself to text. FromString parses text into the same buffer and copies each converted
' field into a new value. Both buffers are state held on this value and are overwritten by every
' call. The IMasterfileRetriever members only route to these two methods.
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.Sql


Imports LorroZo.TELTANORTablesBase
Imports System.Runtime.InteropServices
Imports System.Text.UnicodeEncoding
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Public Structure PYH_D_WARRANT_CHG
        Implements IMasterfileRetriever

        'Structure to hold variables as HP Native datatypes
        Private Structure HPStruct
            ''' <summary>
            ''' Each field is a fixed-size character array whose SizeConst sets its width in the
            ''' marshaled record. The widths total 88 characters, and their order here is the order
            ''' of the text image, so changing a width or moving a field shifts every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WclWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WclSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WclChangeDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WclDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WclYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WclCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend WclNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WclRtcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend WclRtcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend WclRefStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=41)> _
            Friend WclRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WclAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WclAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WclAuditTime() As Char

            ''' <summary>
            ''' Returns the marshaled image of this buffer: one character per byte, so the string is
            ''' as long as the structure's unmanaged size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is taken from the marshaling layout, not the managed layout, so it
                    ' follows the SizeConst widths above.
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim mybyte(Marshal.SizeOf(Me) - 1) As Byte
                    Dim IntPointer As IntPtr
                    IntPointer = Marshal.AllocHGlobal(mysize)
                    Try
                        ' The structure is copied into freshly allocated unmanaged memory and then
                        ' read back byte for byte, which yields the raw record bytes.
                        Marshal.StructureToPtr(Me, IntPointer, True)
                        Marshal.Copy(IntPointer, mybyte, 0, mysize)
                    Finally
                        ' Freed in Finally, so the unmanaged block is released even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(IntPointer)
                    End Try
                    ' Each byte becomes one character through Chr. Text built this way has the
                    ' same length that FromString pads to.
                    AsString = ByteArrayToString(mybyte)
                Catch ex As Exception
                    ' Every handler here first shows a blocking message box and then throws an
                    ' ApplicationException. Its message carries the original message and stack
                    ' trace as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record back from text. The string is copied into unmanaged memory as ANSI,
            ''' one byte per character plus a terminating zero. PtrToStructure then reads the
            ''' structure's full size from that buffer, so a shorter string is first padded with
            ''' spaces to a full record.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim IntPointer As IntPtr
                    IntPointer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    ' PtrToStructure reads exactly the structure's size from the buffer. A longer
                    ' string is still copied in full, but characters past the record length are
                    ' never read, because PadRight only lengthens.
                    FromString = Marshal.PtrToStructure(IntPointer, Me.GetType)
                    Marshal.FreeHGlobal(IntPointer)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Rebuilds text from raw bytes, one character per byte, in array order.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' For a missing array it returns a run of spaces as long as the marshaled
                        ' record, so callers still get a full-width blank record.
                        Return New String(Space(1), mysize)
                    Else
                        Dim sb As New Text.StringBuilder()
                        For Each by In byteArray
                            sb.Append(Chr(by))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' Serialises the public fields into the layout named by DataFormatString and returns the
        ''' fixed-width text.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI layout.
            ' Anything else, including an empty string, falls through to the HPStruct layout.
            Dim myDataFormatString As String = Trim(UCase(DataFormatString))

            If myDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Every text field is padded to its width, and a Nothing value becomes all
                        ' spaces. For example, a WclWrNo of "1234" reaches the converter as "1234"
                        ' plus four spaces. PadRight never shortens, so an over-long value is
                        ' passed through at full length.
                        If WclWrNo IsNot Nothing Then .WclWrNo = QSSHPNET.VBStrToHPStr(WclWrNo.PadRight(8), 8) Else .WclWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If WclSeqNo IsNot Nothing Then .WclSeqNo = QSSHPNET.VBStrToHPStr(WclSeqNo.PadRight(2), 2) Else .WclSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Dates go through the unsigned-number converter in this layout, and
                        ' through VBDateToCOMP in the other branch.
                        .WclChangeDate = QSSHPNET.VBDateToHPUnsignedNum(WclChangeDate)
                        ' In the QDBI layout WclDiNo is three characters wide, passed through
                        ' InflateString with "0". In the HP layout below it is two characters wide
                        ' with no inflation.
                        If WclDiNo IsNot Nothing Then .WclDiNo = QSSHPNET.InflateString(WclDiNo.PadRight(3), 3, "0", False) Else .WclDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The QDBI year is four characters converted with the "XXXX" pattern. The
                        ' HP layout stores the year as a plain two-character string.
                        If WclYrNo IsNot Nothing Then .WclYrNo = QSSHPNET.VBStrToQDBIYear(WclYrNo.PadRight(4), "XXXX") Else .WclYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        If WclCode IsNot Nothing Then .WclCode = QSSHPNET.VBStrToHPStr(WclCode.PadRight(2), 2) Else .WclCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclNo IsNot Nothing Then .WclNo = QSSHPNET.VBStrToHPStr(WclNo.PadRight(6), 6) Else .WclNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If WclRtcCode IsNot Nothing Then .WclRtcCode = QSSHPNET.VBStrToHPStr(WclRtcCode.PadRight(2), 2) Else .WclRtcCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclRtcNo IsNot Nothing Then .WclRtcNo = QSSHPNET.VBStrToHPStr(WclRtcNo.PadRight(6), 6) Else .WclRtcNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If WclRefStatus IsNot Nothing Then .WclRefStatus = QSSHPNET.VBStrToHPStr(WclRefStatus.PadRight(1), 1) Else .WclRefStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If WclRfu IsNot Nothing Then .WclRfu = QSSHPNET.VBStrToHPStr(WclRfu.PadRight(41), 41) Else .WclRfu = QSSHPNET.VBStrToHPStr(Space(41), 41)
                        ' WclAuditId is padded to eight here but to four in the HP branch.
                        If WclAuditId IsNot Nothing Then .WclAuditId = QSSHPNET.VBStrToHPStr(WclAuditId.PadRight(8), 8) Else .WclAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .WclAuditDate = QSSHPNET.VBDateToHPUnsignedNum(WclAuditDate)
                        ' The audit time is converted as a number with arguments 8 and 0, matching
                        ' the COMP conversion used in the HP branch.
                        .WclAuditTime = QSSHPNET.VarToHPUnsignedNum(WclAuditTime, 8, 0)
                    End With
                    ' The filled buffer marshals itself to text. Because sQDBIInt is a field, the
                    ' last serialised state stays in it until the next call.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Fills sHPInt field by field. The widths passed to VBStrToHPStr match the
                    ' SizeConst of each HPStruct field.
                    With sHPInt
                        If WclWrNo IsNot Nothing Then .WclWrNo = QSSHPNET.VBStrToHPStr(WclWrNo.PadRight(8), 8) Else .WclWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If WclSeqNo IsNot Nothing Then .WclSeqNo = QSSHPNET.VBStrToHPStr(WclSeqNo.PadRight(2), 2) Else .WclSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .WclChangeDate = QSSHPNET.VBDateToCOMP(WclChangeDate)
                        ' Two characters, matching WclDiNo's SizeConst of 2 in HPStruct.
                        If WclDiNo IsNot Nothing Then .WclDiNo = QSSHPNET.VBStrToHPStr(WclDiNo.PadRight(2), 2) Else .WclDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclYrNo IsNot Nothing Then .WclYrNo = QSSHPNET.VBStrToHPStr(WclYrNo.PadRight(2), 2) Else .WclYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclCode IsNot Nothing Then .WclCode = QSSHPNET.VBStrToHPStr(WclCode.PadRight(2), 2) Else .WclCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclNo IsNot Nothing Then .WclNo = QSSHPNET.VBStrToHPStr(WclNo.PadRight(6), 6) Else .WclNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If WclRtcCode IsNot Nothing Then .WclRtcCode = QSSHPNET.VBStrToHPStr(WclRtcCode.PadRight(2), 2) Else .WclRtcCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If WclRtcNo IsNot Nothing Then .WclRtcNo = QSSHPNET.VBStrToHPStr(WclRtcNo.PadRight(6), 6) Else .WclRtcNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If WclRefStatus IsNot Nothing Then .WclRefStatus = QSSHPNET.VBStrToHPStr(WclRefStatus.PadRight(1), 1) Else .WclRefStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If WclRfu IsNot Nothing Then .WclRfu = QSSHPNET.VBStrToHPStr(WclRfu.PadRight(41), 41) Else .WclRfu = QSSHPNET.VBStrToHPStr(Space(41), 41)
                        ' Four characters, matching WclAuditId's SizeConst of 4.
                        If WclAuditId IsNot Nothing Then .WclAuditId = QSSHPNET.VBStrToHPStr(WclAuditId.PadRight(4), 4) Else .WclAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .WclAuditDate = QSSHPNET.VBDateToCOMP(WclAuditDate)
                        ' The audit time uses the same 8 and 0 arguments as the QDBI branch,
                        ' converted to COMP.
                        .WclAuditTime = QSSHPNET.VarToCOMP(WclAuditTime, 8, 0)
                    End With
                    ' Result length is HPStruct's marshaled size, since HPStruct.AsString emits
                    ' one character per byte.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses fixed-width text in the named layout and returns a new value. This value's public
        ''' fields are left as they were, though its buffer field is overwritten, so callers must
        ''' use the return value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PYH_D_WARRANT_CHG
            Try
                ' Fields are written into a separate value rather than into Me, which is why the
                ' caller's record stays unchanged.
                Dim Outbuf As New PYH_D_WARRANT_CHG(Nothing)
                Dim myDataFormatString As String = Trim(UCase(DataFormatString))
                If myDataFormatString = "QDBI" Then
                    ' Parsing replaces the stored QDBI buffer. The format string is matched with
                    ' the same trim and case rule as AsString.
                    sQDBIInt = sQDBIInt.FromString(str)
                    Outbuf.WclWrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WclWrNo)
                    Outbuf.WclSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WclSeqNo)
                    Outbuf.WclChangeDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.WclChangeDate)
                    ' This reverses the three-character inflated form back to two characters with
                    ' "0", mirroring the inflation in AsString.
                    Outbuf.WclDiNo = QSSHPNET.DeflateString(sQDBIInt.WclDiNo, 2, "0", True)
                    ' The four-character QDBI year is reduced through the "XX" pattern, giving the
                    ' two-character year that the HP layout stores directly.
                    Outbuf.WclYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.WclYrNo, "XX")
                    Outbuf.WclCode = QSSHPNET.HPStrToVBStr(sQDBIInt.WclCode)
                    Outbuf.WclNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WclNo)
                    Outbuf.WclRtcCode = QSSHPNET.HPStrToVBStr(sQDBIInt.WclRtcCode)
                    Outbuf.WclRtcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WclRtcNo)
                    Outbuf.WclRefStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.WclRefStatus)
                    Outbuf.WclRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.WclRfu)
                    Outbuf.WclAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.WclAuditId)
                    Outbuf.WclAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.WclAuditDate)
                    ' The numeric result is cast to Integer, so a value outside Integer range
                    ' makes the cast throw, and the handler below reports it.
                    Outbuf.WclAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WclAuditTime, 0), Integer)
                Else
                    ' The HP branch parses with HPStruct.FromString, which pads short input to a
                    ' full record first.
                    sHPInt = sHPInt.FromString(str)
                    Outbuf.WclWrNo = QSSHPNET.HPStrToVBStr(sHPInt.WclWrNo)
                    Outbuf.WclSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.WclSeqNo)
                    Outbuf.WclChangeDate = QSSHPNET.COMPToVBDate(sHPInt.WclChangeDate)
                    Outbuf.WclDiNo = QSSHPNET.HPStrToVBStr(sHPInt.WclDiNo)
                    Outbuf.WclYrNo = QSSHPNET.HPStrToVBStr(sHPInt.WclYrNo)
                    Outbuf.WclCode = QSSHPNET.HPStrToVBStr(sHPInt.WclCode)
                    Outbuf.WclNo = QSSHPNET.HPStrToVBStr(sHPInt.WclNo)
                    Outbuf.WclRtcCode = QSSHPNET.HPStrToVBStr(sHPInt.WclRtcCode)
                    Outbuf.WclRtcNo = QSSHPNET.HPStrToVBStr(sHPInt.WclRtcNo)
                    Outbuf.WclRefStatus = QSSHPNET.HPStrToVBStr(sHPInt.WclRefStatus)
                    Outbuf.WclRfu = QSSHPNET.HPStrToVBStr(sHPInt.WclRfu)
                    Outbuf.WclAuditId = QSSHPNET.HPStrToVBStr(sHPInt.WclAuditId)
                    Outbuf.WclAuditDate = QSSHPNET.COMPToVBDate(sHPInt.WclAuditDate)
                    ' The COMP value is converted back and cast to Integer, the same as in the
                    ' QDBI branch.
                    Outbuf.WclAuditTime = CType(QSSHPNET.COMPToVar(sHPInt.WclAuditTime, 0), Integer)
                End If
                ' The new value is returned by value, since the record type is a Structure.
                FromString = Outbuf
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'This method provided to allow abstraction of database interface
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            'just call AsString on this object
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The format string is passed through unchanged, so the same "QDBI" rule applies. The
        ''' parsed structure is boxed when it is returned as the interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
