' Converts a PAYROLL record between its field values and a fixed-width character string in one of
' two layouts, chosen by a format name. "QDBI" selects the QDBIStruct layout, and any other name
' selects the HPStruct layout. When writing, AsString encodes each record field through the
' QSSHPNET helpers into the chosen layout field (sQDBIInt or sHPInt), then flattens that structure
' to a string by marshalling. When reading, FromString unmarshals the string into the same field
' and decodes each slot into a new record. The layout fields serve as scratch space, so each
' conversion overwrites what the previous one left, and every failure shows a message box before
' being rethrown as an ApplicationException.
Partial Public Class GLDSYS
#Region "Masterfile structure definitions"

    Partial Public Structure PAYROLL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width image of the record for every format other than QDBI. Fields are marshalled
        ''' in declaration order, and their sizeconst widths add up to 120 characters, so reordering
        ''' or resizing one field shifts every later field in the string.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char
            ''' <summary>
            ''' DatePaid, ActualDatePaid, AuditDate and AuditTime hold the output of the QSSHPNET
            ''' COMP helpers, not padded text, so their widths must match what those helpers
            ''' produce.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend Desc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass() As Char
            ''' <summary>
            ''' Amount holds VarToCOMP3 output for the arguments 13 and 2, which COMP3ToVar reads
            ''' back with the same arguments.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend LiabFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RecType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend PostingCtl() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend ActualDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Flattens the structure into a string with one character per marshalled byte. The
            ''' structure is copied to unmanaged memory, the bytes are copied back into a managed
            ''' array, and ByteArrayToString turns each byte into a character.
            ''' </summary>
            Friend Function AsString() As String
                Dim _functionReturnValue As String = ""
                Try
                    ' SizeOf gives the marshalled size, the sum of the sizeconst widths, and that
                    ' size decides both the native buffer and the byte array.
                    Dim StructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim TemporaryArray(StructSize - 1) As Byte
                    ' The native buffer is freed in the Finally block, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim TemporaryPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructSize)
                    Try
                        ' Under the default ANSI character set of a structure, each Char of a
                        ' ByValArray field becomes one byte. That keeps the byte count equal to
                        ' StructSize and the string length equal to the layout width.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, TemporaryPointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(TemporaryPointer, TemporaryArray, 0, StructSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(TemporaryPointer)
                    End Try
                    ' The result has exactly StructSize characters, 120 for this layout, in field
                    ' order.
                    _functionReturnValue = ByteArrayToString(TemporaryArray)
                Catch excpt As Exception
                    ' The dialog appears before the exception is rethrown, so a failure waits on
                    ' the user even when a caller catches the ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
                Return _functionReturnValue
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a string. Me only supplies the size and runtime type and
            ''' is not changed, so the caller must use the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As LorroZo.Databases.GLDSYS.PAYROLL.HPStruct
                Dim _functionReturnValue As GLDSYS.PAYROLL.HPStruct
                Try
                    Dim StructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Example: "ABC" is padded to 120 characters and written as one ANSI byte per
                    ' character, so RefDist receives "AB" and No receives "C" followed by five
                    ' spaces. A Nothing input skips the padding and passes Nothing to
                    ' StringToHGlobalAnsi, which gives a zero pointer.
                    Dim tempPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, Nothing, str.PadRight(StructSize)))
                    ' PtrToStructure reads exactly StructSize bytes, so characters past that
                    ' length are ignored.
                    Dim tempObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(tempPtr, Me.GetType())
                    ' When PtrToStructure yields Nothing, as it does for a zero pointer, the
                    ' result is a new structure whose arrays are all Nothing.
                    Dim returnObject As LorroZo.Databases.GLDSYS.PAYROLL.HPStruct = If(tempObject Is Nothing, New LorroZo.Databases.GLDSYS.PAYROLL.HPStruct, DirectCast(tempObject, LorroZo.Databases.GLDSYS.PAYROLL.HPStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(tempPtr)
                    _functionReturnValue = returnObject
                Catch excpt As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
                Return _functionReturnValue
            End Function

            ''' <summary>
            ''' Appends Chr of each byte, so the string is as long as the array. Bytes above 127 map
            ''' through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim _functionReturnValue As String = ""
                Try
                    ' The size is taken from sHPInt so that a null array still yields a full-width
                    ' string of 120 spaces.
                    Dim sSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        _functionReturnValue = New String(Chr(32), sSize)
                        Return _functionReturnValue
                    End If

                    Dim s As New System.Text.StringBuilder
                    For Each by As Byte In byteArray
                        s.Append(Chr(by))
                    Next by
                    _functionReturnValue = s.ToString
                Catch excpt As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
                Return _functionReturnValue
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character (UTF-16 little-endian), so this is
            ''' not the inverse of ByteArrayToString, which maps one byte to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch excpt As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout, 159 characters wide in declaration order. It has no DiNo slot and
            ''' differs in width from HPStruct in most fields: RefDist 3, YrNo 4, Acctclass 50,
            ''' Amount 16, and 8 for each date, AuditId and AuditTime.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend RefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend YrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend Desc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> Friend Amount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend LiabFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RecType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend PostingCtl() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend ActualDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char

        End Structure

        ''' <summary>
        ''' Encodes this record into the layout named by DataFormatString and returns the flattened
        ''' string. A text field that is Nothing is encoded from spaces of the slot width, so a
        ''' blank record does not fail on PadRight.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make the match lenient: " qdbi " becomes "QDBI". An empty
            ' or Nothing name never equals "QDBI" and falls to the HPStruct branch.
            Dim format As String = Trim(UCase(DataFormatString))
            If format = "QDBI" Then
                Try
                    With sQDBIInt
                        If RefDist IsNot Nothing Then
                            ' RefDist is two characters in HPStruct but three in QDBI. The value
                            ' is padded to 3 and passed to InflateString with "0", and FromString
                            ' reverses this with DeflateString to width 2.
                            .RefDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            .RefDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        If No IsNot Nothing Then
                            ' PadRight only lengthens, so a value already longer than the width
                            ' reaches VBStrToHPStr unchanged, with the width passed alongside.
                            .No = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If YrNo IsNot Nothing Then
                            ' The year uses its own QDBI helper with the four-character pattern
                            ' "XXXX". FromString pairs it with QDBIYearToVBStr and "XX".
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If

                        ' Date fields are handed to the helper without a null check, unlike the
                        ' text fields. Amount and AuditTime are treated the same way.
                        .DatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DatePaid)

                        If Desc IsNot Nothing Then
                            .Desc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If Acctclass IsNot Nothing Then
                            ' Acctclass is 50 wide here but 40 in the other layout. For example,
                            ' "A100" is padded with 46 spaces here and 36 there.
                            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        ' The 13 and 2 here, and the 2 passed to QDBISignedNumToVar in FromString,
                        ' must change together so that a written amount reads back the same.
                        .Amount = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)

                        If LiabFlag IsNot Nothing Then
                            .LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2)
                        Else
                            .LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If RecType IsNot Nothing Then
                            .RecType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
                        Else
                            .RecType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If PostingCtl IsNot Nothing Then
                            .PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        .ActualDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(ActualDatePaid)

                        .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                        If AuditId IsNot Nothing Then
                            ' AuditId is 8 wide in QDBI and 4 in the other layout.
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' AuditTime is written as an unsigned number with arguments 8 and 0, and
                        ' read back by HPUnsignedNumToVar with 0.
                        .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' Returns the flattened QDBIStruct. sQDBIInt keeps the encoded values
                        ' after the call, so the next conversion overwrites them.
                        Return sQDBIInt.AsString
                    End With
                Catch excpt As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format name other than QDBI uses this 120-character layout, including an
                    ' empty or Nothing name.
                    With sHPInt
                        If RefDist IsNot Nothing Then
                            .RefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If No IsNot Nothing Then
                            .No = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        ' DiNo has a slot only in this layout, so only this branch writes it.
                        If DiNo IsNot Nothing Then
                            .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If YrNo IsNot Nothing Then
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' The COMP helpers replace the unsigned-number helpers of the QDBI branch,
                        ' so the same date produces different bytes in each layout.
                        .DatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(DatePaid)

                        If Desc IsNot Nothing Then
                            .Desc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        If Acctclass IsNot Nothing Then
                            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If

                        ' VarToCOMP3 takes the same 13 and 2 that COMP3ToVar receives in
                        ' FromString, and both calls must stay in step.
                        .Amount = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3(Amount, 13, 2)

                        If LiabFlag IsNot Nothing Then
                            .LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2)
                        Else
                            .LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If RecType IsNot Nothing Then
                            .RecType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
                        Else
                            .RecType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If PostingCtl IsNot Nothing Then
                            .PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        .ActualDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(ActualDatePaid)

                        .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)

                        If AuditId IsNot Nothing Then
                            ' Here AuditId is padded to 4, half its QDBI width.
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' AuditTime goes through VarToCOMP with 8 and 0, and COMPToVar reads it
                        ' back with 0.
                        .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                        ' Returns a 120-character string built by HPStruct.AsString from the
                        ' values just stored in sHPInt.
                        Return sHPInt.AsString
                    End With
                Catch excpt As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Decodes a string in the named layout into a new PAYROLL record. The returned record, not
        ''' Me, carries the decoded values, while sQDBIInt or sHPInt is left holding the
        ''' unmarshalled layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GLDSYS.PAYROLL
            Try
                'Create a blank record to build out of the byte array string.
                Dim tempStru As New GLDSYS.PAYROLL(Nothing)

                ' The same trim and upper-case rule as AsString, so a given format name chooses
                ' the same layout for writing and reading.
                Dim format As String = Trim(UCase(DataFormatString))
                If format = "QDBI" Then
                    ' The unmarshalled layout is stored back into sQDBIInt before its slots are
                    ' read below.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI RefDist is deflated back to two characters with
                    ' "0", undoing InflateString in AsString.
                    tempStru.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0")
                    tempStru.No = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.No))
                    tempStru.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0")
                    ' The four-character QDBI year is turned back into text with the "XX" pattern,
                    ' pairing with "XXXX" on the write side.
                    tempStru.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                    tempStru.DatePaid = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
                    tempStru.Desc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.Desc))
                    tempStru.Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.Acctclass))
                    ' The amount is decoded with the same 2 used on the write side, with no total
                    ' digit count passed.
                    tempStru.Amount = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount, 2)
                    tempStru.LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.LiabFlag))
                    tempStru.RecType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.RecType))
                    tempStru.PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.PostingCtl))
                    tempStru.ActualDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.ActualDatePaid)
                    tempStru.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    tempStru.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sQDBIInt.AuditId))
                    ' AuditTime is read as an unsigned number with 0 as its second argument,
                    ' matching the 0 used when writing.
                    tempStru.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                Else
                    ' HPStruct.FromString returns a new value and leaves sHPInt unchanged, so the
                    ' result must be assigned back before the slots are read.
                    sHPInt = sHPInt.FromString(str)
                    tempStru.RefDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.RefDist))
                    tempStru.No = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.No))
                    tempStru.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.DiNo))
                    tempStru.YrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.YrNo))
                    ' COMPToVBDate undoes VBDateToCOMP, and ActualDatePaid and AuditDate below use
                    ' the same pairing.
                    tempStru.DatePaid = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
                    tempStru.Desc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.Desc))
                    tempStru.Acctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.Acctclass))
                    ' COMP3ToVar gets the same 13 and 2 as VarToCOMP3 in AsString.
                    tempStru.Amount = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Amount, 13, 2)
                    tempStru.LiabFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.LiabFlag))
                    tempStru.RecType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.RecType))
                    tempStru.PostingCtl = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.PostingCtl))
                    tempStru.ActualDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.ActualDatePaid)
                    tempStru.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                    tempStru.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr((sHPInt.AuditId))
                    ' COMPToVar with 0 mirrors VarToCOMP with 8 and 0 in AsString.
                    tempStru.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End If

                'Return the converted GLDSYS.PAYROLL record.
                Return tempStru
            Catch excpt As Exception
                ' As in every handler here, a message box is shown and then an
                ' ApplicationException carrying the original message and stack trace is thrown.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PAYROLL.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point for encoding. It delegates to AsString on this record with the
        ''' same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for decoding. It returns the new record from FromString typed as
        ''' IMasterfileRetriever, which boxes the structure.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
