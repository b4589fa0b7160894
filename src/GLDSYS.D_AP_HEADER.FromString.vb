' Turns one fixed-width text record into a D_AP_HEADER value, using one of two character layouts
' chosen by a format name. Public FromString uses the QDBI layout (167 characters) for the name
' QDBI and the HP layout (186 characters) for any other name. It marshals the string through
' unmanaged memory into the matching private structure, then converts that structure's char arrays
' into the public fields with helper converters. The parsed structure is first stored back into
' sQDBIInt or sHPInt, so those hold the most recently parsed record. The IMasterfileRetriever
' methods route text-to-object through FromString and object-to-text through AsString, and each
' routine with a Try block reports a failure in a message box before rethrowing it.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class GLDSYS


    Partial Public Structure D_AP_HEADER
        Implements IMasterfileRetriever

        '19PT-7686
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_AP_HEADER
            ' Builds a new D_AP_HEADER from one record string. The matching structure's FromString
            ' splits the record into char arrays, and those arrays are then converted field by
            ' field. A failure in an inner FromString is reported there and then caught again
            ' here, so one bad record can raise two message boxes and produce a message wrapped
            ' twice.
            Try
                ' Fields that a branch does not assign keep whatever this constructor gives them.
                ' The QDBI branch sets none of the XDd fields or AphdRfu, because QDBIStruct has
                ' no such columns.
                Dim RetVal As New D_AP_HEADER(Nothing)
                ' Trimming and upper-casing make " qdbi " select the QDBI layout. Every other
                ' value, including an empty or Nothing format, falls to Case Else and the HP
                ' layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' FromString uses the current value only for its size and type, so earlier
                        ' contents of sQDBIInt do not affect the result; the assignment leaves the
                        ' newly parsed record there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout carries only the reference district, year and type.
                        ' AphdDist, AphdDiNo and AphdViDi below are therefore all filled from
                        ' AphdRefDist, AphdYear and AphdYrNo from AphdRefYear, and AphdType from
                        ' AphdRefType, each with the same conversion as its reference field.
                        RetVal.AphdRefDist = DeflateString(sQDBIInt.AphdRefDist, 2, "0", True)
                        RetVal.AphdRefYear = QDBIYearToVBStr(sQDBIInt.AphdRefYear, "XX")
                        RetVal.AphdRefType = HPStrToVBStr(sQDBIInt.AphdRefType)
                        RetVal.AphdNo = HPStrToVBStr(sQDBIInt.AphdNo)
                        RetVal.AphdDist = DeflateString(sQDBIInt.AphdRefDist, 2, "0", True)
                        RetVal.AphdYear = QDBIYearToVBStr(sQDBIInt.AphdRefYear, "XX")
                        RetVal.AphdType = HPStrToVBStr(sQDBIInt.AphdRefType)
                        RetVal.AphdDiNo = DeflateString(sQDBIInt.AphdRefDist, 2, "0", True)
                        RetVal.AphdYrNo = QDBIYearToVBStr(sQDBIInt.AphdRefYear, "XX")
                        RetVal.AphdViDi = DeflateString(sQDBIInt.AphdRefDist, 2, "0", True)
                        RetVal.AphdViVe = HPStrToVBStr(sQDBIInt.AphdViVe)
                        RetVal.AphdViInv = HPStrToVBStr(sQDBIInt.AphdViInv)
                        RetVal.AphdVeAddrNo = HPStrToVBStr(sQDBIInt.AphdVeAddrNo)
                        ' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate,
                        ' whereas the HP branch reads its 4-character entry, paid, invoice and
                        ' audit dates with COMPToVBDate.
                        RetVal.AphdDateEnt = HPUnsignedNumToVBDate(sQDBIInt.AphdDateEnt)
                        RetVal.AphdDatePaid = HPUnsignedNumToVBDate(sQDBIInt.AphdDatePaid)
                        RetVal.AphdInvDate = HPUnsignedNumToVBDate(sQDBIInt.AphdInvDate)
                        ' AphdBatch and AphdAuditTime are 4 and 8 characters wide in the QDBI
                        ' layout and go through HPUnsignedNumToVar, while the HP branch reads
                        ' their 2- and 4-character forms with COMPToVar.
                        RetVal.AphdBatch = HPUnsignedNumToVar(sQDBIInt.AphdBatch, 0)
                        RetVal.AphdAddtlDesc = HPStrToVBStr(sQDBIInt.AphdAddtlDesc)
                        RetVal.AphdHoldFlag = HPStrToVBStr(sQDBIInt.AphdHoldFlag)
                        RetVal.AphdMileageFlag = HPStrToVBStr(sQDBIInt.AphdMileageFlag)
                        RetVal.AphdRfuFlags = HPStrToVBStr(sQDBIInt.AphdRfuFlags)
                        RetVal.AphdLocalUse = HPStrToVBStr(sQDBIInt.AphdLocalUse)
                        RetVal.AphdAuditDate = HPUnsignedNumToVBDate(sQDBIInt.AphdAuditDate)
                        RetVal.AphdAuditId = HPStrToVBStr(sQDBIInt.AphdAuditId)
                        RetVal.AphdAuditTime = HPUnsignedNumToVar(sQDBIInt.AphdAuditTime, 0)
                        RetVal.AphdSeparateCheckFlag = HPStrToVBStr(sQDBIInt.AphdSeparateCheckFlag)
                        ' Only the discount uses the signed QDBI converter; its field is 5
                        ' characters wide in this layout against 2 in the HP layout.
                        RetVal.AphdDiscountPct = QDBISignedNumToVar(sQDBIInt.AphdDiscountPct, 2)
                        RetVal.AphdPaymentDueDate = HPUnsignedNumToVBDate(sQDBIInt.AphdPaymentDueDate)
                    Case Else
                        ' The parsed HP record replaces sHPInt, and each of its fields maps
                        ' one-to-one to the public field of the same name.
                        sHPInt = sHPInt.FromString(str)
                        RetVal.AphdRefDist = HPStrToVBStr(sHPInt.AphdRefDist)
                        RetVal.AphdRefYear = HPStrToVBStr(sHPInt.AphdRefYear)
                        RetVal.AphdRefType = HPStrToVBStr(sHPInt.AphdRefType)
                        RetVal.AphdNo = HPStrToVBStr(sHPInt.AphdNo)
                        RetVal.AphdDist = HPStrToVBStr(sHPInt.AphdDist)
                        RetVal.AphdYear = HPStrToVBStr(sHPInt.AphdYear)
                        RetVal.AphdType = HPStrToVBStr(sHPInt.AphdType)
                        RetVal.AphdDiNo = HPStrToVBStr(sHPInt.AphdDiNo)
                        RetVal.AphdYrNo = HPStrToVBStr(sHPInt.AphdYrNo)
                        RetVal.AphdViDi = HPStrToVBStr(sHPInt.AphdViDi)
                        RetVal.AphdViVe = HPStrToVBStr(sHPInt.AphdViVe)
                        RetVal.AphdViInv = HPStrToVBStr(sHPInt.AphdViInv)
                        RetVal.AphdVeAddrNo = HPStrToVBStr(sHPInt.AphdVeAddrNo)
                        RetVal.AphdDateEnt = COMPToVBDate(sHPInt.AphdDateEnt)
                        RetVal.AphdDatePaid = COMPToVBDate(sHPInt.AphdDatePaid)
                        RetVal.AphdInvDate = COMPToVBDate(sHPInt.AphdInvDate)
                        RetVal.AphdBatch = COMPToVar(sHPInt.AphdBatch, 0)
                        RetVal.AphdAddtlDesc = HPStrToVBStr(sHPInt.AphdAddtlDesc)
                        RetVal.AphdHoldFlag = HPStrToVBStr(sHPInt.AphdHoldFlag)
                        RetVal.AphdMileageFlag = HPStrToVBStr(sHPInt.AphdMileageFlag)
                        RetVal.AphdRfuFlags = HPStrToVBStr(sHPInt.AphdRfuFlags)
                        RetVal.AphdLocalUse = HPStrToVBStr(sHPInt.AphdLocalUse)
                        RetVal.AphdAuditDate = COMPToVBDate(sHPInt.AphdAuditDate)
                        RetVal.AphdAuditId = HPStrToVBStr(sHPInt.AphdAuditId)
                        RetVal.AphdAuditTime = COMPToVar(sHPInt.AphdAuditTime, 0)
                        RetVal.AphdSeparateCheckFlag = HPStrToVBStr(sHPInt.AphdSeparateCheckFlag)
                        RetVal.AphdDiscountPct = COMPToVar(sHPInt.AphdDiscountPct, 2)
                        ' The payment due date and the XDd audit date and time are wider fields
                        ' (8, 8 and 6 characters) and use the unsigned-number converters rather
                        ' than the COMP ones used for the other dates in this branch.
                        RetVal.AphdPaymentDueDate = HPUnsignedNumToVBDate(sHPInt.AphdPaymentDueDate)
                        RetVal.AphdXDdStatus = HPStrToVBStr(sHPInt.AphdXDdStatus)
                        RetVal.AphdXDdAuditId = HPStrToVBStr(sHPInt.AphdXDdAuditId)
                        RetVal.AphdXDdAuditDate = HPUnsignedNumToVBDate(sHPInt.AphdXDdAuditDate)
                        RetVal.AphdXDdAuditTime = HPUnsignedNumToVar(sHPInt.AphdXDdAuditTime, 0)
                        RetVal.AphdRfu = HPStrToVBStr(sHPInt.AphdRfu)
                End Select
                Return RetVal
            Catch ex As Exception
                ' MsgBox blocks until the user dismisses it. Callers then receive an
                ' ApplicationException whose text carries the original message and stack trace,
                ' rather than the original exception type.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' HP record layout. Fields are marshalled in declaration order as fixed-length ANSI char
        ''' arrays of one byte per character, so each field's offset is the sum of the widths above
        ''' it: AphdNo occupies characters 7 to 12 and AphdViInv characters 31 to 60. Adding,
        ''' removing, resizing or reordering a field shifts every later offset and changes the
        ''' record length.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdRefType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AphdNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdViDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AphdViVe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend AphdViInv() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdVeAddrNo() As Char
            ''' <summary>
            ''' Characters 63 to 66; this and the other 4-character dates are passed to
            ''' COMPToVBDate.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdDateEnt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdInvDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdBatch() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend AphdAddtlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdHoldFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdMileageFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdRfuFlags() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdLocalUse() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdSeparateCheckFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdDiscountPct() As Char
            ''' <summary>
            ''' Characters 140 to 147; unlike the 4-character dates above, this one is read with
            ''' HPUnsignedNumToVBDate.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdPaymentDueDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdXDdStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdXDdAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdXDdAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AphdXDdAuditTime() As Char
            ''' <summary>
            ''' Last field, characters 167 to 186; its end sets the record width that FromString
            ''' pads to.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend AphdRfu() As Char
            '19PT-7686
            Friend Function AsString() As String
                ' Writes the structure into an unmanaged buffer of SizeOf bytes, copies that
                ' buffer into a byte array and turns each byte into one character. The result is
                ' therefore 186 characters in the layout that FromString reads. The Finally block
                ' releases the buffer even when marshaling throws.
                Try
                    Dim StructureSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim pdGlobal As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pdGlobal, True)
                        System.Runtime.InteropServices.Marshal.Copy(pdGlobal, byteArray, 0, StructureSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pdGlobal)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                ' Copies the string to unmanaged memory as ANSI bytes and lets PtrToStructure
                ' split it into the fixed-width arrays; Me supplies only the size and type.
                Try
                    Dim FixedSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied out as ANSI bytes, one per character, and
                    ' PtrToStructure reads a full record's width from that buffer, so a shorter
                    ' input is first padded with spaces to 186 characters.
                    If str IsNot Nothing Then str = str.PadRight(FixedSize)
                    ' PadRight never shortens a string. A 100-character input gains 86 spaces,
                    ' while a 200-character input keeps its length and PtrToStructure reads only
                    ' its first 186 bytes, so the last 14 characters are ignored.
                    Dim pd As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(pd, Me.GetType)
                    Dim RetVal As HPStruct
                    ' For a Nothing input, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing. This branch then yields a default HPStruct
                    ' whose arrays are all Nothing.
                    If obj Is Nothing Then
                        Dim tempHP As New HPStruct()
                        RetVal = tempHP
                    Else
                        RetVal = CType(obj, HPStruct)
                    End If
                    ' PtrToStructure has already copied the bytes into managed arrays, so freeing
                    ' the buffer here leaves RetVal intact.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pd)
                    Return RetVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Maps each byte to one character with Chr, so the string is exactly as long as
                ' the array. Bytes 0 to 127 become the matching ASCII characters, and higher bytes
                ' are mapped through the current ANSI code page, mirroring the ANSI copy that
                ' FromString makes.
                Try
                    Dim FL As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Without an array the result is a blank record as wide as sHPInt, 186 spaces.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), FL)
                    Else
                        Dim RetVal As String = ""
                        For Each t As Byte In byteArray
                            RetVal &= Chr(t).ToString()
                        Next

                        Return RetVal
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian at two bytes per character, so
                    ' "AB" becomes four bytes. This output is not the one-byte-per-character form
                    ' that ByteArrayToString and FromString use.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record layout in the same sequential one-byte-per-character form as HPStruct,
            ''' but with different widths and order. AphdRefDist is 3 characters and AphdRefYear 4,
            ''' and there are no separate district, year, type, DiNo, YrNo, ViDi, XDd or Rfu fields.
            ''' AphdVeAddrNo comes before AphdViInv, so AphdViInv occupies characters 24 to 53.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend AphdRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdRefType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AphdNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AphdViVe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AphdVeAddrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend AphdViInv() As Char
            ''' <summary>
            ''' Characters 54 to 61; the three dates here are 8 characters wide, twice their HP
            ''' width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdDateEnt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdInvDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AphdBatch() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend AphdAddtlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdHoldFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdMileageFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdRfuFlags() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdLocalUse() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AphdSeparateCheckFlag() As Char
            ''' <summary>
            ''' Characters 155 to 159, read by QDBISignedNumToVar.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend AphdDiscountPct() As Char
            ''' <summary>
            ''' Last field, characters 160 to 167; its end sets the 167-character record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AphdPaymentDueDate() As Char

            '19PT-7686
            Friend Function AsString() As String
                Try
                    ' Follows the same steps as the HP AsString over the 167-byte layout. The text
                    ' is as long as the byte array, and the buffer is released in Finally whether
                    ' or not marshaling succeeds.
                    Dim StructureSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim pdGlobal As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pdGlobal, True)
                        System.Runtime.InteropServices.Marshal.Copy(pdGlobal, byteArray, 0, StructureSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pdGlobal)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim FixedSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The same width rule applies here: a shorter input is first padded with
                    ' spaces to 167 characters, and a Nothing input yields a default
                    ' structure.
                    Dim pd As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(FixedSize)))
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(pd, Me.GetType)
                    Dim RetVal As QDBIStruct
                    If obj Is Nothing Then
                        Dim tempQDBI As New QDBIStruct()
                        RetVal = tempQDBI
                    Else
                        RetVal = CType(obj, QDBIStruct)
                    End If
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pd)
                    Return RetVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Returns this record as text by delegating to AsString with the caller's format name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses through FromString and returns the new D_AP_HEADER boxed as IMasterfileRetriever.
        ''' The fields of Me are not filled from the string, although sQDBIInt or sHPInt is
        ''' overwritten as in FromString.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure


End Class
