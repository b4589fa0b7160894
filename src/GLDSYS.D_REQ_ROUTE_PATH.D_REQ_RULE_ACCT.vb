' Converts account-rule records between public .NET fields and two fixed-width character layouts,
' chosen by a format string: "QDBI" picks a 91-character layout and any other value picks a
' 68-character HP layout. On the way out, AsString encodes each field through the QSSHPNET helpers
' into one of two shared layout structures, marshals that structure into unmanaged memory and
' turns each byte back into one character. On the way in, FromString pads the text, copies it to
' unmanaged memory as ANSI, reads the layout back with PtrToStructure and decodes each column into
' a newly built record. The two layout instances are Shared, so every call on any record
' overwrites the same scratch state. Each failure is shown in a message box and then rethrown as
' an ApplicationException.
Partial Public Class GLDSYS
    Partial Public Structure D_REQ_ROUTE_PATH : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structures"
#Region "Internal"
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the result has exactly one character
            ''' per byte, and values from 128 to 255 go through the current ANSI code page. A null
            ''' array instead yields a string of spaces as long as Marshal.SizeOf reports for
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)

                    Dim sb As New System.Text.StringBuilder
                    For Each singleByte In byteArray
                        sb.Append(Chr(singleByte))
                    Next
                    Return sb.ToString
                Catch ex As System.Exception
                    ' The error appears first in a blocking message box, then is rethrown as an
                    ' ApplicationException whose message carries the original text and stack trace
                    ' as plain text; every catch block in this file follows this same two-step
                    ' pattern.
                    Global.Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian without a byte-order mark, so the array is twice as
            ''' long as str: "AB" gives four bytes. A null str makes GetBytes throw, which lands in
            ''' the catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ROUTE_PATH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region
    End Structure

    Partial Public Structure D_REQ_RULE_ACCT : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this one
        ''' takes an unused argument to get Tag and ExtraData created. A record declared as Dim r As
        ''' D_REQ_RULE_ACCT, without calling it, leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            'constructor to allow publicly exposed data to be autoinited
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Like AsString and FromString, this trims and upper-cases the format before comparing,
        ''' so "qdbi" or " QDBI" get the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other format, including an empty string or Nothing (which Visual Basic compares
            ' equal to an empty string), falls to the HP branch. GetSize therefore returns 91 for
            ' QDBI and 68 otherwise, the sums of the SizeConst widths in QDBIStruct and HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the shared layout chosen by the format column by column, then returns its
        ''' marshalled text, whose length equals GetSize for the same format. The record's own
        ''' fields are only read, never changed.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))
            If sDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A null string is replaced by spaces of the column width, so a null and
                        ' an all-blank value encode identically. PadRight widens a short value but
                        ' passes a longer one on at its full length.
                        If RqraDiRule IsNot Nothing Then
                            ' The public rule code is two characters wide but the QDBI column
                            ' holds three, so it goes through InflateString with width 3 and "0"
                            ' as the fill argument; FromString reverses this with DeflateString
                            ' back to width 2.
                            .RqraDiRule = TELTANORNetBase.QSSHPNET.InflateString(RqraDiRule.PadRight(3), 3, "0", False) 'char(3)
                        Else
                            .RqraDiRule = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False) 'char(3)
                        End If
                        If RqraRule IsNot Nothing Then
                            .RqraRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraRule.PadRight(12), 12) 'char(12)
                        Else
                            .RqraRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12) 'char(12)
                        End If
                        If RqraAcctSeq IsNot Nothing Then
                            .RqraAcctSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAcctSeq.PadRight(2), 2) 'char(2)
                        Else
                            .RqraAcctSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2) 'char(2)
                        End If
                        If RqraAcctclass IsNot Nothing Then
                            ' QDBI gives the account class 50 characters against 40 in the HP
                            ' layout. For example, "CASH" becomes "CASH" plus 46 spaces here and
                            ' "CASH" plus 36 spaces in the HP branch.
                            .RqraAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAcctclass.PadRight(50), 50) 'char(50)
                        Else
                            .RqraAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50) 'char(50)
                        End If
                        ' Audit date and time become eight-character unsigned numeric columns
                        ' here, while the HP branch writes them as four-character computational
                        ' columns. RqraAuditDate is a Date and RqraAuditTime an Integer, so
                        ' neither has a null case to guard.
                        .RqraAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RqraAuditDate) 'char(8)
                        .RqraAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(RqraAuditTime, 8, 0) 'char(8)
                        If RqraAuditId IsNot Nothing Then
                            ' The audit id column is eight characters wide in QDBI and four in HP,
                            ' so the same id is padded to different widths depending on the
                            ' format.
                            .RqraAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAuditId.PadRight(8), 8) 'char(8)
                        Else
                            .RqraAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8) 'char(8)
                        End If
                        ' Returns from inside the With block: sQDBIInt.AsString marshals the
                        ' shared structure just filled. Its content holds this call's values only
                        ' until the next AsString or FromString on any record.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every format other than QDBI lands here and produces the 68-character HP layout.
                Try
                    With sHPInt
                        If RqraDiRule IsNot Nothing Then
                            ' Unlike the QDBI branch, there is no inflation here: the
                            ' two-character rule code maps straight onto the two-character HP
                            ' column.
                            .RqraDiRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraDiRule.PadRight(2), 2) 'char(2)
                        Else
                            .RqraDiRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2) 'char(2)
                        End If
                        If RqraRule IsNot Nothing Then
                            .RqraRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraRule.PadRight(12), 12) 'char(12)
                        Else
                            .RqraRule = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12) 'char(12)
                        End If
                        If RqraAcctSeq IsNot Nothing Then
                            .RqraAcctSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAcctSeq.PadRight(2), 2) 'char(2)
                        Else
                            .RqraAcctSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2) 'char(2)
                        End If
                        If RqraAcctclass IsNot Nothing Then
                            .RqraAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAcctclass.PadRight(40), 40) 'char(40)
                        Else
                            .RqraAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40) 'char(40)
                        End If
                        ' VBDateToCOMP and VarToCOMP write date and time into the four-character
                        ' computational columns of HPStruct.
                        .RqraAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(RqraAuditDate) 'computational(4)
                        .RqraAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(RqraAuditTime, 8, 0) 'computational(4)
                        If RqraAuditId IsNot Nothing Then
                            .RqraAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqraAuditId.PadRight(4), 4) 'char(4)
                        Else
                            .RqraAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4) 'char(4)
                        End If
                        Return sHPInt.AsString
                    End With
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Although an instance method, it ignores this record's fields. It parses str into the
        ''' shared layout for the format, then decodes every column into a newly constructed record,
        ''' so callers must use the return value. That new record comes from the dummy-argument
        ''' constructor, giving it a fresh Tag, an empty ExtraData and IsDirty False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GLDSYS.D_REQ_RULE_ACCT
            Try
                Dim record As New GLDSYS.D_REQ_RULE_ACCT("New") 'calls the "constructor" as a shared
                Dim sDataFormatString As String = Trim(UCase(DataFormatString))
                If sDataFormatString = "QDBI" Then
                    ' Replaces the shared sQDBIInt with the parsed text before reading it back.
                    ' Because AsString fills the same instance, the two must not run at once on
                    ' different threads.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Reverses the three-to-two widening done in AsString; True is passed here
                    ' where AsString passed False to InflateString.
                    record.RqraDiRule = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RqraDiRule, 2, "0", True)
                    record.RqraRule = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RqraRule)
                    record.RqraAcctSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RqraAcctSeq)
                    record.RqraAcctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RqraAcctclass)
                    ' The unsigned numeric columns turn back into a Date and an Integer; the 0
                    ' given for the time matches the 0 passed when encoding.
                    record.RqraAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqraAuditDate)
                    record.RqraAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RqraAuditTime, 0)
                    record.RqraAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RqraAuditId)
                Else
                    ' Same decode over the 68-character HP layout, using the COMP converters for
                    ' date and time and no deflation of the rule code.
                    sHPInt = sHPInt.FromString(str)
                    record.RqraDiRule = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RqraDiRule)
                    record.RqraRule = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RqraRule)
                    record.RqraAcctSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RqraAcctSeq)
                    record.RqraAcctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RqraAcctclass)
                    record.RqraAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.RqraAuditDate)
                    record.RqraAuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.RqraAuditTime, 0)
                    record.RqraAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RqraAuditId)
                End If
                Return record
            Catch ex As System.Exception
                Global.Microsoft.VisualBasic.MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read; the string always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new record built by FromString; this instance is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "Externally Set Properties"
        ''' <summary>
        ''' No conversion method reads or writes Tag, ExtraData or IsDirty. They pass through
        ''' AsString untouched, and FromString hands back a record with a fresh Tag and an empty
        ''' ExtraData.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region
