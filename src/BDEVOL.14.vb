' Converts a budget action record between its loose fields and two fixed-width character layouts,
' one for the "QDBI" format and one used for any other format string. AsString fills the matching
' layout structure (sQDBIInt or sHPInt) field by field through the QSSHPNET converters. That
' structure then marshals itself into a byte block, and each byte becomes one character.
' FromString runs the same path in reverse and builds a new D_BUDGET_ACTION, and the two
' IMasterfileRetriever methods only forward to this pair. Every failure is shown in a message box
' and then rethrown as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class BDEVOL

    '''<Summary>
    ''' D_BUDGET_ACTION Masterfile structure
    '''</Summary>
    Partial Public Structure D_BUDGET_ACTION
        Implements IMasterfileRetriever

#Region "Class Variables"
#End Region

#Region "Conversions"

        '''<Summary>
        ''' Convert masterfile to String.
        ''' NOTE: This function should be called by wrapper function
        '''</Summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DFS As String
            Dim FormatQDBI As Boolean
            ' The format name is trimmed and upper-cased before the comparison, so " qdbi "
            ' selects the QDBI layout, and every other value selects the HP layout.
            DFS = Trim(UCase(DataFormatString))
            FormatQDBI = DFS = "QDBI"
            If FormatQDBI Then
                Try
                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' Each text field is padded to its column width, and a Nothing field
                            ' becomes that many spaces. With DiNo = "7", the string "7  " is
                            ' passed with width 3 and fill character "0". PadRight never shortens,
                            ' so a longer value reaches the converter whole.
                            .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0"), Char())
                        Else
                            .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0"), Char())
                        End If
                        If YrNo IsNot Nothing Then
                            ' The year column is 4 characters wide in this layout, against 2 in
                            ' the HP layout, and it is produced by VBStrToQDBIYear with the "XXXX"
                            ' argument.
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If Model IsNot Nothing Then
                            .Model = CType(QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2), Char())
                        Else
                            .Model = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' No is written as a 6-digit unsigned number, which fills the 6-character
                        ' No column of QDBIStruct.
                        .No = CType(QSSHPNET.VarToHPUnsignedNum(No, 6), Char())
                        ' In this layout the dates use VBDateToHPUnsignedNum, and each fills an
                        ' 8-character column. The HP branch instead uses VBDateToCOMP into 4
                        ' characters.
                        .DateStamp = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStamp), Char())
                        .DateEnt = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnt), Char())
                        If Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50), Char())
                        Else
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' Amount is written with 13 digits and 2 decimals into the 16-character
                        ' Amount column.
                        .Amount = CType(QSSHPNET.VarToQDBISignedNum(Amount, 13, 2), Char())
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8), Char())
                        ' The QDBI layout has no DiNo2, YrNo2 or Model2 columns, so those three
                        ' fields are not written in this branch.
                        AsString = sQDBIInt.AsString
                    End With
                Catch e As Exception
                    ' The message box waits for the user before the exception is rethrown. Only
                    ' the text of the original exception is kept in the new message, not the
                    ' exception object itself.
                    MsgBox("Error in public AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else 'HP
                Try

                    ' The HP layout is narrower: DiNo and YrNo take 2 characters each, Acctclass
                    ' 40 and AuditId 4. The second key fields DiNo2, YrNo2 and Model2 are written
                    ' as well.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Model IsNot Nothing Then
                            .Model = CType(QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2), Char())
                        Else
                            .Model = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .No = CType(QSSHPNET.VarToHPUnsignedNum(No, 6), Char())
                        ' The three second key fields are treated like DiNo, YrNo and Model: each
                        ' is padded to 2 characters, or becomes 2 spaces when it is Nothing.
                        If DiNo2 IsNot Nothing Then
                            .DiNo2 = CType(QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2), Char())
                        Else
                            .DiNo2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If YrNo2 IsNot Nothing Then
                            .YrNo2 = CType(QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2), Char())
                        Else
                            .YrNo2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Model2 IsNot Nothing Then
                            .Model2 = CType(QSSHPNET.VBStrToHPStr(Model2.PadRight(2), 2), Char())
                        Else
                            .Model2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' VBDateToCOMP writes each date into a 4-character column, DateStamp and
                        ' DateEnt here, and AuditDate below.
                        .DateStamp = CType(QSSHPNET.VBDateToCOMP(DateStamp), Char())
                        .DateEnt = CType(QSSHPNET.VBDateToCOMP(DateEnt), Char())
                        If Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40), Char())
                        Else
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        ' VarToCOMP3 takes 13 digits with 2 decimals and writes them into the
                        ' 8-character Amount column of HPStruct.
                        .Amount = CType(QSSHPNET.VarToCOMP3(Amount, 13, 2), Char())
                        If AuditId IsNot Nothing Then
                            ' An AuditId longer than 4 characters is not cut by PadRight, so only
                            ' the width argument passed to VBStrToHPStr limits it.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' AuditTime keeps 8 digits, so times up to 99,999,999 fit, written by
                        ' VarToCOMP into a 4-character column.
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8), Char())
                        AsString = sHPInt.AsString
                    End With
                Catch e As Exception
                    ' A failure inside sHPInt.AsString has already shown its own message box, so
                    ' the user sees a second one here, and the exception is wrapped a second time.
                    MsgBox("Error in public AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        '''<Summary>
        ''' Convert String to masterfile
        ''' NOTE: This function should be called by wrapper function
        '''</Summary>
        Public Function FromString(str As String, ByVal DataFormatString As String) As D_BUDGET_ACTION
            Try
                ' MF is a new record filled field by field below, and it is returned only when
                ' every conversion succeeds.
                Dim MF As New D_BUDGET_ACTION(Nothing)
                Dim DFS As String
                Dim FormatQDBI As Boolean
                DFS = Trim(UCase(DataFormatString))
                FormatQDBI = DFS = "QDBI"
                If FormatQDBI Then
                    ' sQDBIInt is replaced by the structure parsed from str, and the fields are
                    ' then read back out of it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With MF
                        ' The 3-character QDBI DiNo is reduced to 2 characters by DeflateString
                        ' with fill "0". YrNo goes from 4 characters to 2 through the "XX"
                        ' argument.
                        .DiNo = QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        .YrNo = QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.YrNo), "XX")
                        .Model = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Model))
                        .No = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.No), 0))
                        ' The QDBI layout has no second key columns, so DiNo2, YrNo2 and Model2
                        ' are filled from the same DiNo, YrNo and Model columns as the first key.
                        .DiNo2 = QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        .YrNo2 = QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.YrNo), "XX")
                        .Model2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Model))
                        ' Dates are read back with the converter that matches the way the QDBI
                        ' branch of AsString wrote them.
                        .DateStamp = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateStamp))
                        .DateEnt = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateEnt))
                        .Desc = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Desc))
                        .Acctclass = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Acctclass))
                        ' The QDBI amount is rebuilt with 2 decimal places, matching the 13,2 used
                        ' when it was written.
                        .Amount = QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Amount), 2)
                        .AuditId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AuditId))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.AuditDate))
                        ' CInt throws an OverflowException for a value above the Int32 range. That
                        ' exception is caught below and wrapped like any other failure.
                        .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.AuditTime), 0))
                    End With
                Else 'HP
                    ' In the HP branch every field, including the second key, is taken from its
                    ' own column of sHPInt.
                    sHPInt = sHPInt.FromString(str)
                    With MF
                        .DiNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiNo))
                        .YrNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.YrNo))
                        .Model = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Model))
                        .No = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.No), 0))
                        .DiNo2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiNo2))
                        .YrNo2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.YrNo2))
                        .Model2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Model2))
                        .DateStamp = QSSHPNET.COMPToVBDate(CStr(sHPInt.DateStamp))
                        .DateEnt = QSSHPNET.COMPToVBDate(CStr(sHPInt.DateEnt))
                        .Desc = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Desc))
                        .Acctclass = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Acctclass))
                        ' COMP3ToVar is called with the same 13 digits and 2 decimals that
                        ' VarToCOMP3 used in AsString.
                        .Amount = QSSHPNET.COMP3ToVar(CStr(sHPInt.Amount), 13, 2)
                        .AuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AuditId))
                        .AuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.AuditDate))
                        ' AuditTime is read with 0 decimals and converted to Integer, so a stored
                        ' 8-digit time fits.
                        .AuditTime = CInt(QSSHPNET.COMPToVar(CStr(sHPInt.AuditTime), 0))
                    End With
                End If
                FromString = MF
            Catch e As Exception
                ' This catch also receives the ApplicationException thrown by the internal
                ' FromString, so one failure can show two message boxes.
                MsgBox("Error in Public FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        '''<Summary>
        ''' IMasterfileRetriever - convert ObjectToString
        '''</Summary>
        Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used. The record converted is always the instance this
            ' method is called on.
            ObjectToString = AsString(DataFormatString)
        End Function

        '''<Summary>
        ''' IMasterfileRetriever - convert StringToObject
        '''</Summary>
        Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The structure returned by FromString is boxed into the interface type. A caller that
            ' changes the boxed copy does not change this instance.
            StringToObject = CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

#End Region


#Region "Internal Structures and Methods"

        ''' <summary>
        ''' Defines the HP record image: field order is column order, and each SizeConst is a column
        ''' width. The widths add up to 116 characters. Reordering fields or changing a width moves
        ''' every later column.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes this column at 2 characters. The column offsets come from the
            ''' running sum of widths, so Desc starts at 26 (2+2+2+6+2+2+2+4+4).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Model2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Acctclass() As Char
            ''' <summary>
            ''' Amount gets 8 characters, which is the width filled by VarToCOMP3 in the HP branch
            ''' of AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char

            '''<Summary>
            ''' Convert internal masterfile structure to String
            ''' NOTE: This function should be called ONLY by public AsString
            ''' </Summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf returns the unmanaged size of the whole layout. That size is
                    ' used for the buffer, the byte array and the copy, so the three always agree.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim StrByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrResult As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copy the struct to unmanaged memory.
                    Try
                        ' StructureToPtr writes each Char array into its fixed column of the
                        ' unmanaged block, following the field order declared above.
                        Marshal.StructureToPtr(Me, ptrResult, True)
                        ' un-Marshal.Copy means to copy unmanaged memory to managed memory.
                        Marshal.Copy(ptrResult, StrByteArray, 0, size)
                    Finally
                        ' The unmanaged block is freed in the Finally, so it is released even when
                        ' the marshal or the copy throws.
                        Marshal.FreeHGlobal(ptrResult)
                    End Try
                    ' Each byte becomes one character, so the returned string has exactly one
                    ' character per byte of the record.
                    AsString = ByteArrayToString(StrByteArray)
                Catch e As Exception
                    ' The wrapped exception is caught again by the public AsString, which shows
                    ' its own message and wraps it once more.
                    MsgBox("Error in Internal AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            '''<Summary>
            ''' Convert masterfile String to internal masterfile structure
            ''' NOTE: This function should be called ONLY by public FromString
            ''' </Summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim TempStruct As New HPStruct
                    ' Size is the record length, 116 characters for this layout, and PadRight
                    ' below extends str to that length.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes in unmanaged memory.
                    ' PtrToStructure then reads the whole layout from that buffer, so a shorter str
                    ' is first padded with spaces to a full record.
                    Dim ptrTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads only Size bytes from the buffer, so characters past the
                    ' record length in a longer str are ignored.
                    TempStruct = CType(Marshal.PtrToStructure(ptrTemp, Me.GetType), HPStruct)
                    ' The buffer is freed after the structure has been copied out, because the
                    ' returned HPStruct holds its own managed arrays.
                    Marshal.FreeHGlobal(ptrTemp)
                    FromString = TempStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

#Region "Borrowed from PROGRESS 4GL source code"
            ''' <summary>
            ''' Builds the record string one character per byte with Chr, so 116 bytes give a
            ''' 116-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The record length comes from sHPInt. A Nothing array therefore gives a blank
                    ' string of that length, 116 spaces for the HP layout.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), size)
                    End If

                    Dim builder As New StringBuilder()

                    ' Bytes are appended in array order, so string positions line up with the
                    ' column offsets of the layout.
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next b
                    ByteArrayToString = builder.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function   ' ByteArrayToString

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 116-character record becomes
            ''' 232 bytes. That is not the one-byte-per-column image that AsString marshals.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function   ' StringToByteArray
#End Region

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Defines the QDBI record image, where the field order and the SizeConst widths set
            ''' the columns. The widths add up to 151 characters, and Desc starts at offset 31
            ''' (3+4+2+6+8+8).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Acctclass() As Char
            ''' <summary>
            ''' Amount gets 16 characters here, against 8 in HPStruct, for the same 13 digits and 2
            ''' decimals.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            '''<Summary>
            ''' Convert internal masterfile structure to String
            ''' NOTE: This function should be called ONLY by public AsString
            ''' </Summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' As in HPStruct, one size drives the buffer, the byte array and the copy, so
                    ' the returned string matches this layout's full length.
                    Dim StrByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrResult As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptrResult, True)
                        ' Marshal.Copy means to copy unmanaged memory to managed memory.
                        Marshal.Copy(ptrResult, StrByteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptrResult)
                    End Try
                    ' The bytes are turned into one character each, in column order, just as in
                    ' the HP layout.
                    AsString = ByteArrayToString(StrByteArray)
                Catch e As Exception
                    ' This exception is caught again by the QDBI branch of the public AsString,
                    ' which shows a second message and wraps it again.
                    MsgBox("Error in Internal AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "BDEVOL" & " and structure>" & "D_BUDGET_ACTION" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

    End Structure

End Class
