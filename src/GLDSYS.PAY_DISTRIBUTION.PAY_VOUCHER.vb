' Converts pay distribution records between fixed-width text and the PAY_DISTRIBUTION structure. A
' format name picks the byte layout: "QDBI", or the HP layout for any other name. The public
' FromString copies the text into unmanaged memory and overlays HPStruct or QDBIStruct on it with
' PtrToStructure. It keeps the parsed layout in sHPInt or sQDBIInt, then turns each fixed-width
' field into a typed value with the imported conversion helpers. The nested AsString methods go
' the other way, marshaling a layout back to bytes and one character per byte, while PAY_VOUCHER
' holds voucher fields, allocates its arrays in its constructor and reports record width per
' format through GetSize.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS
    Partial Public Structure PAY_DISTRIBUTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed 88-byte HP record layout. Each field is a ByValArray of one-byte ANSI characters
        ''' laid out in declaration order with no gaps, so offsets are running sums of the SizeConst
        ''' values: Acctclass starts at byte 14 (8+2+4) and Amount at byte 54 (14+40). Changing any
        ''' SizeConst or the field order shifts every later field and the total width.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend [Class]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LiabFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            ''' <summary>
            ''' Returns the record as one string of exactly 88 characters. The structure is
            ''' marshaled into a temporary unmanaged buffer of its own size, the bytes are copied
            ''' into a managed array, and ByteArrayToString maps each byte to one character. The
            ''' Finally frees the buffer even when marshaling or copying throws.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim intsize As Integer = Marshal.SizeOf(Of HPStruct)(Me)
                    Dim arr(Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intsize)
                    Try
                        Marshal.StructureToPtr(Of HPStruct)(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, intsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every failure is first shown in a message box and then rethrown as an
                    ' ApplicationException. Its text carries the original message and stack trace,
                    ' so callers catch ApplicationException, not the original exception type.
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me is used only to name the type and its
            ''' size, so the value this is called on is left unchanged. The characters become bytes
            ''' in the system ANSI code page, and a string longer than 88 characters contributes
            ''' only its first 88.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PAY_DISTRIBUTION.HPStruct
                Try
                    Dim intsize As Integer = Marshal.SizeOf(Of HPStruct)(Me)
                    ' A shorter string is first padded with spaces to the 88 characters of this
                    ' layout, because PtrToStructure copies the full structure size from the
                    ' buffer whatever the string's length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure fills the char arrays in field order from the buffer: the
                    ' first 8 characters become WrNo, the next 2 DiNo, the next 4 DatePaid, and so
                    ' on through AuditTime at bytes 84 to 87.
                    Dim retVal As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Appends the character Chr gives for each byte, so the result has one character per
            ''' byte and a zero byte stays in the string as a null character instead of ending it. A
            ''' Nothing array instead yields blanks of the layout's width, 88 spaces here, so
            ''' callers still receive a full-width record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim ss As New StringBuilder
                    For Each b As Byte In byteArray
                        ss.Append(Chr(b))
                    Next
                    Return ss.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 little-endian at two bytes per
            ''' character. An 88-character record therefore gives 176 bytes, unlike the one byte per
            ''' character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Encoding = New UnicodeEncoding

                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Fixed 125-byte QDBI layout with the same thirteen fields as HPStruct, in the same order.
        ''' Several fields are wider: DiNo is 3 characters, both dates 8, Acctclass 50, Amount 16,
        ''' YrNo 4, and each audit field 8. Offsets are running sums, so Amount starts at byte 69
        ''' (8+3+8+50).
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend [Class]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LiabFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
            ''' <summary>
            ''' Same marshal, copy and map steps as HPStruct.AsString, giving a string of exactly
            ''' 125 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim intsize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    Dim arr(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intsize)
                    Try
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, intsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a QDBI record the same way as HPStruct.FromString. Only the first 125
            ''' characters are read, and the value this is called on is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PAY_DISTRIBUTION.QDBIStruct
                Try
                    Dim intsize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' As in the HP layout, a shorter string is first padded with spaces to the 125
                    ' characters this layout spans, because PtrToStructure copies the full
                    ' structure size from the buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim retVal As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The blank fallback for a Nothing array is 125 spaces, the QDBI record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim ss As New StringBuilder
                    For Each b As Byte In byteArray
                        ss.Append(Chr(b))
                    Next
                    Return ss.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 like the HP version, two bytes per character, so a 125-character
            ''' record gives 250 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Encoding = New UnicodeEncoding

                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Parses one record in the named format into a new PAY_DISTRIBUTION. The name is trimmed
        ''' and upper-cased, so "qdbi " selects QDBI. Every other value, an empty one included,
        ''' falls to the HP layout, so a misspelt name is read as HP instead of being rejected. Each
        ''' raw char array becomes a String through New String and goes to a helper chosen per field
        ''' and per format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PAY_DISTRIBUTION
            Try
                Dim retval As New PAY_DISTRIBUTION(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout goes into sQDBIInt instead of a local variable, so it
                        ' stays there after this call until the next QDBI parse replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        retval.WrNo = HPStrToVBStr(New String(sQDBIInt.WrNo))
                        ' QDBI stores DiNo in 3 characters against HP's 2. This branch passes it
                        ' to DeflateString with 2, "0" and True, while the HP branch copies its 2
                        ' characters as text.
                        retval.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        retval.DatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                        retval.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        ' QDBI amounts are 16 characters read by QDBISignedNumToVar with 2 as the
                        ' second argument. HP amounts are 8 bytes passed to COMP3ToVar instead.
                        retval.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
                        retval.Flag = HPStrToVBStr(New String(sQDBIInt.Flag))
                        retval.[Class] = HPStrToVBStr(New String(sQDBIInt.[Class]))
                        ' Only QDBI keeps a 4-character year, converted by QDBIYearToVBStr with
                        ' "XX" as the second argument. The HP branch copies its 2-character year
                        ' through HPStrToVBStr.
                        retval.YrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                        retval.LiabFlag = HPStrToVBStr(New String(sQDBIInt.LiabFlag))
                        retval.PostingCtl = HPStrToVBStr(New String(sQDBIInt.PostingCtl))
                        retval.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        retval.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' AuditTime is read from 8 characters by HPUnsignedNumToVar here, and from
                        ' 4 bytes by COMPToVar in the HP branch, both with 0 as the last argument.
                        retval.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    ' HP branch: both dates are 4-byte fields passed to COMPToVBDate, the amount
                    ' an 8-byte field passed to COMP3ToVar with 13 and 2, and the remaining text
                    ' fields go through HPStrToVBStr.
                    Case Else
                        sHPInt = sHPInt.FromString(str)

                        retval.WrNo = HPStrToVBStr(New String(sHPInt.WrNo))
                        retval.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        retval.DatePaid = COMPToVBDate(New String(sHPInt.DatePaid))
                        retval.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                        retval.Amount = COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                        retval.Flag = HPStrToVBStr(New String(sHPInt.Flag))
                        retval.[Class] = HPStrToVBStr(New String(sHPInt.[Class]))
                        retval.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                        retval.LiabFlag = HPStrToVBStr(New String(sHPInt.LiabFlag))
                        retval.PostingCtl = HPStrToVBStr(New String(sHPInt.PostingCtl))
                        retval.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        retval.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        retval.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                Return retval
            Catch ex As Exception
                ' As in the nested methods, the error is shown and then rethrown as
                ' ApplicationException. A failure in any single field conversion aborts the whole
                ' record, so no partly filled PAY_DISTRIBUTION is returned.
                MsgBox("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "PAY_DISTRIBUTION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Routes the interface's text conversion to AsString on this structure, passing the format
        ''' name through unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed PAY_DISTRIBUTION boxed as the interface. Because it is a structure,
        ''' the caller holds a boxed copy, and changes made through that reference do not reach any
        ''' other variable.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Public Structure PAY_VOUCHER : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Voucher fields start at their type defaults: Nothing for strings, objects and arrays,
        ''' zero for numbers, and Date.MinValue for dates. Only the Sub New below allocates Tag,
        ''' ExtraData and the arrays.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DateEnt As Date
        Public DatePaid As Date
        Public WrNo As String
        Public InvDate As Date
        Public InvNo As String
        Public VeNo As String
        Public Acctclass1 As String
        Public Amount1 As Double
        Public Acctclass2 As String
        Public Amount2 As Double
        Public Acctclass3 As String
        Public Amount3 As Double
        Public Acctclass4 As String
        Public Amount4 As Double
        Public Batch As Integer
        Public Flag As String
        Public Hold As String
        Public TransSeq As String
        ''' <summary>
        ''' Sub New allocates each ArraySize(3) field as New T(3) {}. In Visual Basic that gives
        ''' upper bound 3 and so four elements, indices 0 to 3.
        ''' </summary>
        <ArraySize(3)> Public UFlag() As String
        <ArraySize(3)> Public UTrate() As Double
        <ArraySize(3)> Public UAmount() As Double
        Public UOb41 As String
        Public UOb21 As String
        Public UOb42 As String
        Public UOb22 As String
        Public UOb43 As String
        Public UOb23 As String
        Public UOb44 As String
        Public UOb24 As String
        <ArraySize(3)> Public Pv1099() As String
        Public DiscountPct As Double
        <ArraySize(3)> Public OverrideTrans() As String
        <ArraySize(3)> Public Velposted() As String
        <ArraySize(3)> Public DiscountFlag() As String
        <ArraySize(3)> Public AcctDesc() As String
        Public ViDi As String
        Public ViVe As String
        Public ViInv As String
        Public VeAddrNo As String
        Public LocalUse As String
        Public SeparateCheckFlag As String
        Public PaymentDueDate As Date
        Public XDdStatus As String
        Public XDdAuditId As String
        Public XDdAuditDate As Date
        Public XDdAuditTime As Integer
        Public DescRfu As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' These are shared by every PAY_VOUCHER value. Here they are only passed to
        ''' Marshal.SizeOf, whose result depends on the layout type, not on the field contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the argument only
        ''' selects this constructor and its value is never read. A PAY_VOUCHER made with New
        ''' PAY_VOUCHER() skips this code and keeps Nothing in Tag, ExtraData and every array field.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            UFlag = New String(3) {}
            UTrate = New Double(3) {}
            UAmount = New Double(3) {}
            Pv1099 = New String(3) {}
            OverrideTrans = New String(3) {}
            Velposted = New String(3) {}
            DiscountFlag = New String(3) {}
            AcctDesc = New String(3) {}
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of one record: the QDBI layout for "QDBI", and the HP
        ''' layout for any other name, an empty one included. This matches the fallback in
        ''' PAY_DISTRIBUTION.FromString.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like PAY_DISTRIBUTION.FromString, this trims and upper-cases the name before
            ' comparing, so "qdbi" or "QDBI " also returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The message names GetSizeQDBI here and GetSizeMPE in the other branch, so
                    ' the failing branch can be told apart. As elsewhere, the error is shown and
                    ' then rethrown as ApplicationException.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "PAY_VOUCHER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "PAY_VOUCHER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "PAY_VOUCHER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "PAY_VOUCHER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
