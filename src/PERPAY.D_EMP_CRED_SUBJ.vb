Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure D_EMP_CRED_SUBJ
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Fixed-width HP layout. Field order and widths must match what the HP branch of
            ''' AsString produces. The widths add up to 102 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsDiNo As Char()
            ''' <summary>
            ''' One character, at position 2 (counting from 0), right after the two-wide EcrsDiNo.
            ''' It is written with one digit in the HP branch of AsString, and only the HP layout
            ''' has this slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EcrsSsn0 As Char()
            ''' <summary>
            ''' Nine characters at positions 3 through 11. Both layouts give this field nine digits,
            ''' so the SSN keeps the same width in either format.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend EcrsSsn As Char()
            ''' <summary>
            ''' Positions 12 and 13. From here on, each field's start is the sum of all the widths
            ''' before it, so a change to any earlier SizeConst shifts this one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsSeqNo As Char()
            ''' <summary>
            ''' Positions 14 and 15.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsCertLevel As Char()
            ''' <summary>
            ''' Positions 16 and 17.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsSubjType1 As Char()
            ''' <summary>
            ''' Positions 18 and 19.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsSubjType2 As Char()
            ''' <summary>
            ''' Six characters at positions 20 through 25. The width matches the 6 passed to
            ''' VBStrToHPStr in both branches of AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend EcrsSubjCode As Char()
            ''' <summary>
            ''' Sixty characters at positions 26 through 85. This is the widest slot and takes up
            ''' most of the 102.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend EcrsSubjDesc As Char()
            ''' <summary>
            ''' Positions 86 and 87.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsAutoLoadFlag As Char()
            ''' <summary>
            ''' Positions 88 and 89.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EcrsRfuFlag1 As Char()
            ''' <summary>
            ''' Four characters at positions 90 through 93, half the eight that the QDBI layout
            ''' gives the same field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcrsAuditId As Char()
            ''' <summary>
            ''' Positions 94 through 97. AsString fills this slot with VBDateToCOMP output, and
            ''' FromString reads it back with COMPToVBDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcrsAuditDate As Char()
            ''' <summary>
            ''' The last slot, positions 98 through 101, ends the 102-character record. It is filled
            ''' by VarToCOMP and read by COMPToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EcrsAuditTime As Char()

            ''' <summary>
            ''' Copies the marshalled layout into a byte array and turns it into text, so the
            ''' result's length follows Marshal.SizeOf of the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshalled layout that the SizeConst values define,
                    ' not from how long the managed arrays are at the moment.
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized from the same SizeOf value as len, so Marshal.Copy below
                    ' fills it exactly.
                    Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block holds the marshalled record only for the copy. The Finally frees
                    ' it even if StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(len)
                    Try
                        ' StructureToPtr writes each Char() field into its fixed slot in declared
                        ' order. This gives the field order its meaning as byte positions.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Exactly len bytes are copied, so the array holds the whole record and
                        ' nothing past it.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, len)
                    Finally
                        ' The bytes already live in the managed array, so the unmanaged block can
                        ' be released before the text is built.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns each byte into one character. For this layout the
                    ' returned string is 102 characters long.
                    AsString = ByteArrayToString(bytes)

                Catch exc As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads the layout from the ANSI form of str, first padded with spaces to a full
            ''' record if shorter. The caller gets a new value and has to assign it back.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' len is the target width for the padding on the next line. For the HP layout
                    ' it is 102.
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight adds spaces only on the right. For example, a 90-character input
                    ' gets 12 trailing blanks, and each field is read from the same positions it
                    ' would have as a full record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' PtrToStructure copies the bytes from the buffer into new managed Char()
                    ' arrays. It reads one slot per field in declared order, the same way AsString
                    ' writes them.
                    Dim myStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The new structure holds its own arrays, so the ANSI buffer can be freed at
                    ' once. This free is not in a Finally, so it does not run if PtrToStructure
                    ' throws.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    ' Me is not changed. The caller gets the decoded copy.
                    FromString = myStruct

                Catch exc As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' This trims and upper-cases the argument first, as AsString and FromString do. "QDBI"
        ''' in any case selects the QDBI size, and anything else gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trim and UCase run before the comparison, so " qdbi " matches. An argument of
            ' Nothing does not equal "QDBI" and falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Only the layout of the shared instance matters here, so the field values it
                    ' holds from earlier calls do not affect the result. This is 114 for QDBI.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exc As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the HP layout size, 102 by the widths declared above.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exc As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Each branch rewrites every field of one shared layout instance and then marshals it. The
        ''' text therefore describes this record only, and the shared instance keeps those values
        ''' until the next call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.AsString
            ' For example, " qdbi " becomes "QDBI". Any other value, including an empty one,
            ' selects the HP layout.
            Dim fmt As String = Trim(UCase(DataFormatString))

            ' The two branches encode the same record fields with different widths and
            ' conversions. Text from one branch can be read back only by the matching branch of
            ' FromString.
            If fmt = "QDBI" Then
                Try
                    With sQDBIInt
                        ' QDBI keeps this field three wide, one more than the HP layout.
                        ' FromString brings it back to two.
                        If EcrsDiNo IsNot Nothing Then .EcrsDiNo = CType(InflateString(EcrsDiNo.PadRight(3), 3, "0", False), Char()) Else .EcrsDiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                        ' QDBI has no slot for EcrsSsn0, so that field is dropped on write.
                        .EcrsSsn = CType(VarToHPUnsignedNum(EcrsSsn, 9, 0), Char())
                        ' Each text field is right-padded with spaces to its slot width before
                        ' conversion. A Nothing field is sent as a run of blanks of that width, so
                        ' every slot is filled.
                        If EcrsSeqNo IsNot Nothing Then .EcrsSeqNo = CType(VBStrToHPStr(EcrsSeqNo.PadRight(2), 2), Char()) Else .EcrsSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsCertLevel IsNot Nothing Then .EcrsCertLevel = CType(VBStrToHPStr(EcrsCertLevel.PadRight(2), 2), Char()) Else .EcrsCertLevel = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjType1 IsNot Nothing Then .EcrsSubjType1 = CType(VBStrToHPStr(EcrsSubjType1.PadRight(2), 2), Char()) Else .EcrsSubjType1 = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjType2 IsNot Nothing Then .EcrsSubjType2 = CType(VBStrToHPStr(EcrsSubjType2.PadRight(2), 2), Char()) Else .EcrsSubjType2 = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjCode IsNot Nothing Then .EcrsSubjCode = CType(VBStrToHPStr(EcrsSubjCode.PadRight(6), 6), Char()) Else .EcrsSubjCode = CType(VBStrToHPStr(Space(6), 6), Char())
                        ' Sixty is both the pad width and the width given to VBStrToHPStr, and it
                        ' matches the 60-character slot in both layouts.
                        If EcrsSubjDesc IsNot Nothing Then .EcrsSubjDesc = CType(VBStrToHPStr(EcrsSubjDesc.PadRight(60), 60), Char()) Else .EcrsSubjDesc = CType(VBStrToHPStr(Space(60), 60), Char())
                        If EcrsAutoLoadFlag IsNot Nothing Then .EcrsAutoLoadFlag = CType(VBStrToHPStr(EcrsAutoLoadFlag.PadRight(2), 2), Char()) Else .EcrsAutoLoadFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsRfuFlag1 IsNot Nothing Then .EcrsRfuFlag1 = CType(VBStrToHPStr(EcrsRfuFlag1.PadRight(2), 2), Char()) Else .EcrsRfuFlag1 = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' The audit id is eight wide in QDBI but only four in the HP layout.
                        If EcrsAuditId IsNot Nothing Then .EcrsAuditId = CType(VBStrToHPStr(EcrsAuditId.PadRight(8), 8), Char()) Else .EcrsAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        ' The date goes through VBDateToHPUnsignedNum and fills the
                        ' eight-character QDBI audit date slot. FromString reads it back with
                        ' HPUnsignedNumToVBDate.
                        .EcrsAuditDate = CType(VBDateToHPUnsignedNum(EcrsAuditDate), Char())
                        ' Eight digits match the eight-character QDBI audit time slot.
                        .EcrsAuditTime = CType(VarToHPUnsignedNum(EcrsAuditTime, 8, 0), Char())
                    End With
                    ' The result has one character per byte of the QDBI layout, so it is 114
                    ' characters long.
                    Return (sQDBIInt.AsString)

                Catch exc As System.Exception
                    ' The user sees the message first. The new exception carries the text and
                    ' stack trace, but not the original exception.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch serves every format name other than "QDBI", and it is the only
                    ' one that writes EcrsSsn0.
                    With sHPInt
                        ' Here EcrsDiNo is padded to two and converted directly, with no
                        ' InflateString. The QDBI branch widens it to three.
                        If EcrsDiNo IsNot Nothing Then .EcrsDiNo = CType(VBStrToHPStr(EcrsDiNo.PadRight(2), 2), Char()) Else .EcrsDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' One digit fills the one-character EcrsSsn0 slot.
                        .EcrsSsn0 = CType(VarToHPUnsignedNum(EcrsSsn0, 1, 0), Char())
                        ' Nine digits, the same width as in the QDBI branch.
                        .EcrsSsn = CType(VarToHPUnsignedNum(EcrsSsn, 9, 0), Char())
                        If EcrsSeqNo IsNot Nothing Then .EcrsSeqNo = CType(VBStrToHPStr(EcrsSeqNo.PadRight(2), 2), Char()) Else .EcrsSeqNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsCertLevel IsNot Nothing Then .EcrsCertLevel = CType(VBStrToHPStr(EcrsCertLevel.PadRight(2), 2), Char()) Else .EcrsCertLevel = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjType1 IsNot Nothing Then .EcrsSubjType1 = CType(VBStrToHPStr(EcrsSubjType1.PadRight(2), 2), Char()) Else .EcrsSubjType1 = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjType2 IsNot Nothing Then .EcrsSubjType2 = CType(VBStrToHPStr(EcrsSubjType2.PadRight(2), 2), Char()) Else .EcrsSubjType2 = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsSubjCode IsNot Nothing Then .EcrsSubjCode = CType(VBStrToHPStr(EcrsSubjCode.PadRight(6), 6), Char()) Else .EcrsSubjCode = CType(VBStrToHPStr(Space(6), 6), Char())
                        If EcrsSubjDesc IsNot Nothing Then .EcrsSubjDesc = CType(VBStrToHPStr(EcrsSubjDesc.PadRight(60), 60), Char()) Else .EcrsSubjDesc = CType(VBStrToHPStr(Space(60), 60), Char())
                        If EcrsAutoLoadFlag IsNot Nothing Then .EcrsAutoLoadFlag = CType(VBStrToHPStr(EcrsAutoLoadFlag.PadRight(2), 2), Char()) Else .EcrsAutoLoadFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                        If EcrsRfuFlag1 IsNot Nothing Then .EcrsRfuFlag1 = CType(VBStrToHPStr(EcrsRfuFlag1.PadRight(2), 2), Char()) Else .EcrsRfuFlag1 = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' The audit id is padded to four to fit the four-character HP slot.
                        If EcrsAuditId IsNot Nothing Then .EcrsAuditId = CType(VBStrToHPStr(EcrsAuditId.PadRight(4), 4), Char()) Else .EcrsAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        ' Date and time use the COMP conversions here instead of the
                        ' unsigned-number ones used by QDBI. Both go into four-character fields,
                        ' although the time is still given eight digits.
                        .EcrsAuditDate = CType(VBDateToCOMP(EcrsAuditDate), Char())
                        .EcrsAuditTime = CType(VarToCOMP(EcrsAuditTime, 8, 0), Char())
                    End With
                    ' The text is 102 characters long and laid out as the HP field comments above
                    ' describe.
                    Return sHPInt.AsString()
                Catch exc As System.Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' The format name is normalized the same way as in AsString. The names select which shared
        ''' layout str is parsed with, so str must come from the matching branch.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CRED_SUBJ
            ' The result is a new record, and Me is not changed.
            Dim tmp As New D_EMP_CRED_SUBJ
            Dim fmt As String = Trim(UCase(DataFormatString))

            Try
                ' The QDBI branch needs text in the 114-character QDBI layout. Shorter text is
                ' padded with blanks by the inner FromString.
                If fmt = "QDBI" Then
                    ' The result must be assigned back to the shared layout, because the inner
                    ' FromString returns a new value rather than filling this one.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With tmp
                        ' Deflated to the two-wide form that the HP layout uses for this field.
                        .EcrsDiNo = DeflateString(New String(sQDBIInt.EcrsDiNo), 2, "0", True)
                        ' Nine digits fit in an Integer, because 999,999,999 is below
                        ' 2,147,483,647. The CType narrows the value that HPUnsignedNumToVar
                        ' returns.
                        .EcrsSsn = CType(HPUnsignedNumToVar(New String(sQDBIInt.EcrsSsn), 0), Integer)
                        ' Each text field is decoded on its own from a new String built from its
                        ' Char() slot. The slot widths decide where each value ends.
                        .EcrsSeqNo = HPStrToVBStr(New String(sQDBIInt.EcrsSeqNo))
                        .EcrsCertLevel = HPStrToVBStr(New String(sQDBIInt.EcrsCertLevel))
                        .EcrsSubjType1 = HPStrToVBStr(New String(sQDBIInt.EcrsSubjType1))
                        .EcrsSubjType2 = HPStrToVBStr(New String(sQDBIInt.EcrsSubjType2))
                        .EcrsSubjCode = HPStrToVBStr(New String(sQDBIInt.EcrsSubjCode))
                        .EcrsSubjDesc = HPStrToVBStr(New String(sQDBIInt.EcrsSubjDesc))
                        .EcrsAutoLoadFlag = HPStrToVBStr(New String(sQDBIInt.EcrsAutoLoadFlag))
                        .EcrsRfuFlag1 = HPStrToVBStr(New String(sQDBIInt.EcrsRfuFlag1))
                        .EcrsAuditId = HPStrToVBStr(New String(sQDBIInt.EcrsAuditId))
                        ' This reverses VBDateToHPUnsignedNum from the QDBI branch of AsString.
                        .EcrsAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.EcrsAuditDate))
                        ' This reverses the eight-digit VarToHPUnsignedNum used for the audit time
                        ' in AsString.
                        .EcrsAuditTime = CType(HPUnsignedNumToVar(New String(sQDBIInt.EcrsAuditTime), 0), Integer)
                    End With
                Else
                    ' The parsed layout replaces the shared HP instance, and its fields are then
                    ' copied into tmp one by one.
                    sHPInt = sHPInt.FromString(str)
                    With tmp
                        ' The HP slot is already two wide, so no DeflateString step is needed,
                        ' unlike in the QDBI branch.
                        .EcrsDiNo = HPStrToVBStr(New String(sHPInt.EcrsDiNo))
                        ' This is the only place EcrsSsn0 is read back, from its one-character
                        ' slot.
                        .EcrsSsn0 = CType(HPUnsignedNumToVar(New String(sHPInt.EcrsSsn0), 0), Integer)
                        .EcrsSsn = CType(HPUnsignedNumToVar(New String(sHPInt.EcrsSsn), 0), Integer)
                        .EcrsSeqNo = HPStrToVBStr(New String(sHPInt.EcrsSeqNo))
                        .EcrsCertLevel = HPStrToVBStr(New String(sHPInt.EcrsCertLevel))
                        .EcrsSubjType1 = HPStrToVBStr(New String(sHPInt.EcrsSubjType1))
                        .EcrsSubjType2 = HPStrToVBStr(New String(sHPInt.EcrsSubjType2))
                        .EcrsSubjCode = HPStrToVBStr(New String(sHPInt.EcrsSubjCode))
                        .EcrsSubjDesc = HPStrToVBStr(New String(sHPInt.EcrsSubjDesc))
                        .EcrsAutoLoadFlag = HPStrToVBStr(New String(sHPInt.EcrsAutoLoadFlag))
                        .EcrsRfuFlag1 = HPStrToVBStr(New String(sHPInt.EcrsRfuFlag1))
                        .EcrsAuditId = HPStrToVBStr(New String(sHPInt.EcrsAuditId))
                        ' COMPToVBDate reverses the VBDateToCOMP used when the HP text was
                        ' written.
                        .EcrsAuditDate = COMPToVBDate(New String(sHPInt.EcrsAuditDate))
                        ' COMPToVar reverses VarToCOMP. The result is then narrowed to Integer.
                        .EcrsAuditTime = CType(COMPToVar(New String(sHPInt.EcrsAuditTime), 0), Integer)
                    End With
                End If
                ' In the QDBI branch, EcrsSsn0 keeps its default of zero.
                FromString = tmp

            Catch exc As System.Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read; the text always comes from this record.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The format name is passed through unchanged, so it follows the same "QDBI" or HP
            ' choice as AsString.
            ObjectToString = AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The text is decoded into a new record through FromString, and the record this is called
        ''' on stays as it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The record is a structure, so it is returned boxed as the interface.
            Return FromString(str, DataFormatString)
        End Function

    End Structure
End Class
