' Converts PERPAY job-function records between the JOB_FUNCTION fields and fixed-width text in two
' layouts. QDBI is chosen only when the format name is "QDBI" after trimming and upper-casing, and
' an HP layout is used for every other name. Writing goes from the public AsString, which pads and
' converts each field into a shared staging record, to that record's own AsString, which marshals
' it to unmanaged memory and reads the bytes back as one character per byte. Reading reverses
' this: the staging record's FromString copies the text out as ANSI bytes and marshals a record
' back, and the public FromString converts each field into a new JOB_FUNCTION. The staging records
' are shared fields, so each conversion overwrites whatever the previous one left there.
' M_AUDIT_LOG holds audit arrays and reports the byte width of its own layouts through GetSize.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure JOB_FUNCTION
        Implements IMasterfileRetriever


        ''' <summary>
        ''' HP layout: seven character arrays placed back to back at one byte per character. Fields
        ''' start at offsets 0, 2, 8, 38, 46, 54 and 62, and the record ends at byte 70, the width
        ''' GetSize reports for any non-QDBI format.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct

            ''' <summary>
            ''' The district is 2 characters wide here, one fewer than in QDBIStruct, and the public
            ''' AsString pads JbfDist to exactly this width before storing it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend JbfDist() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend JbfFunction() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend JbfName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfNameAbbr() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditTime() As Char

            ''' <summary>
            ''' Turns the record into text by marshalling it into an unmanaged block of exactly
            ''' SizeOf bytes and copying those bytes out. The block is freed in the Finally even
            ''' when marshalling or copying fails.
            ''' </summary>
            Friend Function AsString() As String
                Dim retVal As String
                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(Me)
                    Dim arrBytes() As Byte
                    ' ReDim takes the upper bound, so SizeOf minus one gives exactly SizeOf
                    ' elements, for example indices 0 to 69 for the 70-byte record.
                    ReDim arrBytes(Marshal.SizeOf(Me) - 1)
                    Dim pObj As IntPtr
                    pObj = Marshal.AllocHGlobal(intSize)
                    Try
                        Marshal.StructureToPtr(Me, pObj, True)
                        Marshal.Copy(pObj, arrBytes, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(pObj)
                    End Try
                    ' Each byte becomes one character, so the returned string is as long as the
                    ' record, 70 characters for this layout.
                    retVal = ByteArrayToString(arrBytes)
                Catch ex As Exception
                    ' The failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The same pattern appears in the other catch blocks of this file.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' Me is used only for its marshalled size and type, and the parsed record is returned
            ''' as a new value. The caller must assign the result, as the public FromString does,
            ''' for the parsed fields to be seen.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim retVal As HPStruct
                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(Me)
                    Dim iNow As IntPtr
                    ' The ANSI copy gives one byte per character. PtrToStructure then reads a full
                    ' record width from it, so a shorter str is first padded with spaces to 70
                    ' characters.
                    iNow = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim pStr As Object
                    ' PtrToStructure reads SizeOf bytes from the ANSI copy and returns a boxed
                    ' record, and the next line unboxes it.
                    pStr = Marshal.PtrToStructure(iNow, Me.GetType)
                    Dim ss As HPStruct
                    ' A Nothing result is replaced by a default record, so the caller always
                    ' receives a value.
                    ss = If(Not pStr Is Nothing, CType(pStr, HPStruct), New HPStruct)
                    ' The unmanaged copy is released only after PtrToStructure has finished
                    ' reading from it.
                    Marshal.FreeHGlobal(iNow)
                    retVal = ss

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' The result has one character per byte, each produced by Chr, which maps bytes above
            ''' 127 through the system ANSI code page. A Nothing array yields a string of spaces as
            ''' wide as the shared sHPInt record, so the output length still matches the layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim retVal As String

                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' CType of Space(1) to Char gives the single space character that New
                        ' String repeats intSize times.
                        retVal = New String(CType(Space(1), Char), intSize)
                        Exit Try
                    End If

                    Dim lastString As String = ""
                    For Each b As Byte In byteArray
                        ' Appending one character per byte keeps the result's length equal to the
                        ' byte count.
                        lastString &= Chr(b).ToString
                    Next
                    retVal = lastString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16, so each character becomes two bytes, for example "AB"
            ''' gives 4 bytes, which is twice the one-byte-per-character width used by the
            ''' marshalled records.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim retVal() As Byte
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    retVal = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout: the same fields as HPStruct, but with a 3-character district. Fields start
        ''' at offsets 0, 3, 9, 39, 47, 55 and 63, and the record ends at byte 71.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct

            ''' <summary>
            ''' Three characters wide. On write, the public AsString passes the district through
            ''' QSSHPNET.InflateString with width 3, and on read, FromString deflates it back to 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend JbfDist() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend JbfFunction() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend JbfName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfNameAbbr() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JbfAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy round trip as HPStruct.AsString, here over 71 bytes.
            ''' </summary>
            Friend Function AsString() As String
                Dim retVal As String
                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(Me)
                    Dim arrBytes() As Byte
                    ' Gives 71 elements, indices 0 to 70, one for each marshalled byte.
                    ReDim arrBytes(Marshal.SizeOf(Me) - 1)
                    Dim pObj As IntPtr
                    pObj = Marshal.AllocHGlobal(intSize)
                    Try
                        Marshal.StructureToPtr(Me, pObj, True)
                        Marshal.Copy(pObj, arrBytes, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(pObj)
                    End Try
                    retVal = ByteArrayToString(arrBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me untouched, so the caller must store the
            ''' result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retVal As QDBIStruct
                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(Me)
                    Dim iNow As IntPtr
                    ' PtrToStructure reads the full record width from this copy, so a shorter str
                    ' is padded with spaces to 71 characters.
                    iNow = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim pStr As Object
                    pStr = Marshal.PtrToStructure(iNow, Me.GetType)
                    Dim ss As QDBIStruct
                    ' If PtrToStructure returns Nothing, a default QDBIStruct is used instead.
                    ss = If(Not pStr Is Nothing, CType(pStr, QDBIStruct), New QDBIStruct)
                    Marshal.FreeHGlobal(iNow)
                    retVal = ss

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' A Nothing array yields spaces as wide as the shared sQDBIInt record, 71 characters;
            ''' otherwise each byte maps to one character through Chr.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim retVal As String

                Try
                    Dim intSize As Integer
                    intSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        retVal = New String(CType(Space(1), Char), intSize)
                        Exit Try
                    End If

                    Dim lastString As String = ""
                    For Each b As Byte In byteArray
                        lastString &= Chr(b).ToString
                    Next
                    retVal = lastString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim retVal() As Byte
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    retVal = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function

        End Structure



        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so lower-case
        ''' or padded names also select the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retVal As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measures the shared QDBI staging record, 71 bytes, which is one more than
                    ' the HP width because of the wider district.
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other name, including an empty one, gets the 70-byte HP width.
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return retVal
        End Function


        ''' <summary>
        ''' Copies this value's fields into the shared staging record for the chosen layout and then
        ''' lets that record serialise itself. A Nothing string becomes spaces of the field width,
        ''' and a non-Nothing string is padded right to that width before QSSHPNET converts it. All
        ''' seven fields of the staging record are assigned in both branches, so nothing carries
        ''' over from an earlier call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim retVal As String
            ' Only "QDBI" after trimming and upper-casing reaches the first Case; every other
            ' value, such as "hp" or "", falls to Case Else and the HP layout.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"
                    Try
                        With sQDBIInt
                            If JbfDist IsNot Nothing Then
                                ' The district is padded to 3 and then inflated by
                                ' QSSHPNET.InflateString to width 3 with fill "0"; FromString
                                ' reverses this with DeflateString to width 2.
                                .JbfDist = CType(QSSHPNET.InflateString(JbfDist.PadRight(3), 3, "0", False), Char())
                            Else
                                .JbfDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If JbfFunction IsNot Nothing Then
                                .JbfFunction = CType(QSSHPNET.VBStrToHPStr(JbfFunction.PadRight(6), 6), Char())
                            Else
                                .JbfFunction = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If JbfName IsNot Nothing Then
                                .JbfName = CType(QSSHPNET.VBStrToHPStr(JbfName.PadRight(30), 30), Char())
                            Else
                                .JbfName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If JbfNameAbbr IsNot Nothing Then
                                .JbfNameAbbr = CType(QSSHPNET.VBStrToHPStr(JbfNameAbbr.PadRight(8), 8), Char())
                            Else
                                .JbfNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If JbfAuditId IsNot Nothing Then
                                .JbfAuditId = CType(QSSHPNET.VBStrToHPStr(JbfAuditId.PadRight(8), 8), Char())
                            Else
                                .JbfAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Audit date and time have no Nothing check and go straight to the
                            ' QSSHPNET numeric conversions. The time is written with width 8 and a
                            ' second argument of 0.
                            .JbfAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(JbfAuditDate), Char())
                            .JbfAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(JbfAuditTime, 8, 0), Char())
                        End With
                        ' The nested AsString marshals the staging record just filled, so the
                        ' string reflects exactly the values assigned above.
                        retVal = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' HP layout: the district is padded to 2 and converted with VBStrToHPStr, with no
                ' inflate step.
                Case Else
                    Try
                        With sHPInt
                            If JbfDist IsNot Nothing Then
                                .JbfDist = CType(QSSHPNET.VBStrToHPStr(JbfDist.PadRight(2), 2), Char())
                            Else
                                .JbfDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If JbfFunction IsNot Nothing Then
                                .JbfFunction = CType(QSSHPNET.VBStrToHPStr(JbfFunction.PadRight(6), 6), Char())
                            Else
                                .JbfFunction = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If JbfName IsNot Nothing Then
                                .JbfName = CType(QSSHPNET.VBStrToHPStr(JbfName.PadRight(30), 30), Char())
                            Else
                                .JbfName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If JbfNameAbbr IsNot Nothing Then
                                .JbfNameAbbr = CType(QSSHPNET.VBStrToHPStr(JbfNameAbbr.PadRight(8), 8), Char())
                            Else
                                .JbfNameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If JbfAuditId IsNot Nothing Then
                                .JbfAuditId = CType(QSSHPNET.VBStrToHPStr(JbfAuditId.PadRight(8), 8), Char())
                            Else
                                .JbfAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .JbfAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(JbfAuditDate), Char())
                            .JbfAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(JbfAuditTime, 8, 0), Char())
                        End With
                        ' Serialises the HP staging record, giving a 70-character string.
                        retVal = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return retVal
        End Function

        ''' <summary>
        ''' Parses str into a new JOB_FUNCTION and leaves this instance's own fields unchanged. Only
        ''' the shared staging record for the chosen layout is replaced. Any exception from the
        ''' nested parsers is caught below and wrapped again, so callers can receive an
        ''' ApplicationException whose message embeds an earlier one.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As JOB_FUNCTION
            Dim retVal As JOB_FUNCTION
            Try
                ' Starts from default values, and only the seven record fields are assigned below.
                Dim retStruct As New JOB_FUNCTION

                ' The name is trimmed before upper-casing here, the reverse order from AsString,
                ' which yields the same text for the "QDBI" comparison.
                Select Case UCase(Trim(DataFormatString))

                    Case "QDBI"
                        ' The nested FromString returns a new record. Assigning it back to the
                        ' shared field is what lets the With block read the parsed values.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' The 3-character QDBI district is deflated to 2 with fill "0", so
                            ' callers see the same 2-character district as in the HP layout.
                            retStruct.JbfDist = QSSHPNET.DeflateString(New String(.JbfDist), 2, "0", True)
                            retStruct.JbfFunction = QSSHPNET.HPStrToVBStr(New String(.JbfFunction))
                            retStruct.JbfName = QSSHPNET.HPStrToVBStr(New String(.JbfName))
                            retStruct.JbfNameAbbr = QSSHPNET.HPStrToVBStr(New String(.JbfNameAbbr))
                            retStruct.JbfAuditId = QSSHPNET.HPStrToVBStr(New String(.JbfAuditId))
                            retStruct.JbfAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.JbfAuditDate))
                            ' The audit time comes back as a variant number and is narrowed to
                            ' Integer with CInt.
                            retStruct.JbfAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.JbfAuditTime), False))
                        End With

                    Case Else

                        ' The HP record is parsed into the shared sHPInt, and its seven fields are
                        ' converted below without any deflate step.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            retStruct.JbfDist = QSSHPNET.HPStrToVBStr(New String(.JbfDist))
                            retStruct.JbfFunction = QSSHPNET.HPStrToVBStr(New String(.JbfFunction))
                            retStruct.JbfName = QSSHPNET.HPStrToVBStr(New String(.JbfName))
                            retStruct.JbfNameAbbr = QSSHPNET.HPStrToVBStr(New String(.JbfNameAbbr))
                            retStruct.JbfAuditId = QSSHPNET.HPStrToVBStr(New String(.JbfAuditId))
                            retStruct.JbfAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.JbfAuditDate))
                            retStruct.JbfAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.JbfAuditTime), False))
                        End With
                End Select
                retVal = retStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>JOB_FUNCTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' obj is not used; the text always comes from this instance's own fields through AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned value is a new JOB_FUNCTION boxed as IMasterfileRetriever; this instance is
        ''' not modified.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

    Partial Public Structure M_AUDIT_LOG
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the String constructor below runs, because
        ''' structure fields start at their defaults.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MlogDiNo As String
        Public MlogSsn0 As Integer
        Public MlogSsn As Integer
        Public MlogAuditKeySeq As String
        ''' <summary>
        ''' The three audit arrays are parallel; the constructor sizes each with upper bound 29,
        ''' which gives 30 entries numbered 0 to 29.
        ''' </summary>
        <ArraySize(29)>
        Public MlogAuditDate() As Date
        <ArraySize(29)>
        Public MlogAuditId() As String
        <ArraySize(29)>
        Public MlogAuditTime() As Integer

        ''' <summary>
        ''' Shared by every M_AUDIT_LOG value; GetSize measures these instances instead of creating
        ''' a record on each call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this constructor takes a string
        ''' that it never reads. It creates Tag and ExtraData and sizes the three audit arrays; a
        ''' value made without it leaves all five as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 29 allocates 30 elements, matching the ArraySize(29) bound declared on
            ' the field.
            ReDim MlogAuditDate(29)
            ReDim MlogAuditId(29)
            ReDim MlogAuditTime(29)
        End Sub


        ''' <summary>
        ''' Same rule as JOB_FUNCTION.GetSize: after trimming and upper-casing, only "QDBI"
        ''' selects the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retVal As Integer
            ' Only "QDBI" after trimming and upper-casing selects the QDBI staging record;
            ' Nothing, an empty name or any other name measures the HP one.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return retVal
        End Function
    End Structure


End Class
