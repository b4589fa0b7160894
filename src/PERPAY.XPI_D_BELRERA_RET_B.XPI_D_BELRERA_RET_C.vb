' Converts fixed-length text records into structures with typed fields and reports record lengths
' by format name. The public FromString hands the text to the nested HPStruct, whose FromString
' marshals it as ANSI bytes into fixed character arrays; each array is then decoded by QSSHPNET
' helpers into strings, dates, doubles or an integer on a fresh instance. HPStruct.AsString runs
' the other way, marshalling the arrays back into bytes and mapping each byte to one character.
' Parsing goes through the shared sHPInt, and GetSize measures the shared layout instances. A
' method that fails shows a message box and then throws an ApplicationException carrying the inner
' message and stack trace.
Partial Public Class PERPAY

    Partial Public Structure XPI_D_BELRERA_RET_B
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new instance through the one-argument constructor, so Tag and ExtraData start
        ''' set, and fills it from the decoded record; the current instance is not written. The
        ''' format name is trimmed and upper-cased first, so "qdbi " counts as QDBI, and every other
        ''' name, including an empty one, takes the HPStruct path.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_B
            Try
                Dim obj As New XPI_D_BELRERA_RET_B("")

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' This exception is raised inside the Try, so the Catch below also catches
                        ' it: the caller gets a message box and then a second ApplicationException
                        ' whose text wraps this one.
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                    Case Else
                        ' sHPInt is shared, so each call replaces the raw record held there; the
                        ' instance the call runs on supplies only the layout size and type, and
                        ' the parsed copy is assigned back.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt

                            ' Each raw array is read by name, so the order of these assignments
                            ' does not matter; only the order of fields in HPStruct fixes where
                            ' each value sits in the text.
                            obj.PilbDiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbDiNo)
                            obj.PilbYrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbYrNo)
                            obj.PilbIdNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbIdNo)
                            obj.PilbSsn0 = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbSsn0)
                            obj.PilbSsn = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbSsn)
                            obj.PilbWrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbWrNo)
                            obj.PilbSeqNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbSeqNo)
                            ' The start date, end date and audit date are each 4-character fields
                            ' decoded with COMPToVBDate.
                            obj.PilbDateStart = QSSNETBase.QSSHPNET.COMPToVBDate(.PilbDateStart)
                            obj.PilbDateEnd = QSSNETBase.QSSHPNET.COMPToVBDate(.PilbDateEnd)
                            obj.PilbJobClass = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbJobClass)
                            obj.PilbEarnType = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbEarnType)
                            ' All 4-character packed fields take the same argument pair 5, 2,
                            ' while the 6-character PilbRetAnnualBase below takes 9, 2; CDbl then
                            ' turns the returned value into the Double field.
                            obj.PilbUnits = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbUnits, 5, 2))
                            obj.PilbPayRate = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbPayRate, 5, 2))
                            obj.PilbEarnAmount = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbEarnAmount, 5, 2))
                            obj.PilbEarnTransCode = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbEarnTransCode)
                            obj.PilbRetPlanCode = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbRetPlanCode)
                            obj.PilbRetAnnualBase = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbRetAnnualBase, 9, 2))
                            obj.PilbRetEarnAmount = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbRetEarnAmount, 5, 2))
                            obj.PilbEarningMonths = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbEarningMonths)
                            obj.PilbPayBasis = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbPayBasis)
                            obj.PilbRetStatus = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbRetStatus)
                            obj.PilbRetSpecInd = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbRetSpecInd)
                            obj.PilbTypeCd = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbTypeCd)
                            obj.PilbSessionType = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbSessionType)
                            obj.PilbSubInd = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbSubInd)
                            obj.PilbMiscFlagRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbMiscFlagRfu)
                            obj.PilbFiller = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbFiller)
                            obj.PilbDSeqNo = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbDSeqNo)
                            obj.PilbPercent = CDbl(QSSNETBase.QSSHPNET.COMP3ToVar(.PilbPercent, 5, 2))
                            obj.PilbRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbRfu)
                            obj.PilbAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(.PilbAuditId)
                            obj.PilbAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(.PilbAuditDate)
                            ' COMPToVar is followed by CInt, so a decoded value outside Integer
                            ' range makes CInt throw, and that failure ends in the Catch below
                            ' like any other.
                            obj.PilbAuditTime = CInt(QSSNETBase.QSSHPNET.COMPToVar(.PilbAuditTime, 0))
                        End With
                End Select
                ' Reached only when nothing was thrown, since the Catch always rethrows, so a
                ' caller never receives a half-filled instance.
                FromString = obj
            Catch ex As System.Exception
                ' MsgBox waits for the dialog to be closed, so the exception below is thrown only
                ' after that.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The caught exception is not attached as InnerException; only its message and
                ' stack trace text are copied into the new message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'implementation of the IMasterfileRetriever methods
        Public Function ObjectToString(obj As QSSNETBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' Serialises this instance, not the obj argument, which is ignored; the format name is
            ' passed on to AsString unchanged.
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, ByVal DataFormatString As String) As QSSNETBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns a new instance built by the public FromString; this instance is left as it
            ' was.
            Return Me.FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Field order sets each field's offset in the record and each SizeConst sets its width in
        ''' characters: PilbSsn starts after 2+2+4+1 = 9 characters, PilbRfu after 96, and the
        ''' widths add up to 158. Moving, adding or resizing a field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbIdNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PilbSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PilbWrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbDateStart() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbDateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PilbJobClass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbEarnType() As Char
            ''' <summary>
            ''' PilbUnits, PilbPayRate and PilbEarnAmount stay raw characters here and only become
            ''' numbers in the public FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbUnits() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbPayRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbEarnAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbEarnTransCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbRetPlanCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PilbRetAnnualBase() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbRetEarnAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbEarningMonths() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbPayBasis() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbRetStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbRetSpecInd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbTypeCd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbSessionType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PilbSubInd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbMiscFlagRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PilbFiller() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PilbDSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbPercent() As Char
            ''' <summary>
            ''' PilbRfu is the widest field, 50 characters, starting at offset 96 and ending at 146.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend PilbRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbAuditId() As Char
            ''' <summary>
            ''' PilbAuditDate and PilbAuditTime close the record at offsets 150 and 154, each 4
            ''' characters wide.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PilbAuditTime() As Char

            ''' <summary>
            ''' Copies the arrays through an unmanaged block of SizeOf bytes and turns the bytes
            ''' into one character each, so the result has one character per marshalled byte of the
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim str As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    ' The unmanaged block is freed after Copy has taken the bytes out of it,
                    ' or when either call throws.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte through Chr, so the string length equals
                    ' the byte count.
                    str = ByteArrayToString(arr)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str
            End Function

            ''' <summary>
            ''' Shorter input is padded with spaces to one character per record byte.
            ''' StringToHGlobalAnsi converts with the system ANSI code page, so a character
            ''' outside that page does not come back as the same byte.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As XPI_D_BELRERA_RET_B.HPStruct
                ' retObj is assigned only inside the Try, and the Catch always rethrows, so it is
                ' returned only after a successful read.
                Dim retObj As XPI_D_BELRERA_RET_B.HPStruct

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding only lengthens: longer text is passed whole and PtrToStructure reads
                    ' just the first SizeOf bytes, so anything past the record is ignored. With a
                    ' 158-byte layout, a 150-character input gets 8 spaces, and the audit date and
                    ' time come out as spaces.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    retObj = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), XPI_D_BELRERA_RET_B.HPStruct)
                    ' The block is freed only after PtrToStructure has copied its bytes into the
                    ' managed arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retObj
            End Function

            ''' <summary>
            ''' Maps byte values one to one through Chr, so 65 becomes "A" and the output length
            ''' matches the input length; a Nothing array yields instead a string of spaces as long
            ''' as the HPStruct layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim str As String
                Try
                    ' Measured from the shared sHPInt; Marshal.SizeOf reads the type's layout, so
                    ' the field values held there do not matter.
                    Dim intLen = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' Space(1) is the one-space string, converted to its single Char for the
                        ' String constructor, so the result is intLen spaces.
                        Return New String(Space(1), intLen)
                    End If

                    str = ""
                    For Each b As Byte In byteArray
                        str = str & Chr(b).ToString()
                    Next

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so
                    ' "AB" becomes 4 bytes, unlike the one-byte-per-character mapping of
                    ' ByteArrayToString.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Repeats HPStruct's conversions over a single string field; the public FromString rejects
        ''' the QDBI format before reaching it, while GetSize measures the shared sQDBIInt for that
        ''' format.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' A String field marshals as a pointer rather than inline characters, so SizeOf for
            ''' this structure is the pointer size, not a text length.
            ''' </summary>
            Private Dummy As String

            ''' <summary>
            ''' Same unmanaged copy as HPStruct.AsString, sized by this structure's layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim str As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    str = ByteArrayToString(arr)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str
            End Function

            ''' <summary>
            ''' Same padding and marshalling as HPStruct.FromString, with the pad length taken from
            ''' this structure's SizeOf.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As XPI_D_BELRERA_RET_B.QDBIStruct
                Dim retObj As XPI_D_BELRERA_RET_B.QDBIStruct

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    retObj = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), XPI_D_BELRERA_RET_B.QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retObj
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim str As String
                Try
                    ' Sized from the shared sQDBIInt, so a Nothing array yields as many spaces as
                    ' this layout's SizeOf.
                    Dim intLen = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), intLen)
                    End If

                    str = ""
                    For Each b As Byte In byteArray
                        str = str & Chr(b).ToString()
                    Next

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces UTF-16 little-endian bytes, two per character, the same as the
                    ' HPStruct version.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


    End Structure


    Partial Public Structure XPI_D_BELRERA_RET_C
        Implements QSSNETBase.IMasterfileRetriever

        Public PilcDiNo As String
        Public PilcYrNo As String
        Public PilcIdNo As String
        Public PilcSsn0 As String
        Public PilcSsn As String
        Public PilcWrNo As String
        Public PilcSeqNo As String
        Public PilcCurCode As String
        Public PilcAmount As Double
        Public PilcDateStart As Date
        Public PilcDateEnd As Date
        Public PilcFiller As String
        Public PilcVdNo As String
        Public PilcRfu As String
        Public PilcAuditId As String
        Public PilcAuditDate As Date
        Public PilcAuditTime As Integer

        ''' <summary>
        ''' Shared by every instance and call; Nothing gives the default structure with its arrays
        ''' unset, which is enough for Marshal.SizeOf because that reads the type's layout rather
        ''' than its values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ' Tag and ExtraData are best defined as a convention
        Public Tag As Object
        ''' <summary>
        ''' Created only by the one-argument constructor; an instance made any other way has
        ''' ExtraData and Tag set to Nothing, so code that adds entries has to check for that first.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The string argument is ignored; a Visual Basic structure cannot declare a parameterless
        ''' Sub New, so a dummy parameter is what lets this initialisation run, and
        ''' default-constructed instances skip it.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' A fresh Object, so Tag is never Nothing on instances built through this constructor.
            Tag = New Object()
            ExtraData = New Collections.Generic.Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Reports the record length for a format before reading. As in FromString, the name
        ''' is trimmed and upper-cased before the comparison, so "qdbi" or " QDBI" gets the
        ''' QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size depends only on the layout, so the result is the same before and
                    ' after any parse has written to the shared instance.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format name that is not "QDBI" after trimming and upper-casing
                    ' falls back to this layout's size.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
