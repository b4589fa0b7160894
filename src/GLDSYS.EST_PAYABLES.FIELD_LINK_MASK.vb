' Turns one payables record between a fixed-width character string and a typed EST_PAYABLES value,
' in either of two layouts chosen by a format string. FromString parses the string into a shared
' scratch HPStruct or QDBIStruct, whose Char arrays mirror the record byte for byte, then converts
' each array through QSSHPNET helpers into the public fields. The nested structures move text to
' and from unmanaged memory with Marshal, so each field's declared order and size fixes where it
' lies in the record. Parsing overwrites the shared sHPInt or sQDBIInt, so every call shares that
' state. FIELD_LINK_MASK declares the typed fields of a second record kind.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class GLDSYS

#Region "Constants"


#End Region

#Region "Structures"


#Region "EST.PAYABLES (263)"

        Partial Public Structure EST_PAYABLES
            Implements IMasterfileRetriever

            'I will define all the fields in the file so there is visibility for each field.

            Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As EST_PAYABLES
                Try
                    ' Each call builds and returns a new record, so the caller's own copy is never
                    ' changed by parsing.
                    Dim newRecord As New EST_PAYABLES(Nothing)
                    ' Trim and UCase make the test ignore case and surrounding blanks, so " qdbi "
                    ' picks the QDBI layout; any other value, including an empty or Nothing
                    ' format, falls through to the HP layout.
                    Dim formatType As String = Trim(UCase(DataFormatString))
                    If formatType = "QDBI" Then
                        ' The parsed layout is stored in the shared sQDBIInt before the fields are
                        ' read from it, so another parse started before this one finishes would
                        ' change what the lines below read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout the distribution and year arrive as wider text (three and
                        ' four characters), so they go through DeflateString and QDBIYearToVBStr
                        ' rather than the plain string conversion that the HP branch uses.
                        newRecord.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        newRecord.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        newRecord.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                        ' QDBIStruct has no DiNo, YrNo, PoRefDist or PoRefYear arrays, so these
                        ' fields are filled from the same RefDist and RefYear characters as the
                        ' reference fields.
                        newRecord.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        newRecord.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        newRecord.Reference = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Reference))
                        ' QDBI dates are eight text characters and go through
                        ' HPUnsignedNumToVBDate; the HP branch reads four-byte binary dates with
                        ' COMPToVBDate instead.
                        newRecord.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                        newRecord.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                        newRecord.VeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeNo))
                        newRecord.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        newRecord.Amount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                        newRecord.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                        newRecord.PaidAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PaidAmt), 2))
                        newRecord.DiscountPct = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DiscountPct), 2))
                        newRecord.OverrideTrans = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
                        newRecord.Velposted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Velposted))
                        newRecord.DiscountFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DiscountFlag))
                        newRecord.MapFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MapFlag))
                        newRecord.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        newRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' AuditTime is read as an unsigned number with zero decimals and narrowed
                        ' to Integer by CInt, which throws an overflow exception, caught below, if
                        ' the value does not fit.
                        newRecord.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        newRecord.AuditSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditSource))
                        newRecord.PoRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        newRecord.PoRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        newRecord.PoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PoNo))
                        newRecord.MapAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MapAcctclass))
                        newRecord.VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
                        newRecord.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    Else
                        ' The HP layout is parsed into the shared sHPInt, with the same
                        ' shared-state rule as the QDBI branch.
                        sHPInt = sHPInt.FromString(str)
                        ' HP text fields, including distribution and year, need only HPStrToVBStr,
                        ' because this layout stores them at their final width.
                        newRecord.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                        newRecord.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                        newRecord.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        newRecord.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        newRecord.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        newRecord.Reference = QSSHPNET.HPStrToVBStr(New String(sHPInt.Reference))
                        ' HP dates are four-byte binary values, so they go through COMPToVBDate
                        ' rather than a text-number conversion.
                        newRecord.DatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                        newRecord.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                        newRecord.VeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeNo))
                        newRecord.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                        ' Amount and PaidAmt are eight-byte packed decimals, matching the COMP-3,2
                        ' note on those HPStruct fields, so they go through COMP3ToVar before
                        ' CDbl.
                        newRecord.Amount = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2))
                        newRecord.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                        newRecord.PaidAmt = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.PaidAmt), 13, 2))
                        ' DiscountPct is a two-byte binary field in this layout and so uses
                        ' COMPToVar, not the packed-decimal reader used for the amounts.
                        newRecord.DiscountPct = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.DiscountPct), 2))
                        newRecord.OverrideTrans = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideTrans))
                        newRecord.Velposted = QSSHPNET.HPStrToVBStr(New String(sHPInt.Velposted))
                        newRecord.DiscountFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiscountFlag))
                        newRecord.MapFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MapFlag))
                        newRecord.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        newRecord.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        newRecord.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        newRecord.AuditSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditSource))
                        ' Unlike the QDBI branch, the purchase order distribution and year have
                        ' their own arrays here.
                        newRecord.PoRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PoRefDist))
                        newRecord.PoRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.PoRefYear))
                        newRecord.PoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PoNo))
                        newRecord.MapAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.MapAcctclass))
                        newRecord.VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeAddrNo))
                        newRecord.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                        ' Rfu50 exists only in the HP layout; a QDBI parse leaves it as the new
                        ' record was built.
                        newRecord.Rfu50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu50))
                    End If
                    ' The structure is returned by value, so later parses into the shared scratch
                    ' instance do not change it.
                    Return newRecord
                Catch ex As Exception
                    ' A dialog is shown before the rethrow, and the new ApplicationException
                    ' carries only the message and stack text, not the original exception; if the
                    ' nested FromString failed, its own handler has already shown a dialog and
                    ' wrapped the error once, so the caller sees it wrapped twice.
                    MsgBox("Error in Public FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Serializes this record (Me) through AsString with the same format string, so output
            ''' follows the same layout choice that FromString makes.
            ''' </summary>
            Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
                Return AsString(DataFormatString)
            End Function

            ''' <summary>
            ''' The parsed EST_PAYABLES is boxed when returned as IMasterfileRetriever, so callers
            ''' must unbox it to reach its fields.
            ''' </summary>
            Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
                Return FromString(str, DataFormatString)
            End Function

            ''' <summary>
            ''' Fixed-width HP layout: the arrays marshal one byte per character in declaration
            ''' order with no padding between them, giving a 218-character record, so reordering or
            ''' resizing any array shifts every field after it.
            ''' </summary>
            Private Structure HPStruct

                '%%Refdist                              2    7166    3586    PH:GL:Reference distribution    NN:0:99
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist As Char()
                '%%Refyear                              2    7170    3588    PH:GL:Reference year    XX
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear As Char()
                '%%No                                   6    7174    3590    PH:EP:Document number
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No As Char()
                ''' <summary>
                ''' DiNo takes the two characters after No, at offset 10 from the start of the
                ''' record, and is read as plain text.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
                ''' <summary>
                ''' YrNo takes the next two characters, at offset 12, ahead of Reference.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo As Char()
                '%%Reference                            6    7182    3594    M:P6:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference As Char()
                '%%DatePaid                             4    7188    3597    M:N8:Day of month
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid As Char()
                '%%DateStamp                            4    7190    3598    M:N8:Day of month
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp As Char()
                '%%VeNo                                 6    7192    3599    M:N8:Integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo As Char()
                '%%Acctclass                            40    7196    3601    M:P40:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass As Char()
                '%%Amount                               8    7216    3611    COMP-3,2
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount As Char()
                '%%Status                               2    7224    3615    P2:Up to 2 alphanumeric characters
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status As Char()
                '%%PaidAmt                              8    7226    3616    COMP-3,2
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaidAmt As Char()
                '%%DiscountPct                          2    7234    3619    Percent with two decimal places
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiscountPct As Char()
                '%%OverrideTrans                        1    7236    3620    M:P1:One-character Yes/No flag
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans As Char()
                '%%Velposted                            1    7237    3620    M:P1:One-character Yes/No flag
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted As Char()
                '%%DiscountFlag                         1    7238    3621    M:P1:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag As Char()
                '%%MapFlag                              1    7239    3621    M:P1:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag As Char()
                '%%AuditDate                            4    7240    3620    MM/DD/CCYY
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
                '%%AuditId                              4    7244    3622    P4:Right-justified integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
                '%%AuditTime                            4    7248    3624    P4:Right-justified integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
                '%%AuditSource                          8    7252    3626    PH:TP:Source of audited transaction
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditSource As Char()
                '%%PoRefDist                            2    7260    3628    Purchase order reference distribution    NN:0:99
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefDist As Char()
                '%%PoRefYear                            2    7262    3631    Purchase order reference year    XX
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefYear As Char()
                '%%PoNo                                 6    7264    3632    PH:MM:Document number
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo As Char()
                '%%MapAcctclass                         40    7270    3635    PH:GL:Account classification
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend MapAcctclass As Char()
                '%%VeAddrNo                             2    7310    3655    M:N8:Integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo As Char()
                '%%Desc                                 30    7312    3656    M:P30:Long description
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc As Char()
                '%%Rfu50                                18    7342    3671    REDEFINED TO PRESERVE ALIGNMENT
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Rfu50 As Char()

                ''' <summary>
                ''' Produces the 218-character text image of this layout, the reverse of FromString.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        ' The size is taken from the marshalled layout, not from the managed
                        ' structure, so it always matches the sum of the SizeConst values.
                        Dim myLen As Integer = Marshal.SizeOf(Me)
                        Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte
                        Dim myPtr As IntPtr = Marshal.AllocHGlobal(myLen)

                        Try
                            ' StructureToPtr writes each Char array as bytes at its layout offset
                            ' in the unmanaged block.
                            Marshal.StructureToPtr(Me, myPtr, True)
                            Marshal.Copy(myPtr, myBuff, 0, myLen)
                        Finally
                            ' Freeing in Finally releases the unmanaged block even when the copy
                            ' fails.
                            Marshal.FreeHGlobal(myPtr)
                        End Try
                        ' Each byte becomes one character, so the result has exactly one character
                        ' per byte of the record.
                        Return ByteArrayToString(myBuff)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Me only supplies the type, and the result is a new structure. str is copied as
                ''' ANSI bytes and read from its start. A shorter string is padded with blanks to one
                ''' whole record of 218 characters, one byte each.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As HPStruct
                    Try
                        Dim myLen As Integer = Marshal.SizeOf(Me)
                        ' A string longer than the record is left as it is; only its first 218
                        ' bytes are read into the structure.
                        If str IsNot Nothing AndAlso str.Length < myLen Then
                            str = str.PadRight(myLen)
                        End If
                        ' The string is converted with the system ANSI code page, so characters
                        ' outside it do not survive the round trip unchanged.
                        Dim myBuff As IntPtr = Marshal.StringToHGlobalAnsi(str)
                        Dim newHPStruct As HPStruct
                        ' PtrToStructure builds a new structure from the unmanaged bytes, filling
                        ' each array from its offset.
                        newHPStruct = CType(Marshal.PtrToStructure(myBuff, Me.GetType()), HPStruct)
                        ' The buffer is freed only after the copy, because the structure's arrays
                        ' are read from it.
                        Marshal.FreeHGlobal(myBuff)
                        Return newHPStruct
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                End Function

                ''' <summary>
                ''' Maps each byte to a character with Chr, which uses the current code page for
                ''' values above 127.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        ' If byteArray is empty return a string of spaces of structure size 
                        Dim StructLen As Integer = Marshal.SizeOf(sHPInt)
                        ' Only a Nothing array gets the blank record, 218 spaces; a zero-length
                        ' array passes this test and returns an empty string.
                        If byteArray Is Nothing Then
                            Return New String(CType(Space(1), Char), StructLen)
                        End If
                        ' StringBuilder avoids a new string on every append across the record's
                        ' bytes.
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try


                End Function

                ''' <summary>
                ''' UnicodeEncoding yields two little-endian bytes per character, unlike the
                ''' one-byte ANSI form used by FromString and AsString, so its output is twice the
                ''' record's character count.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                        Return enc.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                End Function
            End Structure

            ''' <summary>
            ''' QDBI text layout: wider text fields give a 254-character record, VeAddrNo follows
            ''' VeNo directly, and there are no DiNo, YrNo, PoRefDist, PoRefYear or Rfu50 arrays, so
            ''' offsets differ from HPStruct after RefDist.
            ''' </summary>
            Private Structure QDBIStruct
                ''' <summary>
                ''' Distribution occupies the first three characters of the record.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist As Char()
                ''' <summary>
                ''' The year takes the next four characters, so No starts at offset 7.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear As Char()
                '%%No                                   6    7174    3590    PH:EP:Document number
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No As Char()
                '%%Reference                            6    7182    3594    M:P6:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Reference As Char()
                '%%DatePaid                             4    7188    3597    M:N8:Day of month
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid As Char()
                '%%DateStamp                            4    7190    3598    M:N8:Day of month
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp As Char()
                '%%VeNo                                 6    7192    3599    M:N8:Integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo As Char()
                '%%VeAddrNo                             2    7310    3655    M:N8:Integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo As Char()
                '%%Acctclass                            40    7196    3601    M:P40:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass As Char()

                '%%Amount                               8    7216    3611    COMP-3,2
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount As Char()
                '%%Status                               2    7224    3615    P2:Up to 2 alphanumeric characters
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status As Char()
                '%%PaidAmt                              8    7226    3616    COMP-3,2
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PaidAmt As Char()
                '%%DiscountPct                          2    7234    3619    Percent with two decimal places
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DiscountPct As Char()
                '%%OverrideTrans                        1    7236    3620    M:P1:One-character Yes/No flag
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans As Char()
                '%%Velposted                            1    7237    3620    M:P1:One-character Yes/No flag
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted As Char()
                '%%DiscountFlag                         1    7238    3621    M:P1:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag As Char()
                '%%MapFlag                              1    7239    3621    M:P1:General alphanumeric
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MapFlag As Char()
                '%%AuditDate                            4    7240    3620    MM/DD/CCYY
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
                '%%AuditId                              4    7244    3622    P4:Right-justified integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
                '%%AuditTime                            4    7248    3624    P4:Right-justified integer
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
                '%%AuditSource                          8    7252    3626    PH:TP:Source of audited transaction
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditSource As Char()
                '%%PoNo                                 6    7264    3632    PH:MM:Document number
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo As Char()
                '%%MapAcctclass                         40    7270    3635    PH:GL:Account classification
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend MapAcctclass As Char()
                '%%Desc                                 30    7312    3656    M:P30:Long description
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc As Char()

                ''' <summary>
                ''' Same marshalling steps as the HP AsString, giving 254 characters for this
                ''' layout.
                ''' </summary>
                Friend Function AsString() As String

                    Try
                        Dim myLen As Integer = Marshal.SizeOf(Me)
                        Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte
                        Dim myPtr As IntPtr = Marshal.AllocHGlobal(myLen)

                        Try
                            Marshal.StructureToPtr(Me, myPtr, True)
                            Marshal.Copy(myPtr, myBuff, 0, myLen)
                        Finally
                            Marshal.FreeHGlobal(myPtr)
                        End Try
                        Return ByteArrayToString(myBuff)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' Pads a short string to 254 characters before marshalling; a longer string is not
                ''' cut, and only its first 254 bytes are read.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As QDBIStruct
                    Try
                        Dim myLen As Integer = Marshal.SizeOf(Me)
                        ' The inline If skips PadRight when str is Nothing, which would otherwise
                        ' throw.
                        Dim myBuff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                        Dim newQDBIStruct As QDBIStruct
                        newQDBIStruct = CType(Marshal.PtrToStructure(myBuff, Me.GetType()), QDBIStruct)
                        Marshal.FreeHGlobal(myBuff)
                        Return newQDBIStruct
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' A Nothing array gives 254 spaces, the marshalled size of sQDBIInt; a zero-length
                ''' array gives an empty string.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        ' If byteArray is empty return a string of spaces of structure size 
                        Dim StructLen As Integer = Marshal.SizeOf(sQDBIInt)
                        ' The blank result keeps the record width for callers that slice by
                        ' offset.
                        If byteArray Is Nothing Then
                            Return New String(CType(Space(1), Char), StructLen)
                        End If
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Returns UTF-16 bytes, two per character, not the ANSI bytes that marshalling
                ''' uses.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                        Return enc.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>EST_PAYABLES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                End Function
            End Structure
        End Structure

#End Region

#Region "FLM File (465)"

        Partial Public Structure FIELD_LINK_MASK
            Implements IMasterfileRetriever

            ''' <summary>
            ''' Tag holds any caller object alongside the record, with no role in its layout.
            ''' </summary>
            Public Tag As Object
            ''' <summary>
            ''' ExtraData is not created here, so it is Nothing until a caller assigns a dictionary.
            ''' </summary>
            Public ExtraData As Dictionary(Of String, Object)
            ''' <summary>
            ''' IsDirty starts False in a default record and changes only when code sets it.
            ''' </summary>
            Public IsDirty As Boolean
            ''' <summary>
            ''' The Flm fields are the typed values of the field link mask record, stored as strings
            ''' except the date and integer audit fields.
            ''' </summary>
            Public FlmDiNo As String
            Public FlmYrNo As String
            Public FlmFieldNo As String
            Public FlmLink As String
            Public FlmValue As String
            ''' <summary>
            ''' A default record holds Date's minimum value here.
            ''' </summary>
            Public FlmAuditDate As Date
            Public FlmAuditId As String
            ''' <summary>
            ''' A default record holds zero here.
            ''' </summary>
            Public FlmAuditTime As Integer

            ''' <summary>
            ''' Shared, so one scratch HPStruct serves all FIELD_LINK_MASK values rather than one
            ''' per record.
            ''' </summary>
            Private Shared sHPInt As HPStruct = Nothing

            ''' <summary>
            ''' Shared scratch QDBIStruct, with the same one-for-all rule as sHPInt.
            ''' </summary>
            Private Shared sQDBIInt As QDBIStruct = Nothing
        End Structure

#End Region

#End Region

#Region "Enums"

#End Region

#Region "Members and Variables"


#End Region

#Region "IO Tables"

#End Region

#Region "Public Methods:  Build/Alter Masterfiles"


#End Region

#Region "Public Methods:  Rest Data"


#End Region



#Region "Public Methods:  Masterfile Processing"

#End Region


#Region "Support Methods"


#End Region

    End Class
