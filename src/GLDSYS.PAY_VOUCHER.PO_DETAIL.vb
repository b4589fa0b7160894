' Converts two kinds of general-ledger record between .NET values and fixed-width character
' records, in a "QDBI" layout or in the layout the code calls MPE. PO_DETAIL keeps five private
' values. Its AsString pads each value into a shared layout structure and lets that structure
' marshal itself to one string, and its FromString runs the same path backwards to return a fresh
' PO_DETAIL. The layout structures do the byte work: AsString copies the structure into unmanaged
' memory and turns each byte into one character, and FromString writes the string out as ANSI
' bytes and reads the structure back from them. The format string is matched after trimming and
' upper-casing, and anything but QDBI takes the MPE branch.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
#Region " Partial Structures "
    Partial Public Structure PAY_VOUCHER
        Implements IMasterfileRetriever

#Region " Private "
        ''' <summary>
        ''' Fixed-width record layout in which each field is a Char array marshalled inline with
        ''' exactly SizeConst elements. The field order here is the order of the characters in the
        ''' record, so moving or resizing a field shifts every later offset. The widths add up to
        ''' 728 characters: for example, Acctclass1 to Acctclass4 take 50 each, and AuditTime closes
        ''' the record.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Batch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pv1099_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pv1099_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pv1099_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pv1099_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcctDesc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcctDesc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcctDesc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcctDesc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LocalUse() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SeparateCheckFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)> Friend DescRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Copies this structure into a freshly allocated unmanaged block sized by
            ''' Marshal.SizeOf, then reads the block back as bytes for ByteArrayToString, so the
            ''' string has one character per marshalled byte. The inner Finally frees the block even
            ''' when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim intPtr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch exc As Exception
                    ' The failure is shown in a message box and then rethrown as an
                    ' ApplicationException that carries the message and stack trace as text, so a
                    ' blocking dialog appears before the exception reaches the caller.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure decoded from str. Me only supplies the size and the runtime
            ''' type, and its own fields are left unchanged. The characters map to fields in
            ''' declaration order, so a string produced by AsString reads back field for field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi turns each character into one byte using the system ANSI
                    ' code page and adds a null terminator. PtrToStructure then reads SizeOf bytes
                    ' from that buffer, so a shorter str is first padded with spaces to one full
                    ' record.
                    Dim bte As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure returns the structure boxed as Object, so it is unboxed with
                    ' CType before being returned.
                    Dim obj As Object = Marshal.PtrToStructure(bte, Me.GetType)
                    Dim qdbiStruct As QDBIStruct = CType(obj, QDBIStruct)
                    Marshal.FreeHGlobal(bte)
                    FromString = qdbiStruct
                Catch exc As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result has exactly as many
            ''' characters as the array has bytes. For example, a SizeOf-byte record gives a
            ''' SizeOf-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString _
                (ByVal byteArray() As Byte) As String
                Try
                    ' The System.Text.UnicodeEncoding class will not work well for
                    ' ASCII characters represented as bytes with values > 127; that
                    ' is, UnicodeEncoding will not convert the byte > 127 to the
                    ' correct ASCII character.
                    Dim n As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a blank record of n spaces, where n is the marshalled
                    ' size of sQDBIInt, rather than an empty string.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), n)
                    Else
                        Dim s As String = ""
                        Dim b As Byte
                        For Each b In byteArray
                            ' Chr maps byte values 0 to 127 to the same ASCII character, while
                            ' values from 128 upward go through the current culture's ANSI code
                            ' page.
                            s = s & Chr(CInt(b)).ToString
                        Next
                        ByteArrayToString = s
                    End If
                Catch exc As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" becomes four bytes, unlike
            ''' the one-byte-per-character record the other conversions use.
            ''' </summary>
            Private Shared Function StringToByteArray _
                   (ByVal str As String) As Byte()
                Try
                    Dim temp As New System.Text.UnicodeEncoding
                    StringToByteArray = temp.GetBytes(str)
                Catch exc As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    Partial Public Structure PO_DETAIL
        Implements IMasterfileRetriever

#Region " Public "

        ''' <summary>
        ''' These caller-owned values are never read or written by AsString or FromString. A
        ''' PO_DETAIL built by FromString gets a new Tag object, an empty dictionary and IsDirty
        ''' False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'Add new line,31-Jul-2010
        Dim PodxAtLine As String
        ''' <summary>
        ''' Account class text, padded to 50 characters in the QDBI record and to 40 in the MPE
        ''' record.
        ''' </summary>
        Dim PodxAtAcctclass As String
        ''' <summary>
        ''' Stored in both layouts as a signed number encoded with the arguments 13 and 2; decoding
        ''' passes the same 2.
        ''' </summary>
        Dim PodxAtAmt As Double
        Dim PodxAtStat As String
        Dim PodxAtOvTrans As String

        ''' <summary>
        ''' The parameter is never read. Calling this constructor, as FromString does with Nothing,
        ''' is what gives Tag and ExtraData their instances, since a default-initialized PO_DETAIL
        ''' leaves both as Nothing.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared working records, one per layout, used by every PO_DETAIL value. AsString fills
        ''' the five fields of one of them before marshalling it, and FromString replaces it with
        ''' the decoded record, so its contents after any call are those of the last conversion in
        ''' that layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' This compares against "QDBI" after trimming and upper-casing, as AsString and
        ''' FromString do. Any other value, including Nothing, returns the MPE record size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size comes from the shared layout value and does not depend on any
                    ' PO_DETAIL instance.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Only the five private values reach the record. Nothing strings are written as spaces of
        ''' the field width, so a missing value and a blank one produce the same characters.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.PodxAtLine IsNot Nothing Then
                            ' PadRight fills up to the width but never shortens: "7" becomes "7"
                            ' plus three spaces, while a longer value is passed on at full length
                            ' together with the width 4.
                            .PodxAtLine = QSSHPNET.VBStrToHPStr(Me.PodxAtLine.PadRight(4), 4)
                        Else
                            .PodxAtLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.PodxAtAcctclass IsNot Nothing Then
                            ' The QDBI width is 50, ten more than the 40 used by the MPE branch
                            ' below.
                            .PodxAtAcctclass = QSSHPNET.VBStrToHPStr(Me.PodxAtAcctclass.PadRight(50), 50)
                        Else
                            .PodxAtAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' The 2 here is the same value FromString passes to QDBISignedNumToVar, so
                        ' the two must change together.
                        .PodxAtAmt = QSSHPNET.VarToQDBISignedNum(Me.PodxAtAmt, 13, 2)
                        If Me.PodxAtStat IsNot Nothing Then
                            .PodxAtStat = QSSHPNET.VBStrToHPStr(Me.PodxAtStat.PadRight(2), 2)
                        Else
                            .PodxAtStat = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PodxAtOvTrans IsNot Nothing Then
                            .PodxAtOvTrans = QSSHPNET.VBStrToHPStr(Me.PodxAtOvTrans.PadRight(1), 1)
                        Else
                            .PodxAtOvTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                    End With
                    ' The nested structure's AsString does the marshalling and returns one
                    ' character per byte of the record.
                    Return sQDBIInt.AsString()
                Catch exc As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else 'MPE
                Try
                    ' Follows the same steps as the QDBI branch on the MPE layout, except that
                    ' Acctclass is 40 wide and the amount goes through VarToHPSignedNum.
                    With sHPInt
                        If Me.PodxAtLine IsNot Nothing Then
                            .PodxAtLine = QSSHPNET.VBStrToHPStr(Me.PodxAtLine.PadRight(4), 4)
                        Else
                            .PodxAtLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.PodxAtAcctclass IsNot Nothing Then
                            .PodxAtAcctclass = QSSHPNET.VBStrToHPStr(Me.PodxAtAcctclass.PadRight(40), 40)
                        Else
                            .PodxAtAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        .PodxAtAmt = QSSHPNET.VarToHPSignedNum(Me.PodxAtAmt, 13, 2)
                        If Me.PodxAtStat IsNot Nothing Then
                            .PodxAtStat = QSSHPNET.VBStrToHPStr(Me.PodxAtStat.PadRight(2), 2)
                        Else
                            .PodxAtStat = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PodxAtOvTrans IsNot Nothing Then
                            .PodxAtOvTrans = QSSHPNET.VBStrToHPStr(Me.PodxAtOvTrans.PadRight(1), 1)
                        Else
                            .PodxAtOvTrans = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                    End With
                    Return sHPInt.AsString
                Catch exc As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Builds and returns a new PO_DETAIL from a record string without changing Me's own
        ''' values. The one-argument constructor gives d a new Tag and an empty ExtraData.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_DETAIL
            Try
                Dim d As New PO_DETAIL(Nothing)
                Dim dfs As String = Trim(UCase(DataFormatString))
                If dfs = "QDBI" Then
                    ' The layout's FromString returns a new record, and that record is stored into
                    ' the shared field before its arrays are read out.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each fixed-width Char array into a string of the field
                    ' width before HPStrToVBStr converts it.
                    d.PodxAtLine = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PodxAtLine))
                    d.PodxAtAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PodxAtAcctclass))
                    d.PodxAtAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PodxAtAmt), 2))
                    d.PodxAtStat = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PodxAtStat))
                    d.PodxAtOvTrans = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PodxAtOvTrans))
                Else
                    ' The MPE branch uses the same sequence, decoding from the shared HP layout
                    ' record instead.
                    sHPInt = sHPInt.FromString(str)
                    d.PodxAtLine = QSSHPNET.HPStrToVBStr(New String(sHPInt.PodxAtLine))
                    d.PodxAtAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.PodxAtAcctclass))
                    d.PodxAtAmt = QSSHPNET.HPSignedNumToVar(New String(sHPInt.PodxAtAmt), 2)
                    d.PodxAtStat = QSSHPNET.HPStrToVBStr(New String(sHPInt.PodxAtStat))
                    d.PodxAtOvTrans = QSSHPNET.HPStrToVBStr(New String(sHPInt.PodxAtOvTrans))
                End If
                Return d
            Catch exc As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_DETAIL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' obj is not read, so the record always comes from this value's own fields through
        ''' AsString.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the decoded PO_DETAIL boxed as IMasterfileRetriever, so the caller holds a copy
        ''' that is separate from Me.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

#End Region


End Class