#Region "Structures"
        ''' <summary>
        ''' Mirrors the 68-character HP record as seven Char arrays with SizeConst widths 2, 12, 2,
        ''' 40, 4, 4 and 4, one byte per character. Declaration order fixes column order in the
        ''' text, so reordering these fields changes the format.
        ''' </summary>
        Private Structure HPStruct
            'char structure for HP3000
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqraDiRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqraRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqraAcctSeq() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend RqraAcctclass() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqraAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqraAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqraAuditId() As Char
            ''' <summary>
            ''' Copies the structure into freshly allocated unmanaged memory with StructureToPtr,
            ''' copies those bytes into a managed array of the same size and turns them into text
            ''' with ByteArrayToString. The Finally block frees the memory even when marshalling
            ''' throws.
            ''' </summary>
            Friend Function AsString() As String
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
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads the layout back from text. A longer str is copied whole, but PtrToStructure
            ''' reads only the first size bytes, so characters past the layout are ignored. The copy
            ''' uses the system ANSI code page, so characters outside it do not come back unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As GLDSYS.D_REQ_RULE_ACCT.HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str IsNot Nothing, str.PadRight(size), Nothing))
                    ' PtrToStructure reads the full layout size from the ANSI copy of str, so str
                    ' is padded with spaces to the whole HP layout of 68 characters.
                    Dim hpRecord As GLDSYS.D_REQ_RULE_ACCT.HPStruct = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return hpRecord
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same byte-per-character mapping as the QDBI helper, but sized from sHPInt, so a null
            ''' array yields 68 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), size)
                    Dim sb As New System.Text.StringBuilder
                    For Each singleByte In byteArray
                        sb.Append(Chr(singleByte))
                    Next
                    Return sb.ToString
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as the other helper: two bytes per character, and a null str
            ''' throws.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Mirrors the 91-character QDBI record with SizeConst widths 3, 12, 2, 50, 8, 8 and 8.
            ''' As in HPStruct, declaration order fixes the column order, so moving a field shifts
            ''' every column after it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RqraDiRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqraRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqraAcctSeq() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RqraAcctclass() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqraAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqraAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqraAuditId() As Char
            ''' <summary>
            ''' Same marshalling steps as HPStruct.AsString, producing one character for each byte
            ''' of the 91-byte layout.
            ''' </summary>
            Friend Function AsString() As String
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
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses text into a new QDBIStruct without changing this one; the public FromString
            ''' assigns the result back to sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As GLDSYS.D_REQ_RULE_ACCT.QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the full layout size from the ANSI copy of str, so a
                    ' shorter str is padded with spaces above to the whole 91-character QDBI layout.
                    Dim q As GLDSYS.D_REQ_RULE_ACCT.QDBIStruct = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return q
                Catch ex As System.Exception
                    Global.Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
        ''' <summary>
        ''' Shared scratch layouts used by every record of this type. AsString sets all seven fields
        ''' before marshalling and FromString replaces the whole structure, so no value carries over
        ''' between calls that finish one after another.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' FromString fills all seven public fields and AsString reads all seven, whichever format
        ''' is chosen; the trailing width notes match the HP layout.
        ''' </summary>
        Public RqraDiRule As String 'char(2)
        Public RqraRule As String 'char(12)
        Public RqraAcctSeq As String 'char(2)
        Public RqraAcctclass As String 'char(40)
        Public RqraAuditDate As Date 'char(8)
        Public RqraAuditTime As Integer 'char(8)
        Public RqraAuditId As String 'char(4)
    End Structure
End Class
