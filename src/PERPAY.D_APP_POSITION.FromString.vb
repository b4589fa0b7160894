' Converts fixed-width text records into D_APP_POSITION values, choosing one of two character
' layouts by format name. FromString picks the QDBI layout or the default HP layout. The matching
' nested structure parses the text by marshaling it over its sequential char-array fields, and
' QSSHPNET helpers then convert each raw field into the matching D_APP_POSITION member. The
' IMasterfileRetriever members route through FromString and AsString. Each parse replaces the raw
' record held in sHPInt or sQDBIInt. ByteArrayToString reaches sHPInt through the type name, so
' sHPInt is shared by every instance.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY
#Region "D_APP_POSITION"
    Partial Public Structure D_APP_POSITION
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fills and returns a fresh retval; the record members of Me are not set. The format name
        ''' is trimmed and uppercased, so " qdbi " selects the QDBI layout, and every other value
        ''' falls to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_APP_POSITION
            Try
                ' Members that a branch does not assign keep whatever this constructor gives them.
                ' For example, the QDBI branch never sets Ssn0 or IntSsn0.
                Dim retval As New D_APP_POSITION(Nothing)
                Select Case Microsoft.VisualBasic.Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' By the QDBIStruct widths, a QDBI record is 237 characters wide. The
                        ' parsed raw record replaces the previous contents of sQDBIInt.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout has one three-character DiSsn field and no DiNo, IntDiNo
                        ' or PkDist field. The same three characters therefore feed DiSsn here and
                        ' DiNo, IntDiNo and PkDist below, each through DeflateString with the
                        ' arguments 2, "0" and True.
                        retval.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        ' Every numeric field in this layout goes through HPUnsignedNumToVar with
                        ' 0, including JobCode, Rating and AuditTime. The HP branch reads those
                        ' three with COMPToVar instead.
                        retval.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        retval.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        retval.Position = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Position), 0)
                        retval.JobCode = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.JobCode), 0)
                        ' QDBI dates are eight characters wide and go through
                        ' HPUnsignedNumToVBDate. The HP layout holds the same dates in four
                        ' characters and converts them with COMPToVBDate.
                        retval.DateApplied = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateApplied))
                        retval.DateExpires = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateExpires))
                        retval.IntDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        retval.IntSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.IntSsn), 0)
                        retval.IntDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.IntDate))
                        retval.Rating = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Rating), 0)
                        retval.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                        retval.FutureCons = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FutureCons))
                        retval.RefusalCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefusalCode))
                        retval.OfferDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.OfferDate))
                        retval.ReserveFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReserveFlag))
                        retval.ReserveSite = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReserveSite))
                        retval.ReserveStartDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ReserveStartDate))
                        retval.ReserveEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ReserveEndDate))
                        retval.LetterSentDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.LetterSentDate))
                        retval.LetterFile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LetterFile))
                        retval.Notice = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Notice))
                        retval.PaperworkDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PaperworkDate))
                        ' The six one-character fields PaperworkStatus_1 to _6 land in array slots
                        ' 0 to 5 in that order. If retval.PaperworkStatus is Nothing or has fewer
                        ' slots, the assignment throws and the Catch below handles it.
                        retval.PaperworkStatus(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_1))
                        retval.PaperworkStatus(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_2))
                        retval.PaperworkStatus(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_3))
                        retval.PaperworkStatus(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_4))
                        retval.PaperworkStatus(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_5))
                        retval.PaperworkStatus(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaperworkStatus_6))
                        retval.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        retval.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        retval.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        retval.PkDist = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        retval.PkPosting = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PkPosting))
                        retval.Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Comment))
                    ' The default layout serves any format name other than QDBI, including an
                    ' empty one.
                    Case Else
                        ' sHPInt.FromString pads str with spaces to 196 characters, so a short
                        ' line yields blank trailing fields rather than a read past the text. The
                        ' result replaces the shared sHPInt for every instance.
                        sHPInt = sHPInt.FromString(str)
                        retval.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        ' The HP layout splits the identifier into a one-character Ssn0 at offset
                        ' 2 and a nine-character Ssn at offsets 3 to 11. IntSsn0 and IntSsn are
                        ' split the same way, at offset 34 and offsets 35 to 43.
                        retval.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                        retval.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        retval.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        retval.Position = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Position), 0)
                        ' In this layout, JobCode, Rating and AuditTime are read with COMPToVar
                        ' and all dates with COMPToVBDate, from their four- or two-character
                        ' fields. Text fields use HPStrToVBStr.
                        retval.JobCode = QSSHPNET.COMPToVar(New String(sHPInt.JobCode), 0)
                        retval.DateApplied = QSSHPNET.COMPToVBDate(New String(sHPInt.DateApplied))
                        retval.DateExpires = QSSHPNET.COMPToVBDate(New String(sHPInt.DateExpires))
                        retval.IntDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IntDiNo))
                        retval.IntSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.IntSsn0), 0)
                        retval.IntSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.IntSsn), 0)
                        retval.IntDate = QSSHPNET.COMPToVBDate(New String(sHPInt.IntDate))
                        retval.Rating = QSSHPNET.COMPToVar(New String(sHPInt.Rating), 0)
                        retval.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                        retval.FutureCons = QSSHPNET.HPStrToVBStr(New String(sHPInt.FutureCons))
                        retval.RefusalCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefusalCode))
                        retval.OfferDate = QSSHPNET.COMPToVBDate(New String(sHPInt.OfferDate))
                        retval.ReserveFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReserveFlag))
                        retval.ReserveSite = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReserveSite))
                        retval.ReserveStartDate = QSSHPNET.COMPToVBDate(New String(sHPInt.ReserveStartDate))
                        retval.ReserveEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.ReserveEndDate))
                        retval.LetterSentDate = QSSHPNET.COMPToVBDate(New String(sHPInt.LetterSentDate))
                        retval.LetterFile = QSSHPNET.HPStrToVBStr(New String(sHPInt.LetterFile))
                        retval.Notice = QSSHPNET.HPStrToVBStr(New String(sHPInt.Notice))
                        retval.PaperworkDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PaperworkDate))
                        retval.PaperworkStatus(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_1))
                        retval.PaperworkStatus(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_2))
                        retval.PaperworkStatus(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_3))
                        retval.PaperworkStatus(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_4))
                        retval.PaperworkStatus(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_5))
                        retval.PaperworkStatus(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PaperworkStatus_6))
                        retval.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        retval.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        retval.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        ' Unlike the QDBI branch, PkDist, DiNo and IntDiNo each come from their
                        ' own two-character field.
                        retval.PkDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PkDist))
                        retval.PkPosting = QSSHPNET.HPStrToVBStr(New String(sHPInt.PkPosting))
                        retval.Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Comment))
                End Select
                Return retval
            Catch ex As System.Exception
                ' A failure in either branch shows a modal message box, so the caller waits until
                ' the user dismisses it. It then raises an ApplicationException whose text carries
                ' the original message and stack trace. A failure inside the nested FromString has
                ' already shown its own box and thrown, so the user sees two boxes and the second
                ' message wraps the first.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Ignores obj and serializes Me with AsString under the same format name, so callers get
        ''' the text of the instance the method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Ignores Me's field values and returns a new structure parsed from str. Because
        ''' D_APP_POSITION is a structure, the caller receives a boxed copy typed as
        ''' IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with ByValArray char fields under the default Ansi character set, so
        ''' each char marshals to one byte. The byte-sized fields lie back to back with no padding,
        ''' giving a 196-byte record: DiSsn at offset 0, Position at 14 to 19, Comment at 136 to
        ''' 195.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiSsn() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Ssn0() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend Ssn() As Char '9
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Position() As Char '6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend JobCode() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateApplied() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateExpires() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend IntDiNo() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend IntSsn0() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend IntSsn() As Char '9
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend IntDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Rating() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Status() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FutureCons() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefusalCode() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend OfferDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReserveFlag() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReserveSite() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReserveStartDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReserveEndDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend LetterSentDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LetterFile() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Notice() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PaperworkDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_1() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_2() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_3() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_4() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_5() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_6() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PkDist() As Char '2
            ''' <summary>
            ''' PkPosting covers offsets 116 to 135 and Comment covers 136 to 195. Together they end
            ''' the record, so after padding, an input shorter than 117 characters leaves both
            ''' fields all spaces.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend PkPosting() As Char '20
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> Friend Comment() As Char '60

            ''' <summary>
            ''' Flattens the structure to text by marshaling it into unmanaged memory and copying
            ''' out Marshal.SizeOf(Me) bytes, 196 for this layout. Each byte then becomes one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim s As Integer = Marshal.SizeOf(Me)
                    Dim MyByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is freed in Finally, so it is released even when StructureToPtr
                    ' or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(s)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, MyByteArray, 0, s)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte with Chr, so the returned string is 196
                    ' characters long. Each field sits at the same offsets that FromString reads,
                    ' so a record produced here parses back field for field.
                    Return ByteArrayToString(MyByteArray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds a structure from the first SizeOf(HPStruct) characters of str. A str shorter
            ''' than 196 characters is first padded with spaces, because PtrToStructure reads that
            ''' many bytes from the copied buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim strucSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the padded text to one ANSI byte per character
                    ' plus a terminator. A str longer than 196 characters is copied whole, but
                    ' PtrToStructure reads only its first 196 bytes. A Nothing str is passed on
                    ' unpadded.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strucSize)))
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' For a Nothing str the pointer is zero, so PtrToStructure returns Nothing. A
                    ' default HPStruct is returned instead, with every char array left as Nothing.
                    Dim s As HPStruct = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
                    ' When str was Nothing the pointer is zero, and FreeHGlobal does nothing with
                    ' a zero pointer.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return s
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns one character per byte via Chr, so a 196-byte array gives a 196-character
            ''' string. For a Nothing array it returns spaces, as many as the shared sHPInt marshals
            ''' to, which is 196.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer = Runtime.InteropServices.Marshal.SizeOf(D_APP_POSITION.sHPInt)
                    If byteArray Is Nothing Then
                        ' With Option Strict Off, the one-character string from Space(1) converts
                        ' to the Char that this String constructor repeats length times.
                        Return New String(Space(1), length)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian at two bytes per character. A 196-character
            ''' record therefore becomes 392 bytes, twice the one-byte-per-character size AsString
            ''' works with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_APP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        <StructLayout(LayoutKind.Sequential)> Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Fields run back to back: DiSsn at offsets 0 to 2, Ssn at 3 to 11, Position at 12 to
            ''' 17, JobCode at 18 to 23, DateApplied at 24 to 31. The record totals 237 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiSsn() As Char '3
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend Ssn() As Char '9
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Position() As Char '6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend JobCode() As Char '6
            ''' <summary>
            ''' DateApplied ends at offset 31 and DateExpires covers offsets 32 to 39. Every date in
            ''' this layout is eight characters wide, against four in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateApplied() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateExpires() As Char '8
            ''' <summary>
            ''' IntSsn follows directly at offsets 40 to 48. This layout has no one-character Ssn0
            ''' or IntSsn0 before the nine-character numbers, and no DiNo or IntDiNo field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend IntSsn() As Char '9
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend IntDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Rating() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Status() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend FutureCons() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefusalCode() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend OfferDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReserveFlag() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReserveSite() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReserveStartDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReserveEndDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LetterSentDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LetterFile() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Notice() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PaperworkDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_1() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_2() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_3() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_4() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_5() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PaperworkStatus_6() As Char '1
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime take eight characters each, at offsets 133 to 156.
            ''' In HPStruct each of these takes four.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char '8
            ''' <summary>
            ''' PkPosting covers offsets 157 to 176 and Comment covers 177 to 236. There is no
            ''' PkDist field between AuditTime and PkPosting, unlike HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend PkPosting() As Char '20
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> Friend Comment() As Char '60
        End Structure
    End Structure

#End Region
End Class
