' Converts payroll master-file records between in-memory field values and fixed-width text records
' in two layouts. A format argument of QDBI selects one layout, and any other value selects the HP
' (MPE) layout. For M_SMF_CODE, AsString copies each field into a shared marshalled record sized
' for the chosen layout, and FromString parses a string back through that same record into a new
' structure value. Both directions go through the unmanaged heap so that the byte layout follows
' the MarshalAs sizes. M_STA_DEDUCTIONS declares its fields, an allocating constructor and a size
' query over its own shared records.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.ArraySizeAttribute
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure M_SMF_CODE
        Implements IMasterfileRetriever
#Region "   Structure Variables"
#End Region

#Region "   Interface Functions"
#Region "   AsString"
        ''' <summary>
        ''' Builds the text record by filling the shared record for the chosen layout field by
        ''' field, then serializing it. The length of the result is the marshalled size of that
        ''' record, one character per byte.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
             Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            '=============================================================
            'This function returns the structure as a string buffer 
            'in Qdbi or MPE format qualifier choose the appropriate
            'portion of the structure. The function also handles the 
            'conversion to Qdbi or MPE format as well
            '=============================================================
            Dim buf As String
            ' Matching ignores case and surrounding blanks, so " qdbi " selects the QDBI layout.
            ' Every other value, including "MPE" or an empty string, falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The QDBI record is shared and is overwritten on every call, so it
                        ' reflects only the latest conversion.
                        With sQDBIInt
                            If SmfDiNo IsNot Nothing Then
                                ' In the QDBI layout the division number is three characters wide,
                                ' against two in the HP layout. InflateString is given the QDBI
                                ' width and "0" as its fill argument.
                                .SmfDiNo = CType(QSSHPNET.InflateString(SmfDiNo.PadRight(3), 3, "0"), Char())
                            Else
                                ' A Nothing field still fills its slot with blanks of the full
                                ' width, so the record keeps its fixed length.
                                .SmfDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0"), Char())
                            End If
                            If SmfCode IsNot Nothing Then
                                ' PadRight only lengthens a value and never shortens it, so the
                                ' width is passed again to VBStrToHPStr. For example, SmfName
                                ' "PAYROLL" becomes "PAYROLL" followed by 23 spaces before it is
                                ' converted at width 30.
                                .SmfCode = CType(QSSHPNET.VBStrToHPStr(SmfCode.PadRight(2), 2), Char())
                            Else
                                .SmfCode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If SmfName IsNot Nothing Then
                                .SmfName = CType(QSSHPNET.VBStrToHPStr(SmfName.PadRight(30), 30), Char())
                            Else
                                .SmfName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If SmfAbbr IsNot Nothing Then
                                .SmfAbbr = CType(QSSHPNET.VBStrToHPStr(SmfAbbr.PadRight(8), 8), Char())
                            Else
                                .SmfAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If SmfRetSys IsNot Nothing Then
                                .SmfRetSys = CType(QSSHPNET.VBStrToHPStr(SmfRetSys.PadRight(2), 2), Char())
                            Else
                                .SmfRetSys = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If SmfAuditId IsNot Nothing Then
                                ' The audit id takes eight characters here but four in the HP
                                ' layout.
                                .SmfAuditId = CType(QSSHPNET.VBStrToHPStr(SmfAuditId.PadRight(8), 8), Char())
                            Else
                                .SmfAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Date and time are not copied as text; each goes through a numeric
                            ' encoding helper before it is stored as characters.
                            .SmfAuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(SmfAuditDate), Char())
                            .SmfAuditTime = CType(TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(SmfAuditTime, 8), Char())
                        End With
                        ' The same order is needed in both branches: every field is assigned first
                        ' and then the record is serialized, so fields left unset would be
                        ' marshalled from whatever the shared record last held.
                        buf = sQDBIInt.AsString
                    Catch ex As Exception
                        ' The user sees a message box, which waits until it is dismissed, and the
                        ' caller then receives an ApplicationException carrying the original
                        ' message and stack trace. The same pattern is repeated in the other
                        ' methods.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SMF_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SMF_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' HP layout: the fields follow the same order as in the QDBI branch, but several
                ' widths and the numeric encodings differ.
                Case Else
                    Try
                        With sHPInt
                            If SmfDiNo IsNot Nothing Then
                                ' The division number is treated as plain two-character text here,
                                ' with no zero fill.
                                .SmfDiNo = CType(QSSHPNET.VBStrToHPStr(SmfDiNo.PadRight(2), 2), Char())
                            Else
                                .SmfDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If SmfCode IsNot Nothing Then
                                .SmfCode = CType(QSSHPNET.VBStrToHPStr(SmfCode.PadRight(2), 2), Char())
                            Else
                                .SmfCode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If SmfName IsNot Nothing Then
                                .SmfName = CType(QSSHPNET.VBStrToHPStr(SmfName.PadRight(30), 30), Char())
                            Else
                                .SmfName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If SmfAbbr IsNot Nothing Then
                                .SmfAbbr = CType(QSSHPNET.VBStrToHPStr(SmfAbbr.PadRight(8), 8), Char())
                            Else
                                .SmfAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If SmfRetSys IsNot Nothing Then
                                .SmfRetSys = CType(QSSHPNET.VBStrToHPStr(SmfRetSys.PadRight(2), 2), Char())
                            Else
                                .SmfRetSys = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If SmfAuditId IsNot Nothing Then
                                .SmfAuditId = CType(QSSHPNET.VBStrToHPStr(SmfAuditId.PadRight(4), 4), Char())
                            Else
                                .SmfAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The HP layout stores date and time through the COMP conversions into
                            ' four-character slots, against eight in QDBI.
                            .SmfAuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(SmfAuditDate), Char())
                            .SmfAuditTime = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(SmfAuditTime, 8), Char())
                        End With
                        buf = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SMF_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SMF_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
            ' buf is assigned in both branches, because each catch rethrows.
            Return buf
        End Function
