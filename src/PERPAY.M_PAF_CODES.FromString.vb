' Converts M_PAF_CODES records between fixed-width text and the structure's own fields, using one
' of two record layouts chosen by a format name: QDBI, or an HP layout for every other name.
' FromString picks the layout and has the matching nested structure cut the text into fixed-length
' character arrays through unmanaged memory. It then converts each array into the outer fields.
' StringToObject exposes that parsing through IMasterfileRetriever, and ObjectToString goes the
' other way through AsString. Parsing writes the record just read into sQDBIInt or sHPInt before
' copying from it. Every failure shows a message box and is rethrown as an ApplicationException
' carrying the message and stack trace.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

#Region "TYPES"

#Region "PERSONNEL - PAY"

    Partial Public Structure M_PAF_CODES
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new M_PAF_CODES from one record of text rather than changing this instance. The
        ''' format name is upper-cased and trimmed first, so " qdbi " selects the QDBI layout, while
        ''' any other value, empty included, falls to the HP layout. The indexed assignments below
        ''' need the new object's AddDesc to have at least 3 slots, and its FieldName and PafTitle
        ''' at least 6 each.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_PAF_CODES
            Try
                Dim retObj As New M_PAF_CODES(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces what sQDBIInt held. The call needs nothing
                        ' from sQDBIInt but its size and type, because the nested FromString reads
                        ' no field contents from its instance.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI DiNo field is 3 characters wide where the HP one is 2. Unlike
                        ' the other text fields, it goes through DeflateString with 2 and "0"
                        ' instead of HPStrToVBStr.
                        retObj.DiNo = DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        retObj.Code = HPStrToVBStr(sQDBIInt.Code)
                        retObj.Name = HPStrToVBStr(sQDBIInt.Name)
                        retObj.NameAbbr = HPStrToVBStr(sQDBIInt.NameAbbr)
                        ' The numbered record fields fill the arrays from index 0: AddDesc_1 to
                        ' AddDesc_3 go to AddDesc(0) to AddDesc(2). FieldName_1 to FieldName_6 and
                        ' PafTitle_1 to PafTitle_6 below follow the same shift, so FieldName_1
                        ' lands in FieldName(0).
                        retObj.AddDesc(0) = HPStrToVBStr(sQDBIInt.AddDesc_1)
                        retObj.AddDesc(1) = HPStrToVBStr(sQDBIInt.AddDesc_2)
                        retObj.AddDesc(2) = HPStrToVBStr(sQDBIInt.AddDesc_3)
                        retObj.BoardAgenda = HPStrToVBStr(sQDBIInt.BoardAgenda)
                        retObj.PafCategory = HPStrToVBStr(sQDBIInt.PafCategory)
                        retObj.FieldName(0) = HPStrToVBStr(sQDBIInt.FieldName_1)
                        retObj.FieldName(1) = HPStrToVBStr(sQDBIInt.FieldName_2)
                        retObj.FieldName(2) = HPStrToVBStr(sQDBIInt.FieldName_3)
                        retObj.FieldName(3) = HPStrToVBStr(sQDBIInt.FieldName_4)
                        retObj.FieldName(4) = HPStrToVBStr(sQDBIInt.FieldName_5)
                        retObj.FieldName(5) = HPStrToVBStr(sQDBIInt.FieldName_6)
                        retObj.PafTitle(0) = HPStrToVBStr(sQDBIInt.PafTitle_1)
                        retObj.PafTitle(1) = HPStrToVBStr(sQDBIInt.PafTitle_2)
                        retObj.PafTitle(2) = HPStrToVBStr(sQDBIInt.PafTitle_3)
                        retObj.PafTitle(3) = HPStrToVBStr(sQDBIInt.PafTitle_4)
                        retObj.PafTitle(4) = HPStrToVBStr(sQDBIInt.PafTitle_5)
                        retObj.PafTitle(5) = HPStrToVBStr(sQDBIInt.PafTitle_6)
                        retObj.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' QDBI stores the audit date and time as 8-position unsigned-number
                        ' fields, so they go through the HPUnsignedNum converters instead of the
                        ' text conversion.
                        retObj.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' CInt narrows the converted time to Integer. A value outside Integer
                        ' range throws OverflowException, which the Catch below turns into a
                        ' message box and an ApplicationException.
                        retObj.AuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                        retObj.JhFlag = HPStrToVBStr(sQDBIInt.JhFlag)
                        retObj.JhTypeFlag = HPStrToVBStr(sQDBIInt.JhTypeFlag)

                    ' Every format name other than QDBI reaches here, so a misspelt name is parsed
                    ' with the HP widths rather than rejected. A QDBI record read this way goes
                    ' out of step after DiNo, because the QDBI DiNo is one character wider.
                    Case Else
#Disable Warning BC42104 ' Variable 'sHPInt' is used before it has been assigned a value. A null reference exception could result at runtime.
                        ' As in the QDBI branch, only the type and size of sHPInt matter to the
                        ' call, and the parsed HP record replaces it.
                        sHPInt = sHPInt.FromString(str)
#Enable Warning BC42104 ' Variable 'sHPInt' is used before it has been assigned a value. A null reference exception could result at runtime.

                        retObj.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        retObj.Code = HPStrToVBStr(sHPInt.Code)
                        retObj.Name = HPStrToVBStr(sHPInt.Name)
                        retObj.NameAbbr = HPStrToVBStr(sHPInt.NameAbbr)
                        retObj.AddDesc(0) = HPStrToVBStr(sHPInt.AddDesc_1)
                        retObj.AddDesc(1) = HPStrToVBStr(sHPInt.AddDesc_2)
                        retObj.AddDesc(2) = HPStrToVBStr(sHPInt.AddDesc_3)
                        retObj.BoardAgenda = HPStrToVBStr(sHPInt.BoardAgenda)
                        retObj.PafCategory = HPStrToVBStr(sHPInt.PafCategory)
                        retObj.FieldName(0) = HPStrToVBStr(sHPInt.FieldName_1)
                        retObj.FieldName(1) = HPStrToVBStr(sHPInt.FieldName_2)
                        retObj.FieldName(2) = HPStrToVBStr(sHPInt.FieldName_3)
                        retObj.FieldName(3) = HPStrToVBStr(sHPInt.FieldName_4)
                        retObj.FieldName(4) = HPStrToVBStr(sHPInt.FieldName_5)
                        retObj.FieldName(5) = HPStrToVBStr(sHPInt.FieldName_6)
                        retObj.PafTitle(0) = HPStrToVBStr(sHPInt.PafTitle_1)
                        retObj.PafTitle(1) = HPStrToVBStr(sHPInt.PafTitle_2)
                        retObj.PafTitle(2) = HPStrToVBStr(sHPInt.PafTitle_3)
                        retObj.PafTitle(3) = HPStrToVBStr(sHPInt.PafTitle_4)
                        retObj.PafTitle(4) = HPStrToVBStr(sHPInt.PafTitle_5)
                        retObj.PafTitle(5) = HPStrToVBStr(sHPInt.PafTitle_6)
                        retObj.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' The HP record holds the audit date and time as 4-position COMP fields,
                        ' converted by the COMP routines rather than the unsigned-number ones used
                        ' for QDBI.
                        retObj.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        retObj.AuditTime = CInt(COMPToVar(sHPInt.AuditTime, 0))
                        retObj.JhFlag = HPStrToVBStr(sHPInt.JhFlag)
                        retObj.JhTypeFlag = HPStrToVBStr(sHPInt.JhTypeFlag)

                End Select
                ' Both branches fill and return the new object; neither writes to this instance's
                ' own fields.
                Return retObj
            Catch ex As Exception
                ' An exception raised inside a nested FromString has already shown its own box and
                ' been wrapped once. Here it is shown again and wrapped a second time, so the
                ' final message text contains the earlier one.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function
        ''' <summary>
        ''' Interface entry for writing a record: returns the text that AsString produces for the
        ''' given format name.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Interface entry for reading a record: FromString's new M_PAF_CODES comes back boxed as
        ''' IMasterfileRetriever, so callers cast it back to M_PAF_CODES to reach its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Fixed-width HP record layout. Each Char array is marshalled inline as exactly SizeConst
        ''' characters in declaration order, so a field's offset is the sum of the widths before it:
        ''' Code starts at 2, Name at 6 and NameAbbr at 36. Resizing or reordering a field shifts
        ''' every later field and changes the record length that FromString and AsString work with.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char() ' Character*2(sDiNo) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Code As Char() ' Character*4(sCode) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char() ' Character*30(sName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char() ' Character*8(sNameAbbr) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_1 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_2 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_3 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BoardAgenda As Char() ' Character*2(sBoardAgenda) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PafCategory As Char() ' Character*2(sPafCategory) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_1 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_2 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_3 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_4 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_5 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_6 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_1 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_2 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_3 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_4 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_5 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_6 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char() ' Character*4(sAuditId) 
            ''' <summary>
            ''' AuditDate and AuditTime each take 4 positions of COMP data rather than text; the
            ''' outer FromString hands them to COMPToVBDate and COMPToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char() ' Comp*4(sAuditDate) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char() ' Comp*4(sAuditTime) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend JhFlag As Char() ' Character*1(sJhFlag) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend JhTypeFlag As Char() ' Character*1(sJhTypeFlag) 

            ''' <summary>
            ''' Produces the record text by marshalling this structure into an unmanaged block of
            ''' Marshal.SizeOf bytes, copying the bytes out and turning each into one character. The
            ''' Finally releases the block even when the copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Reads one HP record out of str, using Me only for its size and type. Characters past
            ''' the record width are ignored. For example, with "01ABCD" followed by a name, DiNo
            ''' gets "01", Code gets "ABCD" and Name gets the next 30 characters.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' str is copied as ANSI text into unmanaged memory, and PtrToStructure then
                    ' reads a full record width from it. A shorter str is first padded with spaces
                    ' to 452 characters here (465 for QDBI); fields are positioned as declared.
                    Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim retVal As Object = Marshal.PtrToStructure(pnt, Me.GetType)
                    ' A Nothing str is passed on unpadded, and StringToHGlobalAnsi then yields a
                    ' zero pointer. If PtrToStructure returns Nothing, the result is a default
                    ' HPStruct whose arrays are all Nothing.
                    FromString = If(retVal Is Nothing, New HPStruct, CType(retVal, HPStruct))
                    ' The ANSI copy can be released here because PtrToStructure has already copied
                    ' its characters into new managed arrays.
                    Marshal.FreeHGlobal(pnt)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Chr turns each byte into one character, mapping values above 127 through the current
            ''' ANSI code page, so the text is exactly as long as the array. A Nothing array yields
            ''' a string of spaces as long as the marshalled size of sHPInt, that is, a blank HP
            ''' record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim tmpStr As String = ""
                    For Each bVal As Byte In byteArray
                        tmpStr &= Chr(bVal).ToString()
                    Next
                    Return tmpStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ' Converts the Specified String to an Array of Bytes
            ' InPut Number Str : Value to be Converted to Bytes
            ' OutPut Array Of Byte : the Array of Bytes formed from the Input
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Unlike ByteArrayToString, which makes one character per byte, this encodes
                ' UTF-16 with two bytes per character, low byte first, so "AB" gives 65, 0, 66, 0.
                ' A Nothing str makes GetBytes throw, which ends in the message box and
                ' ApplicationException below.
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure
        ''' <summary>
        ''' Fixed-width QDBI record layout, in the same field order as HPStruct. DiNo is 3 wide
        ''' instead of 2, and AuditId, AuditDate and AuditTime are 8 wide instead of 4, which adds
        ''' 13 characters to the record. Because DiNo is wider, every later field starts one
        ''' position further on, with Code at 3 and Name at 7.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo As Char() ' Character*3(sDiNo) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Code As Char() ' Character*4(sCode) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char() ' Character*30(sName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char() ' Character*8(sNameAbbr) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_1 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_2 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend AddDesc_3 As Char() ' Character*50(sAddDesc) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BoardAgenda As Char() ' Character*2(sBoardAgenda) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PafCategory As Char() ' Character*2(sPafCategory) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_1 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_2 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_3 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_4 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_5 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend FieldName_6 As Char() ' Character*16(sFieldName) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_1 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_2 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_3 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_4 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_5 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PafTitle_6 As Char() ' Character*24(sPafTitle) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char() ' Character*8(sAuditId) 
            ''' <summary>
            ''' Audit date and time take 8 positions each as unsigned-number data, which the outer
            ''' FromString reads with the HPUnsignedNum converters rather than the COMP ones.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char() ' UnsignedNumber*8(iAuditDate) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char() ' UnsignedNumber*8(iAuditTime) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend JhFlag As Char() ' Character*1(sJhFlag) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend JhTypeFlag As Char() ' Character*1(sJhTypeFlag) 

            ''' <summary>
            ''' Same allocate, marshal, copy and free sequence as HPStruct.AsString, giving one
            ''' character per byte of the larger QDBI marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Reads one QDBI record out of str, using Me only for its size and type. A Nothing
            ''' input takes the same default-structure fallback as HPStruct.FromString.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the full 465-character QDBI
                    ' record, because PtrToStructure reads that many positions from the copied text.
                    Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim retVal As Object = Marshal.PtrToStructure(pnt, Me.GetType)
                    FromString = If(retVal Is Nothing, New QDBIStruct, CType(retVal, QDBIStruct))
                    Marshal.FreeHGlobal(pnt)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Same byte-to-character conversion as HPStruct's version, except that the blank
            ''' record returned for a Nothing array is sized from sQDBIInt, giving the wider QDBI
            ''' length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim tmpStr As String = ""
                    For Each bVal As Byte In byteArray
                        tmpStr &= Chr(bVal).ToString()
                    Next
                    Return tmpStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ' Converts the Specified String to an Array of Bytes
            ' InPut Number Str : Value to be Converted to Bytes
            ' OutPut Array Of Byte : the Array of Bytes formed from the Input
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Same UTF-16 encoding as HPStruct's version: two bytes per character, so the
                    ' result is twice the length of str.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

#End Region

#End Region

End Class
