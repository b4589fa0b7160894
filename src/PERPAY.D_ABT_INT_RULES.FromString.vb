' Converts one rules record between fixed-width text and the D_ABT_INT_RULES structure, reading
' either of two raw layouts chosen by a format name. FromString first parses the text into a raw
' record: the QDBI layout goes through sQDBIInt, and any other format goes through the nested
' HPStruct, whose result is stored in the shared sHPInt. It then decodes each raw field into a
' string, Double, date or Integer. HPStruct lays its one-byte character fields directly over
' unmanaged memory with the marshaler, so its AsString and FromString both depend on the exact
' field order and sizes. StringToObject and ObjectToString expose this conversion through
' IMasterfileRetriever, and each method with a Try block shows a failure in a message box before
' rethrowing it.
#Region "Imports"

Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class PERPAY

#Region "Internal Master Structures"

#Region "D_ABT_INT_RULES"
    Partial Public Structure D_ABT_INT_RULES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new structure and fills it from str. DataFormatString is upper-cased and
        ''' trimmed, so " qdbi " selects the QDBI layout and any other value, including a blank
        ''' name, falls to the HP layout. The result is the new local structure, not the instance
        ''' this method is called on. Both branches assign the same list of fields, so the same
        ''' members are filled whichever layout was read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ABT_INT_RULES
            Try
                Dim this As New D_ABT_INT_RULES(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses the whole text into the QDBI raw record and stores it in sQDBIInt
                        ' before any field is read back from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The HP branch passes this field only through HPStrToVBStr. Here the two
                        ' raw characters are joined into a string and passed through DeflateString
                        ' with the arguments 2, "0" and True.
                        this.DaiDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DaiDiNo), 2, "0", True)
                        this.DaiSiteNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiSiteNo)
                        this.DaiLeaveGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiLeaveGroup)
                        this.DaiDistNo = QSSHPNET.DeflateString(New String(sQDBIInt.DaiDiNo), 2, "0", True)
                        this.DaiSite = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiSiteNo)
                        this.DaiDistNo2 = QSSHPNET.DeflateString(New String(sQDBIInt.DaiDiNo), 2, "0", True)
                        this.DaiSiteNoSrs = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiSiteNoSrs)
                        this.DaiSiteNoExt = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiSiteNoExt)
                        this.DaiLoadSiteFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiLoadSiteFlag)
                        this.DaiLoadEmpFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiLoadEmpFlag)
                        this.DaiIgnoreMaxFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiIgnoreMaxFlag)
                        this.DaiUseMapFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiUseMapFlag)
                        ' QDBI numeric fields are character text: New String joins the four chars,
                        ' QDBISignedNumToVar decodes them with the argument 2, and the result is
                        ' converted to Double. The same pattern repeats for all 24 hour and day
                        ' fields down to DaiAbsDays4.
                        this.DaiFromHrs11 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs11), 2), Double)
                        this.DaiToHrs11 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs11), 2), Double)
                        this.DaiAbsHrs1 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsHrs1), 2), Double)
                        this.DaiFromHrs12 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs12), 2), Double)
                        this.DaiToHrs12 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs12), 2), Double)
                        this.DaiAbsHrs2 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsHrs2), 2), Double)
                        this.DaiFromHrs13 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs13), 2), Double)
                        this.DaiToHrs13 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs13), 2), Double)
                        this.DaiAbsHrs3 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsHrs3), 2), Double)
                        this.DaiFromHrs14 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs14), 2), Double)
                        this.DaiToHrs14 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs14), 2), Double)
                        this.DaiAbsHrs4 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsHrs4), 2), Double)
                        this.DaiFromHrs21 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs21), 2), Double)
                        this.DaiToHrs21 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs21), 2), Double)
                        this.DaiAbsDays1 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsDays1), 2), Double)
                        this.DaiFromHrs22 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs22), 2), Double)
                        this.DaiToHrs22 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs22), 2), Double)
                        this.DaiAbsDays2 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsDays2), 2), Double)
                        this.DaiFromHrs23 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs23), 2), Double)
                        this.DaiToHrs23 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs23), 2), Double)
                        this.DaiAbsDays3 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsDays3), 2), Double)
                        this.DaiFromHrs24 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiFromHrs24), 2), Double)
                        this.DaiToHrs24 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiToHrs24), 2), Double)
                        this.DaiAbsDays4 = CType(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DaiAbsDays4), 2), Double)
                        this.DaiAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DaiAuditId)
                        ' The audit date and time are read as unsigned numbers, unlike the signed
                        ' hour fields above; the time is decoded with the argument 0 and converted
                        ' to Integer.
                        this.DaiAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DaiAuditDate))
                        this.DaiAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DaiAuditTime), 0), Integer)
                    Case Else
                        ' Any format name other than QDBI reads the text through
                        ' HPStruct.FromString. The raw record is kept in the shared sHPInt, so
                        ' that field holds the last record parsed after this call returns.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout every text field, including the district numbers, passes
                        ' only through HPStrToVBStr.
                        this.DaiDiNo = QSSHPNET.HPStrToVBStr(sHPInt.DaiDiNo)
                        this.DaiSiteNo = QSSHPNET.HPStrToVBStr(sHPInt.DaiSiteNo)
                        this.DaiLeaveGroup = QSSHPNET.HPStrToVBStr(sHPInt.DaiLeaveGroup)
                        this.DaiDistNo = QSSHPNET.HPStrToVBStr(sHPInt.DaiDistNo)
                        this.DaiSite = QSSHPNET.HPStrToVBStr(sHPInt.DaiSite)
                        this.DaiDistNo2 = QSSHPNET.HPStrToVBStr(sHPInt.DaiDistNo2)
                        this.DaiSiteNoSrs = QSSHPNET.HPStrToVBStr(sHPInt.DaiSiteNoSrs)
                        this.DaiSiteNoExt = QSSHPNET.HPStrToVBStr(sHPInt.DaiSiteNoExt)
                        this.DaiLoadSiteFlag = QSSHPNET.HPStrToVBStr(sHPInt.DaiLoadSiteFlag)
                        this.DaiLoadEmpFlag = QSSHPNET.HPStrToVBStr(sHPInt.DaiLoadEmpFlag)
                        this.DaiIgnoreMaxFlag = QSSHPNET.HPStrToVBStr(sHPInt.DaiIgnoreMaxFlag)
                        this.DaiUseMapFlag = QSSHPNET.HPStrToVBStr(sHPInt.DaiUseMapFlag)
                        ' Numeric fields here are passed as raw chars to COMP3ToVar with the
                        ' arguments 5 and 2. Their byte positions follow from the HPStruct sizes:
                        ' DaiFromHrs11 starts at offset 28 (24 text bytes plus four 1-byte flags),
                        ' and DaiAbsDays4 ends at offset 123.
                        this.DaiFromHrs11 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs11, 5, 2), Double)
                        this.DaiToHrs11 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs11, 5, 2), Double)
                        this.DaiAbsHrs1 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsHrs1, 5, 2), Double)
                        this.DaiFromHrs12 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs12, 5, 2), Double)
                        this.DaiToHrs12 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs12, 5, 2), Double)
                        this.DaiAbsHrs2 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsHrs2, 5, 2), Double)
                        this.DaiFromHrs13 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs13, 5, 2), Double)
                        this.DaiToHrs13 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs13, 5, 2), Double)
                        this.DaiAbsHrs3 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsHrs3, 5, 2), Double)
                        this.DaiFromHrs14 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs14, 5, 2), Double)
                        this.DaiToHrs14 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs14, 5, 2), Double)
                        this.DaiAbsHrs4 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsHrs4, 5, 2), Double)
                        this.DaiFromHrs21 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs21, 5, 2), Double)
                        this.DaiToHrs21 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs21, 5, 2), Double)
                        this.DaiAbsDays1 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsDays1, 5, 2), Double)
                        this.DaiFromHrs22 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs22, 5, 2), Double)
                        this.DaiToHrs22 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs22, 5, 2), Double)
                        this.DaiAbsDays2 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsDays2, 5, 2), Double)
                        this.DaiFromHrs23 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs23, 5, 2), Double)
                        this.DaiToHrs23 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs23, 5, 2), Double)
                        this.DaiAbsDays3 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsDays3, 5, 2), Double)
                        this.DaiFromHrs24 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiFromHrs24, 5, 2), Double)
                        this.DaiToHrs24 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiToHrs24, 5, 2), Double)
                        this.DaiAbsDays4 = CType(QSSHPNET.COMP3ToVar(sHPInt.DaiAbsDays4, 5, 2), Double)
                        this.DaiAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DaiAuditId)
                        ' The audit date and time use COMPToVBDate and COMPToVar rather than the
                        ' COMP3 routine used for the hour fields. They occupy offsets 128 to 131
                        ' and 132 to 135, the last bytes of the record.
                        this.DaiAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DaiAuditDate)
                        this.DaiAuditTime = CType(QSSHPNET.COMPToVar(sHPInt.DaiAuditTime, 0), Integer)

                End Select
                ' Reached only if the chosen branch did not throw. The structure is returned by
                ' value, so the caller gets its own copy.
                Return this
            Catch excep As System.Exception
                ' The failure is first shown in a message box, and the rethrow below runs only
                ' after that dialog is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text. The original exception is not attached as InnerException, so callers
                ' cannot catch it by its own type.
                Throw New System.ApplicationException("Error in " & "Public FromString" & ".  Class>" & "PERPAY" & " and structure>" & "D_ABT_INT_RULES" & ".  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this structure through its own AsString with the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed structure comes back boxed as IMasterfileRetriever, so a caller holding only
        ''' the interface must cast it back to D_ABT_INT_RULES to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Raw HP-layout record. With sequential layout and the default ANSI character set, each
        ''' Char marshals as one byte, so the fields sit back to back in declaration order and the
        ''' record size is the sum of the SizeConst values. Changing any size or the order shifts
        ''' every later offset and the decoding done in the outer FromString.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct

            ''' <summary>
            ''' SizeConst is the number of bytes this field takes in the record; text fields occupy
            ''' offsets 0 to 23.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaiDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaiLeaveGroup() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaiDistNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSite() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaiDistNo2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNoSrs() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNoExt() As Char

            ''' <summary>
            ''' Four 1-byte flag fields at offsets 24 to 27.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiLoadSiteFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiLoadEmpFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiIgnoreMaxFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiUseMapFlag() As Char

            ''' <summary>
            ''' From here to DaiAbsDays4 there are 24 fields of 4 bytes each, in repeating From, To
            ''' and Abs triples, occupying offsets 28 to 123.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsHrs1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsHrs2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsHrs3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsHrs4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsDays1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsDays2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsDays3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiFromHrs24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiToHrs24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAbsDays4() As Char

            ''' <summary>
            ''' The three audit fields fill offsets 124 to 135, which ends the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiAuditTime() As Char

            ''' <summary>
            ''' Copies the fields out in layout order: StructureToPtr writes them to unmanaged
            ''' memory, Marshal.Copy reads that memory into a byte array, and the Finally frees the
            ''' buffer even if either call throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array length is the marshaled size rather than any managed size, so the
                    ' copy below fills it exactly.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the byte count
                    ' and each field offset equals its position in the string. This lets
                    ' FromString read the same text back.
                    Return ByteArrayToString(arr)
                Catch excep As System.Exception
                    ' Same report-then-rethrow pattern as the outer FromString, labelled with this
                    ' method's name.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
                    Throw New System.ApplicationException("Error in " & "Internal AsString" & ".  Class>" & "PERPAY" & " and structure>" & "D_ABT_INT_RULES" & ".  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reverses AsString by laying the text back over the fields through unmanaged memory.
            ''' Input longer than the structure is cut off, since PtrToStructure reads only the
            ''' structure's size in bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string becomes ANSI bytes, and the field sizes below are laid over
                    ' those bytes in declaration order. A shorter input is therefore first padded
                    ' with spaces to the structure's size (136 characters).
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' For a Nothing input, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing. The next line turns that into an empty
                    ' HPStruct whose arrays are unset.
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim thisStr As HPStruct = If(o Is Nothing, New HPStruct(), DirectCast(o, HPStruct))
                    ' Freed only after PtrToStructure has copied the bytes into managed arrays,
                    ' because the returned structure does not refer to this memory.
                    Marshal.FreeHGlobal(ptr)
                    Return thisStr
                Catch excep As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
                    Throw New System.ApplicationException("Error in " & "Internal FromString" & ".  Class>" & "PERPAY" & " and structure>" & "D_ABT_INT_RULES" & ".  message>" + (excep.Message).ToString + "<stacktrace>" + (excep.StackTrace).ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshaled bytes into a string with one character per byte. For a Nothing array
            ''' it returns a blank record instead, sized from sHPInt: 136 spaces, the same length a
            ''' real record has.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) gives a one-character string, which is converted to a Char and
                        ' repeated size times.
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim sb As New StringBuilder()
                        For Each b In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch excep As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "D_ABT_INT_RULES" & ".  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian at two bytes per character, so 136
            ''' characters give 272 bytes. This is not the one-byte-per-character form that
            ''' ByteArrayToString reverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Utf As New UnicodeEncoding()
                    Return Utf.GetBytes(str)
                Catch excep As System.Exception
                    ' Same report-then-rethrow pattern, labelled StringToByteArray.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "D_ABT_INT_RULES" & ".  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

#End Region

#End Region

#Region "External Master Structures"

#End Region

#Region "And Now Functions..."

#End Region

#Region "Constructor"

#End Region

#Region "IO methods"
#Region "Private IO Methods"

#End Region

#Region "Public IO Methods"

#End Region


#End Region

#Region "Other Public internal Methods"

#End Region

End Class
