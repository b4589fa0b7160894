' Defines two nested structures of the PERPAY class. The first is a fixed-width character layout
' for audit log records, with helpers that convert it to and from a string. The second is a
' parameters record of public fields, plus a query for the size of either of its two record
' layouts. For the audit layout, AsString marshals the structure's fixed-length char arrays into
' unmanaged memory and reads the bytes back as a string; FromString does the reverse, building a
' new structure value from a string. Every helper reports a failure in a message box, then
' rethrows it as an ApplicationException whose text carries the original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure M_AUDIT_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Each field of this layout is a character array whose SizeConst sets its exact marshaled
        ''' length, so the fields add up to 3 + 9 + 2 + 30 × 8 × 3 = 734 characters in declaration
        ''' order. Field order and every SizeConst together fix the record format. Reordering or
        ''' resizing any field shifts every later position in the strings that AsString produces and
        ''' FromString reads.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' The three leading fields hold 3, 9 and 2 characters and occupy positions 0–2, 3–11
            ''' and 12–13 of the record string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend MlogDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend MlogSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MlogAuditKeySeq() As Char

            ''' <summary>
            ''' Thirty 8-character date slots follow, numbered 1 to 30. Slot n starts at 14 + (n −
            ''' 1) × 8, so slot 1 covers positions 14–21 and slot 30 covers 246–253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditDate_30() As Char

            ''' <summary>
            ''' Thirty 8-character id slots follow the date block, starting at position 254. Slot n
            ''' starts at 254 + (n − 1) × 8, so slot 30 covers 486–493.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditId_30() As Char

            ''' <summary>
            ''' Thirty 8-character time slots close the record from position 494. Slot 30 covers
            ''' 726–733, the last of the 734 positions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MlogAuditTime_30() As Char
            ''' <summary>
            ''' Produces the record as a string with one character per marshaled byte. The structure
            ''' is copied into a temporary unmanaged buffer of SizeOf bytes, those bytes are copied
            ''' into a managed array of the same length, and ByteArrayToString maps each byte to a
            ''' character. The result's length therefore equals the record size.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim numBytes As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' An upper bound of size − 1 gives an array of exactly numBytes elements,
                    ' which is the count Marshal.Copy writes into it.
                    Dim str(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim ptr = Marshal.AllocHGlobal(numBytes)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, str, 0, numBytes)
                        ' Freed after Marshal.Copy has taken the bytes into the managed array, and
                        ' also when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Conversion runs after the unmanaged buffer is freed because it only needs
                    ' the managed copy of the bytes.
                    Return ByteArrayToString(str)
                Catch ex As Exception
                    ' The original exception is not attached as the inner exception; only its
                    ' message and stack trace are copied into the new text. Callers therefore
                    ' catch an ApplicationException, after the user has already seen the message
                    ' box.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new record from text. The string becomes a one-byte-per-character ANSI
            ''' buffer, and PtrToStructure reads the fields from it in declaration order, so
            ''' character k of the input lands in the field covering position k; for example,
            ''' characters 3–11 fill MlogSsn. Input longer than the record is ignored past the
            ''' record length.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' PadRight uses Marshal.SizeOf(Me), the same record size as size above, so a
                    ' 10-character input gains 724 spaces to reach 734.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads a full record's worth of bytes from the buffer whatever
                    ' the string length, so shorter text was first padded with spaces to the record
                    ' length. The result is a new value: Me only supplies the type and is not
                    ' changed, so callers must use the returned structure.
                    Dim returnData As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' The unmanaged copy of the string is released only after PtrToStructure has
                    ' copied its bytes into the managed arrays of returnData.
                    Marshal.FreeHGlobal(ptr)
                    Return returnData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character with that code through Chr, one character per byte,
            ''' so a 734-byte array gives a 734-character string. Byte values above 127 go through
            ''' Chr's conversion with the current ANSI code page. A Nothing array instead yields
            ''' spaces, as many as the record size computed from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim bytesize As Integer
                    bytesize = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string and CChar takes its space character,
                        ' so this builds bytesize spaces, for example 734.
                        Return New String(CChar(Space(1)), bytesize)
                    End If

                    Dim result As System.Text.StringBuilder = New System.Text.StringBuilder()
                    For Each element As Byte In byteArray
                        result.Append(Chr(element))
                    Next element
                    Return result.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, giving UTF-16 little-endian bytes, two per character,
            ''' with no byte-order mark from GetBytes. A 734-character string therefore gives 1468
            ''' bytes, twice the one-byte-per-character form that AsString and FromString use. A
            ''' Nothing string makes GetBytes throw, and the handler reports and rethrows that.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

    Partial Public Structure M_BFTE_SYS_PARMS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are allocated only by the New(dummy) constructor. A value created by
        ''' declaration or by the default New leaves them, and both arrays below, as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public BfspDist As String
        Public BfspYear As String
        ''' <summary>
        ''' ArraySize(7) matches the upper bound the constructor uses: New String(7) {} gives eight
        ''' elements, indexes 0 to 7.
        ''' </summary>
        <ArraySize(7)>
        Public BfspAcField() As String
        Public BfspAcHeading As String
        Public BfspAcPrompt As String
        Public BfspLastSynchId As String
        Public BfspLastPp0020Id As String
        Public BfspLastPp02poId As String
        Public BfspLastRfuId As String
        ''' <summary>
        ''' Date fields hold the Date default, midnight on 1 January 0001, until assigned. The
        ''' matching Time fields are kept as separate Integers and start at 0.
        ''' </summary>
        Public BfspLastSynchDate As Date
        Public BfspLastPp0020Date As Date
        Public BfspLastPp02poDate As Date
        Public BfspLastRfuDate As Date
        Public BfspLastSynchTime As Integer
        Public BfspLastPp0020Time As Integer
        Public BfspLastPp02poTime As Integer
        Public BfspLastRfuTime As Integer
        Public BfspCtlReqSchedule As String
        Public BfspCtlReqRange As String
        Public BfspUseFteAdj As String
        Public BfspManufactureFte As String
        Public BfspLockPos As String
        Public BfspQuestionPreset As String
        Public BfspEnforceBfte As String
        Public BfspRequireDesc As String
        Public BfspFlagRfu As String
        Public BfspNextId As Integer
        Public BfspAuditId As String
        Public BfspAuditDate As Date
        Public BfspAuditTime As Integer
        ''' <summary>
        ''' ArraySize(4) again matches the constructor's upper bound, giving five elements, indexes
        ''' 0 to 4.
        ''' </summary>
        <ArraySize(4)>
        Public BfspAcDisp() As String
        ''' <summary>
        ''' GetSize passes these shared instances to Marshal.SizeOf, so a layout size is available
        ''' without creating any record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so the
        ''' unused dummy parameter is what lets callers get a value with Tag, ExtraData and both
        ''' arrays allocated. Every slot of the two string arrays still starts as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New System.Object()
            ExtraData = New Dictionary(Of String, Object)
            BfspAcField = New String(7) {}
            BfspAcDisp = New String(4) {}
        End Sub

        ''' <summary>
        ''' Chooses a layout by name. The argument is upper-cased and trimmed, so "QDBI", " qdbi "
        ''' or "Qdbi" return the marshaled size of the QDBI layout. Every other value, including an
        ''' empty string, returns the size of the HP layout. Visual Basic compares Nothing as equal
        ''' to an empty string, so Nothing also takes the HP branch.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    ' Each branch has its own handler, so the reported message names which of the
                    ' two size queries failed.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure


End Class
