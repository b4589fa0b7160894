' Parses a fixed-width conversion-detail record in one of two text layouts, HP or QDBI, into a
' D_CONVERSION_DET and exposes that through IMasterfileRetriever. The public FromString picks the
' layout from the format string. It lets the matching private layout structure read the raw text
' through unmanaged memory, then decodes each raw character array into a public field with the
' QSSHPNET helpers. The layouts' AsString methods go the other way, copying the marshaled bytes
' back into a string with one character per byte. The last parsed layout is kept in sHPInt or
' sQDBIInt.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

    Partial Public Structure D_CONVERSION_DET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Mirrors the HP record position by position. Every field is a fixed-length Char array
        ''' marshaled at one byte per character, and declaration order is record order, so the
        ''' summed widths give the record length. Reordering or resizing a field shifts every field
        ''' after it.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' DcdDiNo, DcdYrNo and DcdCnvId are followed by DcdDistNo, DcdYearNo and DcdConvId
            ''' with the same widths. The public FromString copies all six, while the QDBI layout
            ''' carries only the first three.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend DcdCnvId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdDistNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdYearNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend DcdConvId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DcdAction() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DcdAmtRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdRfuFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend DcdToAcctclass_6() As Char
            ''' <summary>
            ''' Each percentage occupies four raw characters that FromString decodes with COMP3ToVar
            ''' rather than reading them as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdToPercent_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_6() As Char
            ''' <summary>
            ''' The three audit fields are four raw characters each. The ID is read as text, the
            ''' date and time as COMP values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdAuditTime() As Char

            ''' <summary>
            ''' Returns record text for the current field values. The structure is marshaled into
            ''' unmanaged memory and each byte read back becomes one character, so the string is
            ''' exactly as long as Marshal.SizeOf reports.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    'Get the total length of this structure
                    Dim iStructLength As Integer = Marshal.SizeOf(Me)

                    ' Sized from the same Marshal.SizeOf as the allocation, so Marshal.Copy fills
                    ' it exactly with no bytes left over.
                    Dim buf(0 To Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructLength)

                    Try
                        ' Writes each Char array into the unmanaged block at its declared width,
                        ' in declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buf, 0, iStructLength)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when marshaling
                        ' or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(buf)

                Catch ex As System.Exception
                    ' The error is shown to the user and then rethrown as an ApplicationException
                    ' carrying the message and stack-trace text. The original exception is not
                    ' attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new layout and leaves this one unchanged. PtrToStructure reads the full
            ''' layout length from the ANSI copy of str. A shorter input is therefore first padded
            ''' with spaces to that length: 352 characters for HP, 451 for QDBI.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    ' This is the HP layout length, the width the input string is padded to before
                    ' it is read.
                    Dim iStructLength As Integer = Marshal.SizeOf(Me)

                    ' Padding only lengthens. A string at or beyond the layout length passes
                    ' through unchanged, and any characters past that length are never read by
                    ' PtrToStructure. Nothing is passed on as is, without padding.
                    Dim ptrNew As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructLength)))
                    ' PtrToStructure builds a fresh boxed HPStruct from the unmanaged bytes, and
                    ' CType unboxes it into a new value, so Me is not touched.
                    Dim StructNew As HPStruct = CType(Marshal.PtrToStructure(ptrNew, Me.GetType()), HPStruct)
                    ' Releases the unmanaged copy made by StringToHGlobalAnsi once the structure
                    ' has been read from it.
                    Marshal.FreeHGlobal(ptrNew)

                    Return StructNew

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the output length equals the input
            ''' length; for example, bytes 65 and 66 give "AB". Chr maps bytes above 127 through the
            ''' current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try
                    ' The length used for a missing buffer comes from sHPInt's layout, not from
                    ' whichever structure produced the bytes.
                    Dim iStructLength As Integer = Marshal.SizeOf(sHPInt)

                    ' A missing buffer yields a string of spaces of that length rather than
                    ' Nothing or an empty string.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iStructLength)
                    End If

                    ' Get string from bytearray
                    Dim sOut As String = ""
                    ' Builds the result by repeated concatenation, appending one character per
                    ' byte in array order.
                    For Each byteChar As Byte In byteArray
                        sOut += Chr(byteChar).ToString()
                    Next

                    Return sOut

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives two bytes per character in little-endian
            ''' order; for example, "AB" becomes 65, 0, 66, 0. This is not the
            ''' one-byte-per-character form that AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout with wider fields than HP: three characters for the district, four for
            ''' the year, fifty per account class, and eight per percentage and per audit field. It
            ''' has no DcdDistNo, DcdYearNo or DcdConvId.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DcdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DcdYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend DcdCnvId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DcdAction() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DcdAmtRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdRfuFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend DcdToAcctclass_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdToPercent_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DcdToRfuFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DcdAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString but is sized by this
            ''' layout, so the returned string is as long as the QDBI record.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    'Get the total length of this structure
                    Dim iStructLength As Integer = Marshal.SizeOf(Me)

                    Dim buf(0 To Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructLength)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buf, 0, iStructLength)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(buf)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Returns a new D_CONVERSION_DET decoded from str. The format string is upper-cased and
        ''' trimmed first, so " qdbi " selects QDBI. Every other value, including an empty or
        ''' Nothing format string, decodes as HP.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_CONVERSION_DET

            Try
                ' A starts from the one-argument constructor. Any field a branch does not assign
                ' keeps whatever that constructor gives it.
                Dim A As New D_CONVERSION_DET(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout parsed from str is stored in sQDBIInt before its fields are
                        ' decoded, so sQDBIInt keeps the last QDBI record read.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The district goes through DeflateString with 2, "0" and True, and the
                        ' year through QDBIYearToVBStr with "XX". The HP branch reads both as
                        ' plain text with HPStrToVBStr.
                        A.DcdDiNo = QSSHPNET.DeflateString(sQDBIInt.DcdDiNo, 2, "0", True)
                        A.DcdYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.DcdYrNo, "XX")
                        A.DcdCnvId = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdCnvId)
                        A.DcdAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdAcctclass)
                        A.DcdAction = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdAction)
                        A.DcdAmtRule = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdAmtRule)
                        A.DcdRfuFlag2 = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdRfuFlag2)
                        ' Writes indexes 0 to 5 of DcdToAcctclass, DcdToPercent and DcdToRfuFlag,
                        ' so those arrays on A must already hold at least six elements or the
                        ' assignment throws.
                        A.DcdToAcctclass(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_1)
                        A.DcdToAcctclass(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_2)
                        A.DcdToAcctclass(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_3)
                        A.DcdToAcctclass(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_4)
                        A.DcdToAcctclass(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_5)
                        A.DcdToAcctclass(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToAcctclass_6)
                        ' QDBI percentages are eight-character signed numbers decoded with 4 as
                        ' the second argument, then converted to Double.
                        A.DcdToPercent(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_1, 4))
                        A.DcdToPercent(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_2, 4))
                        A.DcdToPercent(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_3, 4))
                        A.DcdToPercent(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_4, 4))
                        A.DcdToPercent(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_5, 4))
                        A.DcdToPercent(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcdToPercent_6, 4))
                        A.DcdToRfuFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_1)
                        A.DcdToRfuFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_2)
                        A.DcdToRfuFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_3)
                        A.DcdToRfuFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_4)
                        A.DcdToRfuFlag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_5)
                        A.DcdToRfuFlag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdToRfuFlag_6)
                        A.DcdAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DcdAuditId)
                        ' The QDBI audit date and time use the unsigned-number helpers, whereas
                        ' the HP branch uses the COMP helpers. CInt turns the time into an
                        ' Integer.
                        A.DcdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DcdAuditDate)
                        A.DcdAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DcdAuditTime, 0))
                    ' The HP branch also fills DcdDistNo, DcdYearNo and DcdConvId, which the QDBI
                    ' branch leaves as the constructor set them.
                    Case Else
                        ' As with sQDBIInt above, sHPInt keeps the last HP layout parsed after
                        ' this call.
                        sHPInt = sHPInt.FromString(str)

                        A.DcdDiNo = QSSHPNET.HPStrToVBStr(sHPInt.DcdDiNo)
                        A.DcdYrNo = QSSHPNET.HPStrToVBStr(sHPInt.DcdYrNo)
                        A.DcdCnvId = QSSHPNET.HPStrToVBStr(sHPInt.DcdCnvId)
                        A.DcdDistNo = QSSHPNET.HPStrToVBStr(sHPInt.DcdDistNo)
                        A.DcdYearNo = QSSHPNET.HPStrToVBStr(sHPInt.DcdYearNo)
                        A.DcdConvId = QSSHPNET.HPStrToVBStr(sHPInt.DcdConvId)
                        A.DcdAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.DcdAcctclass)
                        A.DcdAction = QSSHPNET.HPStrToVBStr(sHPInt.DcdAction)
                        A.DcdAmtRule = QSSHPNET.HPStrToVBStr(sHPInt.DcdAmtRule)
                        A.DcdRfuFlag2 = QSSHPNET.HPStrToVBStr(sHPInt.DcdRfuFlag2)
                        A.DcdToAcctclass(0) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_1)
                        A.DcdToAcctclass(1) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_2)
                        A.DcdToAcctclass(2) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_3)
                        A.DcdToAcctclass(3) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_4)
                        A.DcdToAcctclass(4) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_5)
                        A.DcdToAcctclass(5) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToAcctclass_6)
                        ' HP percentages are four-character fields decoded by COMP3ToVar with
                        ' arguments 3 and 4, not parsed as text.
                        A.DcdToPercent(0) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_1, 3, 4)
                        A.DcdToPercent(1) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_2, 3, 4)
                        A.DcdToPercent(2) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_3, 3, 4)
                        A.DcdToPercent(3) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_4, 3, 4)
                        A.DcdToPercent(4) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_5, 3, 4)
                        A.DcdToPercent(5) = QSSHPNET.COMP3ToVar(sHPInt.DcdToPercent_6, 3, 4)
                        A.DcdToRfuFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_1)
                        A.DcdToRfuFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_2)
                        A.DcdToRfuFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_3)
                        A.DcdToRfuFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_4)
                        A.DcdToRfuFlag(4) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_5)
                        A.DcdToRfuFlag(5) = QSSHPNET.HPStrToVBStr(sHPInt.DcdToRfuFlag_6)
                        A.DcdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DcdAuditId)
                        ' Both audit fields are four-character COMP values. If the decoded time
                        ' lies outside the Integer range, CInt throws and control lands in the
                        ' Catch below.
                        A.DcdAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DcdAuditDate)
                        A.DcdAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.DcdAuditTime, 0))
                End Select

                Return A

            Catch ex As System.Exception
                ' A failure inside a layout's FromString has already shown one message box and
                ' been wrapped once. The user then sees a second box, and this message nests the
                ' first one's text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored. The text comes from this instance through AsString with the
        ''' same format string.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly decoded value, boxed as IMasterfileRetriever, that the public
        ''' FromString produces from str.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
