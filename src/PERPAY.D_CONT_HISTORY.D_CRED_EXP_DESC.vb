' Both structures belong to PERPAY. D_CONT_HISTORY turns a fixed-width record string into its
' typed fields. It picks one of two nested character layouts by format name: "QDBI" or, for
' anything else, the HP layout. The chosen layout is filled by copying the padded string into
' unmanaged memory and marshaling it back as a structure. Each fixed-width slice is then converted
' with a QSSHPNET helper. The layout is parsed into a shared scratch instance, so every parse
' overwrites the last one. D_CRED_EXP_DESC declares its record fields, a constructor that creates
' Tag and ExtraData, and its own pair of shared scratch layouts.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Net.Sockets
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices

Imports System.Data.SqlClient
Imports System.Reflection.Emit


Partial Public Class PERPAY

    Partial Public Structure D_CONT_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_CONT_HISTORY from a record string and leaves this instance's own fields
        ''' untouched. Widths differ by layout, so the same field sits at different offsets. For
        ''' example, PcnhYear is the 33rd–34th characters in HP but the 21st–24th in QDBI. Passing
        ''' the wrong format name therefore shifts every later field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_CONT_HISTORY
            Try
                Dim tD_CONT_HISTORY As New D_CONT_HISTORY(Nothing)
                ' Trimming and upper-casing lets " qdbi " match the QDBI case. Any other value,
                ' including an empty or Nothing format, falls through to the HP layout.
                Dim strFormat As String = Trim(UCase(DataFormatString))
                Select Case strFormat
                    Case "QDBI"
                        ' Parses into the shared scratch value rather than a local, so that value
                        ' holds the last QDBI record read until the next call replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each char array is rebuilt as a String before conversion. A field whose
                        ' array came back as Nothing, as after a Nothing input, yields an empty
                        ' string here.
                        tD_CONT_HISTORY.PcnhWrNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcnhWrNo), 0)
                        tD_CONT_HISTORY.PcnhDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.PcnhDiSsn), 2, "0", True)
                        tD_CONT_HISTORY.PcnhSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcnhSsn), 0)
                        tD_CONT_HISTORY.PcnhDiSsn2 = QSSHPNET.DeflateString(New String(sQDBIInt.PcnhDiSsn), 2, "0", True)
                        tD_CONT_HISTORY.PcnhSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcnhSsn), 0)
                        ' The QDBI year is four characters wide and has its own converter with an
                        ' "XX" argument. The HP branch instead passes its two-character year
                        ' through as plain text. The QDBI layout has no Ssn0 or Ssn02 slices, so
                        ' those fields keep their defaults on this path.
                        tD_CONT_HISTORY.PcnhYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PcnhYear), "XX")
                        tD_CONT_HISTORY.PcnhAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhAuditId))
                        tD_CONT_HISTORY.PcnhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcnhAuditDate))
                        tD_CONT_HISTORY.PcnhAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcnhAuditTime), 0)
                        tD_CONT_HISTORY.PcnhDatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcnhDatePaid))
                        tD_CONT_HISTORY.PcnhDatePerStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcnhDatePerStart))
                        tD_CONT_HISTORY.PcnhDatePerEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcnhDatePerEnd))
                        tD_CONT_HISTORY.PcnhPostingCtl = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhPostingCtl))
                        tD_CONT_HISTORY.PcnhContractType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhContractType))
                        tD_CONT_HISTORY.PcnhContractNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhContractNo))
                        tD_CONT_HISTORY.PcnhContractRev = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhContractRev))
                        tD_CONT_HISTORY.PcnhContractEvent = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhContractEvent))
                        tD_CONT_HISTORY.PcnhContractPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcnhContractPay), 2))
                        tD_CONT_HISTORY.PcnhStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhStatus))
                        tD_CONT_HISTORY.PcnhRfu1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhRfu1))
                        tD_CONT_HISTORY.PcnhSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhSource))
                        tD_CONT_HISTORY.PcnhSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcnhSeq))
                        tD_CONT_HISTORY.PcnhPosition = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcnhPosition), 0)
                    Case Else
                        ' Every format name other than QDBI parses the 96-character HP layout into
                        ' its own shared scratch value.
                        sHPInt = sHPInt.FromString(str)
                        tD_CONT_HISTORY.PcnhWrNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhWrNo), 0)
                        tD_CONT_HISTORY.PcnhDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhDiSsn))
                        tD_CONT_HISTORY.PcnhSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhSsn0), 0)
                        tD_CONT_HISTORY.PcnhSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhSsn), 0)
                        tD_CONT_HISTORY.PcnhDiSsn2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhDiSsn2))
                        tD_CONT_HISTORY.PcnhSsn02 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhSsn02), 0)
                        tD_CONT_HISTORY.PcnhSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhSsn2), 0)
                        tD_CONT_HISTORY.PcnhYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhYear))
                        tD_CONT_HISTORY.PcnhAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhAuditId))
                        ' The HP layout stores audit date, audit time and the paid and period
                        ' dates in four-character slices read by the COMP converters. The QDBI
                        ' layout gives the same values eight characters each.
                        tD_CONT_HISTORY.PcnhAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PcnhAuditDate))
                        tD_CONT_HISTORY.PcnhAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PcnhAuditTime), 0)
                        tD_CONT_HISTORY.PcnhDatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.PcnhDatePaid))
                        tD_CONT_HISTORY.PcnhDatePerStart = QSSHPNET.COMPToVBDate(New String(sHPInt.PcnhDatePerStart))
                        tD_CONT_HISTORY.PcnhDatePerEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.PcnhDatePerEnd))
                        tD_CONT_HISTORY.PcnhPostingCtl = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhPostingCtl))
                        tD_CONT_HISTORY.PcnhContractType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhContractType))
                        tD_CONT_HISTORY.PcnhContractNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhContractNo))
                        tD_CONT_HISTORY.PcnhContractRev = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhContractRev))
                        tD_CONT_HISTORY.PcnhContractEvent = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhContractEvent))
                        ' HP pay occupies only six characters and is read by the COMP3 converter
                        ' with arguments 9 and 2; CDbl then widens the result to Double.
                        tD_CONT_HISTORY.PcnhContractPay = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.PcnhContractPay), 9, 2))
                        tD_CONT_HISTORY.PcnhStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhStatus))
                        tD_CONT_HISTORY.PcnhRfu1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhRfu1))
                        tD_CONT_HISTORY.PcnhSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhSource))
                        tD_CONT_HISTORY.PcnhSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcnhSeq))
                        tD_CONT_HISTORY.PcnhPosition = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcnhPosition), 0)
                End Select
                ' Returns the new structure by value, so callers get an independent copy of the
                ' parsed fields.
                Return (tD_CONT_HISTORY)
            Catch ex As Exception
                ' Any conversion failure first shows a modal message box, then throws a new
                ' ApplicationException. The original exception is not attached as InnerException,
                ' so callers see only its message and stack-trace text folded into the new
                ' message.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance, not the obj argument, which is never read; callers must invoke
        ''' it on the value they want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Lets the interface create records from strings; the result is a fresh D_CONT_HISTORY
        ''' from FromString, not this instance updated in place.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP record layout. Each SizeConst is the character width of one slice, and
        ''' the widths sum to 96. Field order is the byte order of the record, so reordering or
        ''' resizing a field moves every slice after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhWrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PcnhSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend PcnhSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhDiSsn2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PcnhSsn02 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend PcnhSsn2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhDatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhDatePerStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhDatePerEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PcnhPostingCtl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractRev As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhContractEvent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PcnhContractPay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PcnhStatus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend PcnhRfu1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PcnhPosition As Char()

            ''' <summary>
            ''' Writes the layout back to a string by marshaling it into an unmanaged buffer of
            ''' Marshal.SizeOf bytes. The buffer is copied into a managed array, and each byte
            ''' becomes one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the layout attributes, so it is the same for every
                    ' instance regardless of what the arrays hold.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' The buffer is freed in the Finally block even if the marshal or copy
                        ' throws.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' Maps the copied bytes one-for-one to characters, so the output length equals
                    ' the marshaled size.
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new HPStruct without changing this one. The string is
            ''' padded with trailing spaces to the marshaled size, so a short record still fills
            ''' every slice. For example, a 90-character record gains six spaces to reach 96.
            ''' Characters beyond the size are copied but never read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the ANSI code page,
                    ' matching the byte-per-character reading of the layout. A Nothing input
                    ' produces a zero pointer instead of a buffer.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' With a zero pointer PtrToStructure returns Nothing. The next line turns that
                    ' into an empty HPStruct whose arrays are all Nothing.
                    Dim obj As Object = Marshal.PtrToStructure(strPtr, Me.GetType())
                    ' Falls back to an empty HPStruct when marshaling returned Nothing. Otherwise
                    ' the result is unboxed into its own copy.
                    Dim tmp As HPStruct = If(obj Is Nothing, New HPStruct(), DirectCast(obj, HPStruct))
                    Marshal.FreeHGlobal(strPtr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Builds the string form of marshaled bytes. Chr maps values 128–255 through the
            ''' current ANSI code page, mirroring how StringToHGlobalAnsi encoded them on the way
            ''' in.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(D_CONT_HISTORY.sHPInt)
                    ' A Nothing array yields a string of spaces as long as the shared HP layout,
                    ' keeping the result at record width.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), Size)
                    End If
                    Dim sb As New StringBuilder()
                    ' One character per byte, so a 96-byte buffer gives a 96-character string.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character. This differs from the
            ''' one-byte-per-character mapping that ByteArrayToString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Fixed-width QDBI layout. It uses wider text slices for year, audit fields, dates and
        ''' pay, and a three-character PcnhDiSsn. It has a single DiSsn/Ssn pair, and its widths sum
        ''' to 116.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhWrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend PcnhDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend PcnhSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhDatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhDatePerStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PcnhDatePerEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PcnhPostingCtl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhContractRev As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PcnhContractEvent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend PcnhContractPay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PcnhStatus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend PcnhRfu1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PcnhSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PcnhPosition As Char()

            ''' <summary>
            ''' Same buffer-marshal-and-copy sequence as the HP version, producing a 116-character
            ''' string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Same padding and ANSI marshaling as the HP version, padding to the QDBI size
            ''' instead. A Nothing input again returns an empty QDBIStruct.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = Marshal.PtrToStructure(strPtr, Me.GetType())
                    Dim tmp As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), DirectCast(obj, QDBIStruct))
                    Marshal.FreeHGlobal(strPtr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Identical to the HP helper, except a Nothing array is replaced by spaces sized from
            ''' the shared QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(D_CONT_HISTORY.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), Size)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, giving twice as many bytes as characters.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_CONT_HISTORY.  message>" & (ex.Message.ToString() & ("<stacktrace>" & ex.StackTrace.ToString())))
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_CRED_EXP_DESC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Holds an arbitrary caller object. The constructor creates a fresh Object here, while a
        ''' default-valued structure leaves it Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Keyed bag for extra values. Only the constructor creates it, so a structure made without
        ''' New(...) has Nothing here and must be initialized before use.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public CdedType As String
        Public CdedCode As String
        Public CdedSeqNo As String
        Public CdedDesc As String
        Public CdedAutoLoadFlag As String
        Public CdedRfuFlag As String
        Public CdedAuditId As String
        Public CdedAuditDate As Date
        Public CdedAuditTime As Integer

        ''' <summary>
        ''' The argument is not read. Calling this constructor with any value, even Nothing, is what
        ''' creates Tag and ExtraData. All other fields keep their defaults: empty strings are
        ''' Nothing, the date is its minimum value and the time is zero.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Scratch HP layout shared by every instance of this structure. Assigning Nothing gives
        ''' its default value, with every array Nothing.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' Scratch QDBI layout, likewise shared by all instances and starting at its default value.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing


    End Structure

End Class
