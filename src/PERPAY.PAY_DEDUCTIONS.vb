' Converts one payroll deduction record between fixed-width text and the public PAY_DEDUCTIONS
' fields, in either of two record layouts. The public FromString picks the layout from the format
' name: "QDBI" uses the 122-byte QDBIStruct, and any other name uses the 118-byte HPStruct. The
' chosen layout's own FromString pads the text and marshals it through unmanaged memory into
' per-field character arrays. Each array is then turned into a typed value by a QSSHPNET
' converter. The parsed layout stays in the shared fields sQDBIInt and sHPInt after the call,
' common to every PAY_DEDUCTIONS value, and IMasterfileRetriever reaches the conversion through
' StringToObject and ObjectToString.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure PAY_DEDUCTIONS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public DiSsn As String
        ''' <summary>
        ''' Only the HP layout has a field for this, so a record read as QDBI leaves it at 0.
        ''' </summary>
        Public Ssn0 As Integer
        ''' <summary>
        ''' Both layouts store this in 9 characters, read as an unsigned number with 0 passed as the
        ''' scale argument.
        ''' </summary>
        Public Ssn As Integer
        ''' <summary>
        ''' In the QDBI branch this is filled from the DiSsn characters, not from a DiNo field of
        ''' its own, since QDBIStruct has none.
        ''' </summary>
        Public DiNo As String
        Public Freq As String
        Public VdNo As String
        ''' <summary>
        ''' The amounts come from 4-character fields in the HP layout and 8-character fields in the
        ''' QDBI layout, and each layout has its own converter.
        ''' </summary>
        Public EmpeAmount As Double
        Public EmprAmount As Double
        Public IdentNo As String
        Public Subjectivity As String
        Public LimitAmount As Double
        Public Kind As String
        Public Flag As String
        Public BalAmount As Double
        Public AuditId As String
        ''' <summary>
        ''' Read from 4 characters in the HP layout and from 8 in the QDBI layout.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public Rule As String
        Public DecBal As String
        Public FlagRfu As String
        Public MinAmount As Double
        Public MaxAmount As Double
        Public Plan As String
        Public DateStart As Date
        Public DateEnd As Date
        ''' <summary>
        ''' Only HPStruct carries this 30-character tail, so a QDBI read leaves it Nothing.
        ''' </summary>
        Public Rfu As String

        ''' <summary>
        ''' The HP record layout has one fixed-width character array per field, stored in
        ''' declaration order with no gaps. With the default ANSI marshaling, each character takes
        ''' one byte, so the widths add up to 118. Offsets follow from that order, for example
        ''' EmpeAmount at bytes 20 to 23 and DateStart at 72 to 79. Changing any SizeConst or
        ''' reordering the fields shifts every later field.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Freq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend VdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmpeAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmprAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IdentNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Subjectivity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LimitAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BalAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Rule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DecBal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend FlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MinAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MaxAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Plan() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Rfu() As Char

            ''' <summary>
            ''' Writes the arrays into a freshly allocated unmanaged buffer of SizeOf bytes, copies
            ''' those bytes into a managed array, and turns each byte into one character, so the
            ''' result is always 118 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = PERPAY.PAY_DEDUCTIONS.HPStruct.ByteArrayToString(arr)
                Catch ex As Exception
                    ' A failure first shows a message box, which waits for the user, and then
                    ' surfaces as an ApplicationException whose text carries the original message
                    ' and stack trace.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me only supplies the size and the type here, and the parsed fields come back as a
            ''' new HPStruct. Input longer than 118 characters is not cut, but PtrToStructure reads
            ''' only the first 118 bytes, so the rest is ignored. For example, "AB" becomes "AB"
            ''' plus 116 spaces, which fills DiSsn with A and B and leaves every other field as
            ''' spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.PAY_DEDUCTIONS.HPStruct
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts each character through the system ANSI code
                    ' page, and PtrToStructure then reads SizeOf bytes, 118 here, from that
                    ' buffer. A shorter input is first padded with spaces to one full record, with
                    ' one byte per character after conversion.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    FromString = CType(Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.PAY_DEDUCTIONS.HPStruct)
                    ' This sits inside the Try, so it runs only when the conversion succeeds.
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    ' When this call fails, the public FromString also catches the resulting
                    ' ApplicationException, so the user sees two message boxes, one from each
                    ' level.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, one character per byte, so a
            ''' 118-byte array yields a 118-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The layout size matters only for a Nothing argument, which returns a record
                    ' made entirely of spaces, 118 here.
                    Dim length As Integer = Marshal.SizeOf(PERPAY.PAY_DEDUCTIONS.sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim objStringBuilder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        objStringBuilder.Append(Chr(b))
                    Next
                    Return objStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns the UTF-16 bytes of the string, two for each character, unlike the
            ''' one-byte-per-character ANSI path that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' The QDBI record layout is built the same way but has no Ssn0 and no Rfu. Its DiSsn is 3
        ''' characters wide, and its amount and audit fields are 8 characters wide, for a total of
        ''' 122 bytes. For example, EmpeAmount sits at bytes 18 to 25, and DateEnd ends the record
        ''' at 114 to 121.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Freq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend VdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmpeAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmprAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend IdentNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Subjectivity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend LimitAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BalAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Rule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DecBal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend FlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MinAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend MaxAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Plan() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateEnd() As Char

            ''' <summary>
            ''' Works the same way as the HP version, but yields 122 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = PERPAY.PAY_DEDUCTIONS.QDBIStruct.ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in the HP version, only the first 122 bytes are read into a new QDBIStruct, and
            ''' Me is used only for its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.PAY_DEDUCTIONS.QDBIStruct
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    ' As for the HP layout, a shorter input is padded with spaces to one full
                    ' record, which is 122 bytes here.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    FromString = CType(Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.PAY_DEDUCTIONS.QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' A Nothing argument returns 122 spaces, one full QDBI record.
                    Dim length As Integer = Marshal.SizeOf(PERPAY.PAY_DEDUCTIONS.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim objStringBuilder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        objStringBuilder.Append(Chr(b))
                    Next
                    Return objStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns the UTF-16 bytes, the same as the HP copy.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' Fills a new PAY_DEDUCTIONS instead of changing this one, so callers must use the
        ''' returned value. Any field that the chosen layout does not set keeps its default.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.PAY_DEDUCTIONS
            Try
                Dim returnValue As PERPAY.PAY_DEDUCTIONS = New PERPAY.PAY_DEDUCTIONS
                ' The comparison ignores case and surrounding spaces, so " qdbi " also selects the
                ' QDBI layout.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed layout is stored in the shared sQDBIInt before its fields are
                        ' read, so it replaces whatever an earlier call left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        returnValue.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        returnValue.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        returnValue.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        returnValue.Freq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Freq))
                        returnValue.VdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VdNo))
                        ' Each amount passes its 8 characters to QDBISignedNumToVar with 2 as the
                        ' second argument, and the result is converted to Double.
                        returnValue.EmpeAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmpeAmount), 2))
                        returnValue.EmprAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmprAmount), 2))
                        returnValue.IdentNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IdentNo))
                        returnValue.Subjectivity = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Subjectivity))
                        returnValue.LimitAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LimitAmount), 2))
                        returnValue.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                        returnValue.Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Flag))
                        returnValue.BalAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BalAmount), 2))
                        returnValue.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Dates use HPUnsignedNumToVBDate, which is also used for the HP layout's
                        ' 8-character start and end dates.
                        returnValue.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        returnValue.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        returnValue.Rule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rule))
                        returnValue.DecBal = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DecBal))
                        returnValue.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        returnValue.MinAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MinAmount), 2))
                        returnValue.MaxAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MaxAmount), 2))
                        returnValue.Plan = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Plan))
                        returnValue.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStart))
                        returnValue.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnd))

                    ' Any format name other than QDBI, including an unknown one, is parsed with
                    ' the 118-byte HP layout.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        returnValue.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        returnValue.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                        returnValue.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        returnValue.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        returnValue.Freq = QSSHPNET.HPStrToVBStr(New String(sHPInt.Freq))
                        returnValue.VdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VdNo))
                        ' The 4-character HP amounts go through COMP3ToVar with the arguments 5
                        ' and 2, not through the QDBI signed-number converter.
                        returnValue.EmpeAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.EmpeAmount), 5, 2)
                        returnValue.EmprAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.EmprAmount), 5, 2)
                        returnValue.IdentNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IdentNo))
                        returnValue.Subjectivity = QSSHPNET.HPStrToVBStr(New String(sHPInt.Subjectivity))
                        returnValue.LimitAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.LimitAmount), 5, 2)
                        returnValue.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                        returnValue.Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Flag))
                        returnValue.BalAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.BalAmount), 5, 2)
                        returnValue.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' In this layout, only AuditDate and AuditTime use the COMP converters,
                        ' while DateStart and DateEnd below use the same unsigned-number
                        ' conversion as the QDBI branch.
                        returnValue.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        returnValue.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        returnValue.Rule = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rule))
                        returnValue.DecBal = QSSHPNET.HPStrToVBStr(New String(sHPInt.DecBal))
                        returnValue.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlagRfu))
                        returnValue.MinAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.MinAmount), 5, 2)
                        returnValue.MaxAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.MaxAmount), 5, 2)
                        returnValue.Plan = QSSHPNET.HPStrToVBStr(New String(sHPInt.Plan))
                        returnValue.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateStart))
                        returnValue.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateEnd))
                        returnValue.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))

                End Select
                FromString = returnValue
            Catch ex As Exception
                ' Errors from the layout parsers or the QSSHPNET converters end up here and show a
                ' message box before being rethrown.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PAY_DEDUCTIONS.  message>" &
                                               ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The text comes from AsString with the given format name, applied to this value.
        ''' </summary>
        Public Shadows Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed structure is boxed when it is returned as IMasterfileRetriever, so changes
        ''' made to it through the interface do not reach any other copy.
        ''' </summary>
        Public Shadows Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
