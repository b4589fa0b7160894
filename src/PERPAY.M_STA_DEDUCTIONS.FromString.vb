' Converts M_STA_DEDUCTIONS values to and from fixed-width record text, in either a QDBI layout or
' a COBOL layout chosen by a format argument. FromString parses the text into a layout structure
' kept in sQDBIInt or sHPInt. It then copies each fixed-width char field into the matching member,
' turning the ten numbered code, name and reference fields into zero-based array elements.
' HPStruct is the COBOL layout; its AsString and FromString marshal the structure through
' unmanaged memory at one byte per char, so the text width equals the record width. The conversion
' methods show any failure in a message box and then throw a new ApplicationException that carries
' the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_STA_DEDUCTIONS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new value rather than filling Me; the only state left behind is the
        ''' parsed layout in sQDBIInt or sHPInt. Both branches set the same members, so the result
        ''' has the same shape whichever format is chosen.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_STA_DEDUCTIONS
            '******************************************************************************
            '*  Converts a string in DataFormatString (QDBI or COBOL) to M_STA_DEDUCTIONS
            '******************************************************************************
            Try
                ' The arrays MsdStaDedCode, MsdStaDedName and MsdStaDedRefNo are indexed 0 to 9
                ' below, so this constructed value must already hold arrays of at least ten
                ' elements; otherwise the assignment throws and the Catch rewraps the error.
                Dim myM_STA_DEDUCTIONS As New M_STA_DEDUCTIONS(Nothing)

                ' Matching ignores case and surrounding spaces, so " qdbi " becomes "QDBI" and
                ' takes the first branch. "COBOL", an empty string or any other text falls to Case
                ' Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses the whole string into the QDBI layout and overwrites sQDBIInt
                        ' with it, so that field holds the last record parsed in this format.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Each layout field is a Char array; New String turns it into text of the
                        ' field's fixed width, and HPStrToVBStr then converts that text to the
                        ' member value.
                        myM_STA_DEDUCTIONS.MsdSeqNo = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdSeqNo))
                        ' Element i of each array comes from numbered field i+1. For example,
                        ' MsdStaDedCode(0) reads MsdStaDedCode_1 and MsdStaDedName(9) reads
                        ' MsdStaDedName_10.
                        myM_STA_DEDUCTIONS.MsdStaDedCode(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_1))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_2))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_3))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_4))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_5))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_6))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_7))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_8))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_9))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedCode_10))
                        myM_STA_DEDUCTIONS.MsdStaDedName(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_1))
                        myM_STA_DEDUCTIONS.MsdStaDedName(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_2))
                        myM_STA_DEDUCTIONS.MsdStaDedName(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_3))
                        myM_STA_DEDUCTIONS.MsdStaDedName(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_4))
                        myM_STA_DEDUCTIONS.MsdStaDedName(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_5))
                        myM_STA_DEDUCTIONS.MsdStaDedName(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_6))
                        myM_STA_DEDUCTIONS.MsdStaDedName(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_7))
                        myM_STA_DEDUCTIONS.MsdStaDedName(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_8))
                        myM_STA_DEDUCTIONS.MsdStaDedName(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_9))
                        myM_STA_DEDUCTIONS.MsdStaDedName(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdStaDedName_10))
                        ' In this branch the reference numbers and audit time are read with
                        ' HPUnsignedNumToVar and the audit date with HPUnsignedNumToVBDate. The
                        ' COBOL branch reads the same members with the COMP converters, so the
                        ' format argument decides how these bytes are interpreted.
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(0) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_1), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(1) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_2), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(2) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_3), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(3) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_4), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(4) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_5), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(5) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_6), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(6) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_7), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(7) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_8), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(8) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_9), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(9) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdStaDedRefNo_10), 0)
                        myM_STA_DEDUCTIONS.MsdAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsdAuditId))
                        myM_STA_DEDUCTIONS.MsdAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MsdAuditDate))
                        myM_STA_DEDUCTIONS.MsdAuditTime = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MsdAuditTime), 0)

                    Case Else  'default case.  Does NOT match any case statement.  Go with COBOL.
                        ' HPStruct.FromString pads a short string to the 196-byte record width and
                        ' reads only the first 196 bytes of a longer one. The result replaces
                        ' sHPInt.
                        sHPInt = sHPInt.FromString(str)

                        ' Text fields are converted with HPStrToVBStr here as well, so only the
                        ' numeric and date fields differ between the two branches.
                        myM_STA_DEDUCTIONS.MsdSeqNo = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdSeqNo))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_1))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_2))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_3))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_4))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_5))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_6))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_7))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_8))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_9))
                        myM_STA_DEDUCTIONS.MsdStaDedCode(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedCode_10))
                        myM_STA_DEDUCTIONS.MsdStaDedName(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_1))
                        myM_STA_DEDUCTIONS.MsdStaDedName(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_2))
                        myM_STA_DEDUCTIONS.MsdStaDedName(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_3))
                        myM_STA_DEDUCTIONS.MsdStaDedName(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_4))
                        myM_STA_DEDUCTIONS.MsdStaDedName(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_5))
                        myM_STA_DEDUCTIONS.MsdStaDedName(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_6))
                        myM_STA_DEDUCTIONS.MsdStaDedName(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_7))
                        myM_STA_DEDUCTIONS.MsdStaDedName(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_8))
                        myM_STA_DEDUCTIONS.MsdStaDedName(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_9))
                        myM_STA_DEDUCTIONS.MsdStaDedName(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdStaDedName_10))
                        ' In HPStruct each reference number is 2 bytes, and the audit date and
                        ' time are 4 bytes each. COMPToVar and COMPToVBDate read these raw bytes,
                        ' which arrive one char per byte through the ANSI code page.
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(0) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_1), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(1) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_2), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(2) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_3), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(3) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_4), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(4) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_5), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(5) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_6), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(6) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_7), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(7) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_8), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(8) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_9), 0)
                        myM_STA_DEDUCTIONS.MsdStaDedRefNo(9) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdStaDedRefNo_10), 0)
                        myM_STA_DEDUCTIONS.MsdAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MsdAuditId))
                        myM_STA_DEDUCTIONS.MsdAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(New String(sHPInt.MsdAuditDate))
                        myM_STA_DEDUCTIONS.MsdAuditTime = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.MsdAuditTime), 0)
                End Select

                ' Assigning to the function name sets the return value; this line runs only if
                ' every conversion above succeeded.
                FromString = myM_STA_DEDUCTIONS   'function return

            Catch e As System.Exception
                ' The dialog blocks until it is dismissed, and then a new ApplicationException is
                ' thrown. Callers see only that type, and the original exception's message and
                ' stack trace survive only as text in the new message.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Serialises this instance, not obj: obj is never read, so the caller must invoke this on
        ''' the value it wants converted. The format-taking AsString belongs to M_STA_DEDUCTIONS,
        ''' not to HPStruct.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            '******************************************************************************
            '*  Converts  an obj to string in DataFormatString (QDBI or COBOL)
            '******************************************************************************
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the FromString result boxed as the interface. Because M_STA_DEDUCTIONS is a
        ''' structure, the caller gets a boxed copy, and this instance's members are not changed.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            '******************************************************************************
            '*  Converts  a string in DataFormatString (QDBI or COBOL) to obj
            '******************************************************************************
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields are laid out in declaration order at one byte per Char, so offsets follow from
        ''' SizeConst: MsdSeqNo 0–3, codes 4–43, names 44–163, reference numbers 164–183, MsdAuditId
        ''' 184, MsdAuditDate 188 and MsdAuditTime 192. Reordering or resizing a field shifts every
        ''' later offset and changes how stored records are read.
        ''' </summary>
        Private Structure HPStruct
            '*  COBOL file record.  This becomes string in DataFormatString.

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdSeqNo() As Char
            ''' <summary>
            ''' MsdStaDedCode_n starts at byte 4 + 4*(n-1), so MsdStaDedCode_10 occupies bytes 40 to
            ''' 43.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_10() As Char
            ''' <summary>
            ''' MsdStaDedName_n starts at byte 44 + 12*(n-1), so MsdStaDedName_10 occupies bytes 152
            ''' to 163.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_10() As Char
            ''' <summary>
            ''' MsdStaDedRefNo_n starts at byte 164 + 2*(n-1), so MsdStaDedRefNo_10 occupies bytes
            ''' 182 and 183.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MsdStaDedRefNo_10() As Char
            ''' <summary>
            ''' The three audit fields fill the last 12 bytes, ending the record at byte 195.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdAuditTime() As Char


            ''' <summary>
            ''' Marshals the current field values into unmanaged memory and copies them back out as
            ''' bytes, so the resulting string has exactly Marshal.SizeOf(Me) chars, which is 196.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim pMyByteArray As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, pMyByteArray, True)
                        Marshal.Copy(pMyByteArray, byteArray, 0, size)
                    Finally
                        ' Freeing in Finally releases the buffer even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(pMyByteArray)
                    End Try
                    ' ByteArrayToString turns each byte into exactly one char, so the char count
                    ' still equals the record width.
                    AsString = ByteArrayToString(byteArray)     'function return  

                Catch e As System.Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct; Me supplies only its size and type, and its own fields are
            ''' left untouched. Callers must therefore assign the result, as in sHPInt =
            ''' sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                '******************************************************************************
                '*  Converts a string (in COBOL format) to a HPStruct
                '******************************************************************************
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Each char of str becomes one byte in the system ANSI code page, and
                    ' PtrToStructure then reads the full record width, 196 bytes, from that
                    ' buffer. So a shorter str is first padded with spaces to that length,
                    ' and any binary COMP bytes in it must be chars that the code page maps
                    ' back to the same byte values.
                    Dim pMyByteArray As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies each 4-, 12- or 2-byte slice of the buffer into new
                    ' Char arrays of those lengths. For example, bytes 44 to 55 become
                    ' MsdStaDedName_1.
                    FromString = CType(Marshal.PtrToStructure(pMyByteArray, Me.GetType), HPStruct)
                    ' The structure now holds its own managed arrays, so freeing the buffer does
                    ' not affect the returned value.
                    Marshal.FreeHGlobal(pMyByteArray)

                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Each byte 0–255 becomes one char through Chr, which maps values above 127 through
            ''' the current ANSI code page, so the string keeps one char per record byte. An empty
            ''' array gives an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The layout size is needed only to build the blank record returned when no
                    ' bytes are passed.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-char string that Option Strict Off converts to its
                        ' single Char, so this returns a space repeated 196 times: a blank record
                        ' of the layout's width.
                        Return New String(Space(1), size)
                    End If
                    Dim builder As New StringBuilder()
                    For element As Integer = 0 To byteArray.Length - 1
                        ' Appending one char per byte keeps each char at the same position as its
                        ' byte, which the field offsets of HPStruct depend on.
                        builder.Append(Chr(byteArray(element)))
                    Next
                    Return builder.ToString()
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per char and with no
            ''' byte-order mark, so a 196-char record becomes 392 bytes. This differs from the
            ''' one-byte-per-char mapping that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoder As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    ' A Nothing string makes GetBytes throw, and the Catch below turns that into
                    ' an ApplicationException after showing the message box.
                    Return encoder.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_STA_DEDUCTIONS" & ".  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
End Class