#End Region

#Region "   FromString"
        ''' <summary>
        ''' Reverses AsString. It reads nothing from the current instance and returns a freshly
        ''' built value, so the caller must use the return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_SMF_CODE
            '=============================================================
            'This function returns the structure read from a string buffer 
            'in Qdbi or MPE format qualifier choose the appropriate
            'portion of the structure. The function also handles the 
            'conversion from Qdbi or MPE format as well
            '=============================================================
            Try
                ' Only the fields assigned below are filled. Any other members of retval keep
                ' their default values.
                Dim retval As New M_SMF_CODE
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces the shared QDBI record, which AsString also
                        ' uses as its buffer.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Narrows the three-character QDBI division number back to the
                        ' two-character in-memory form, with "0" as the fill argument.
                        retval.SmfDiNo = QSSHPNET.DeflateString(sQDBIInt.SmfDiNo, 2, "0")
                        retval.SmfCode = QSSHPNET.HPStrToVBStr(sQDBIInt.SmfCode)
                        retval.SmfName = QSSHPNET.HPStrToVBStr(sQDBIInt.SmfName)
                        retval.SmfAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.SmfAbbr)
                        retval.SmfRetSys = QSSHPNET.HPStrToVBStr(sQDBIInt.SmfRetSys)
                        retval.SmfAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.SmfAuditId)
                        ' Audit date and time are decoded from their numeric encodings rather than
                        ' read as text.
                        retval.SmfAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.SmfAuditDate)
                        retval.SmfAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SmfAuditTime, 0)
                    Case Else
                        ' Any format value other than QDBI parses the string with the HP layout,
                        ' so the string must have been built with that layout.
                        sHPInt = sHPInt.FromString(str)
                        retval.SmfDiNo = QSSHPNET.HPStrToVBStr(sHPInt.SmfDiNo)
                        retval.SmfCode = QSSHPNET.HPStrToVBStr(sHPInt.SmfCode)
                        retval.SmfName = QSSHPNET.HPStrToVBStr(sHPInt.SmfName)
                        retval.SmfAbbr = QSSHPNET.HPStrToVBStr(sHPInt.SmfAbbr)
                        retval.SmfRetSys = QSSHPNET.HPStrToVBStr(sHPInt.SmfRetSys)
                        retval.SmfAuditId = QSSHPNET.HPStrToVBStr(sHPInt.SmfAuditId)
                        ' The COMP decoders mirror the VBDateToCOMP and VarToCOMP calls in
                        ' AsString.
                        retval.SmfAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.SmfAuditDate)
                        retval.SmfAuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.SmfAuditTime, 0)
                End Select
                ' Returning through the function name lets a failure skip straight to the catch
                ' with no value set.
                FromString = retval
            Catch ex As Exception
                MsgBox("Error in Public FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region

#Region "   ObjectToString"
        ''' <summary>
        ''' The obj argument is ignored; the interface call serializes the current instance instead.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
#End Region

#Region "   StringToObject"
        ''' <summary>
        ''' Returns a new structure from FromString, boxed as the interface type.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region
#End Region

#Region "   Structure Data Types"
        ''' <summary>
        ''' Fixed layout of the HP record. No CharSet is given, so the marshaller uses Ansi and
        ''' writes one byte per character. The sizes total 2+2+30+8+2+4+4+4 = 56 bytes.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SmfDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SmfCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend SmfName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SmfAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SmfRetSys As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SmfAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SmfAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SmfAuditTime As Char()
            '=========================================================
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf reads the MarshalAs sizes, so both the buffer and the result
                    ' string are 56 long.
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    Dim buf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hMem As IntPtr = Marshal.AllocHGlobal(bufferSize)
                    Try
                        ' Each character array is written into its fixed slot in declaration
                        ' order. The order of the field declarations therefore decides the byte
                        ' positions.
                        Marshal.StructureToPtr(Me, hMem, True)
                        Marshal.Copy(hMem, buf, 0, bufferSize)
                    Finally
                        ' The unmanaged block is released in Finally, so it is freed even when the
                        ' copy fails.
                        Marshal.FreeHGlobal(hMem)
                    End Try
                    ' The string is built from the bytes, not from the character fields, so the
                    ' text matches the marshalled record exactly.
                    AsString = ByteArrayToString(buf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '======================================================================
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied to ANSI bytes and PtrToStructure reads a full record
                    ' from them, so a shorter str is first padded with spaces to the whole record
                    ' length for its format.
                    Dim hMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))
                    ' PtrToStructure reads exactly bufferSize bytes, so characters past the record
                    ' length are ignored.
                    FromString = CType(Marshal.PtrToStructure(hMem, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(hMem)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is read from the shared HP record and is used only when there are
                    ' no bytes to convert.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' With no bytes, the result is a run of blanks as long as the HP record.
                        ByteArrayToString = New String(Space(1), size)
                        Exit Try
                    End If
                    Dim buf As New Text.StringBuilder
                    For Each bite In byteArray
                        ' Chr maps each byte to a character, using the ANSI code page for values
                        ' above 127. This mirrors the ANSI conversion in FromString, so one byte
                        ' yields one character.
                        buf.Append(Chr(bite))
                    Next
                    Return buf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, which is not the one-byte
                    ' mapping used by ByteArrayToString.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
        End Structure
        '=======================================================================
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fixed layout of the QDBI record, with the same field order as HPStruct. The division
            ''' number, audit id, date and time are wider, so the total is 3+2+30+8+2+8+8+8 = 69
            ''' bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend SmfDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SmfCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend SmfName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SmfAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SmfRetSys As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SmfAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SmfAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SmfAuditTime As Char()
            '=========================================================
            Friend Function AsString() As String
                Try
                    ' The result is 69 characters long, one per marshalled byte.
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    Dim buf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hMem As IntPtr = Marshal.AllocHGlobal(bufferSize)
                    Try
                        Marshal.StructureToPtr(Me, hMem, True)
                        Marshal.Copy(hMem, buf, 0, bufferSize)
                    Finally
                        Marshal.FreeHGlobal(hMem)
                    End Try
                    AsString = ByteArrayToString(buf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '======================================================================
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    ' As in the HP record, the text is converted to ANSI bytes and padded to the
                    ' full record length before the structure is read.
                    Dim hMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))
                    FromString = CType(Marshal.PtrToStructure(hMem, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(hMem)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Same blank fallback as the HP version, but sized by the 69-byte QDBI record.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), size)
                        Exit Try
                    End If
                    Dim buf As New Text.StringBuilder
                    For Each bite In byteArray
                        buf.Append(Chr(bite))
                    Next
                    Return buf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Like the HP version, this yields two bytes per character.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." & "  Class>PERPAY and structure>M_SMF_CODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Exit Function
            End Function
            '=======================================================================
        End Structure
        '=======================================================================
#End Region
    End Structure


    Partial Public Structure M_STA_DEDUCTIONS
        Implements IMasterfileRetriever
#Region "   Structure Variables"
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MsdSeqNo As String                    'PIC x(01)
        ''' <summary>
        ''' VBFixedArray(9) gives upper bound 9, so each of the three parallel arrays holds 10
        ''' entries, indexed 0 to 9. The same index in each array describes one deduction.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)> Public MsdStaDedCode() As String            'PIC x(02)
        <ArraySize(9), VBFixedArray(9)> Public MsdStaDedName() As String            'PIC x(20)
        <ArraySize(9), VBFixedArray(9)> Public MsdStaDedRefNo() As Integer           'PIC S9(8)
        Public MsdAuditId As String                  'PIC x(04)
        ''' <summary>
        ''' Held here as a Date, even though the record stores it as packed decimal.
        ''' </summary>
        Public MsdAuditDate As Date                  'PACKED-DECIMAL(8)
        Public MsdAuditTime As Integer               'PIC S9(8)
        ''' <summary>
        ''' These shared records are used by GetSize to report the record lengths of the two
        ''' layouts.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

#Region "   New"
        ''' <summary>
        ''' The parameter is never read. A default structure value leaves Tag, ExtraData and the
        ''' arrays as Nothing, so callers need this constructor to get them allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 9 matches the VBFixedArray declarations, so each array gets
            ' 10 elements.
            ReDim MsdStaDedCode(9), MsdStaDedName(9), MsdStaDedRefNo(9)
        End Sub
#End Region

#Region "GetSize"
        ''' <summary>
        ''' Shared, so it can be called without an instance. It reports how many characters a record
        ''' of the chosen layout takes.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' This test trims and upper-cases before matching, as AsString and FromString do.
            ' "qdbi" or " QDBI" therefore returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI." & "  Class>PERPAY and structure>M_STA_DEDUCTIONS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI." & "  Class>PERPAY and structure>M_STA_DEDUCTIONS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any value other than QDBI returns the size of the HP record.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE." & "  Class>PERPAY and structure>M_STA_DEDUCTIONS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE." & "  Class>PERPAY and structure>M_STA_DEDUCTIONS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Exit Function
        End Function
#End Region
    End Structure
End Class
