' Converts one rule-detail record between its field values and two fixed-width text layouts:
' "QDBI", or the HP layout used for any other format name, with the name trimmed and upper-cased
' first. Public AsString copies each field into the matching layout value (sQDBIInt or sHPInt),
' padding absent text with spaces, and that value's AsString marshals it into a single string.
' Public FromString reverses this: the layout's FromString marshals the text into fixed character
' arrays, and each array is converted back into a field of a new D_RULE_DETAIL. Both directions
' overwrite sQDBIInt or sHPInt, so each call leaves the last record built or read there.
' ObjectToString and StringToObject expose the same two conversions through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_RULE_DETAIL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width HP record layout. Each field is marshaled as an in-place character array of
        ''' exactly SizeConst elements, so the declaration order is the record's field order. The
        ''' widths add up to 104 characters (2+4+8+4+2+2+10+10+50+4+4+4), and changing any SizeConst
        ''' changes the offset of every later field.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RdtDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RdtRuleType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RdtRuleId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RdtRuleField As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RdtQualifier As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RdtOperator As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RdtLoValue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RdtHiValue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RdtParmData50 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RdtAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RdtAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RdtAuditTime As Char()

            ''' <summary>
            ''' Produces the record text by copying the marshaled struct into a byte buffer of
            ''' Marshal.SizeOf(Me) bytes. ByteArrayToString then maps each byte to one character, so
            ''' the string is as long as the marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Dim size As Integer = 0
                Dim b As Byte()
                Try
                    size = Marshal.SizeOf(Me)
                    ReDim b(Marshal.SizeOf(Me) - 1)
                    ' Unmanaged memory holds the marshaled image only while it is copied out; the
                    ' inner Finally releases it even if StructureToPtr or Copy throws.
                    Dim i As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, b, 0, size)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(b)

                Catch ex As Exception
                    ' Every Catch in this file follows this pattern: it shows a message box, then
                    ' throws an ApplicationException whose text carries the original message and
                    ' stack trace. Callers therefore only ever see ApplicationException, and the
                    ' original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads one record from the start of str, first padded with spaces to a full record of
            ''' GetSize characters if shorter. It returns a new structure and leaves Me unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' The record length comes from the marshaled layout. PadRight pads a short
                    ' input with spaces to that length, so missing trailing fields read as blanks.
                    ' A longer input is not cut, but only the first size characters are read into
                    ' the struct.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, which matches the one-byte-per-character reading in ByteArrayToString.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a new HPStruct from the buffer; Me.GetType supplies
                    ' the layout, and Me itself is not modified.
                    Dim hstruct As HPStruct = CType(Marshal.PtrToStructure(p, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(p)
                    Return hstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns raw record bytes into text with one character per byte. Chr maps each byte
            ''' through the current ANSI code page, so bytes above 127 depend on that code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim size As Integer = 0
                Try
                    ' The size is read before the Nothing check so that a missing buffer still
                    ' yields a full record of blanks instead of an empty string.
                    size = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Nothing produces a string of spaces exactly one HP record long.
                        Return New String(CType(Space(1), Char), size)
                    End If
                    Dim sbuf As New System.Text.StringBuilder
                    For Each bt As Byte In byteArray
                        sbuf.Append(Chr(bt))
                    Next
                    Return sbuf.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16 (UnicodeEncoding), which gives two bytes per character. This
            ''' differs from the one-byte-per-character mapping that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure   'HPStruct

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi "
        ''' also returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any value other than QDBI after trimming and upper-casing, including an empty string
            ' or Nothing, falls to the HP branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this record in the layout named by DataFormatString. Every text field is
        ''' padded on the right to its width, and a Nothing field becomes all spaces, so no layout
        ''' field is left unset. PadRight only lengthens text; a value longer than its width is
        ''' passed on unchanged, so any cutting happens in the QSSHPNET conversion.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim nformatstring As String = Trim(UCase(DataFormatString))
            If nformatstring = "QDBI" Then
                Try
                    With sQDBIInt
                        ' In QDBI the division number is three characters wide and goes through
                        ' InflateString with a "0" fill. FromString reverses this with
                        ' DeflateString back to two characters, while the HP layout keeps it two
                        ' wide.
                        If RdtDiNo IsNot Nothing Then .RdtDiNo = QSSHPNET.InflateString(RdtDiNo.PadRight(3), 3, "0", False)
                        If RdtDiNo Is Nothing Then .RdtDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Example: RdtRuleType "AB" becomes "AB  " (two trailing spaces) before
                        ' VBStrToHPStr is applied for width 4.
                        If RdtRuleType IsNot Nothing Then .RdtRuleType = QSSHPNET.VBStrToHPStr(RdtRuleType.PadRight(4), 4)
                        If RdtRuleType Is Nothing Then .RdtRuleType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If RdtRuleId IsNot Nothing Then .RdtRuleId = QSSHPNET.VBStrToHPStr(RdtRuleId.PadRight(8), 8)
                        If RdtRuleId Is Nothing Then .RdtRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If RdtRuleField IsNot Nothing Then .RdtRuleField = QSSHPNET.VBStrToHPStr(RdtRuleField.PadRight(4), 4)
                        If RdtRuleField Is Nothing Then .RdtRuleField = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If RdtQualifier IsNot Nothing Then .RdtQualifier = QSSHPNET.VBStrToHPStr(RdtQualifier.PadRight(2), 2)
                        If RdtQualifier Is Nothing Then .RdtQualifier = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RdtOperator IsNot Nothing Then .RdtOperator = QSSHPNET.VBStrToHPStr(RdtOperator.PadRight(2), 2)
                        If RdtOperator Is Nothing Then .RdtOperator = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RdtLoValue IsNot Nothing Then .RdtLoValue = QSSHPNET.VBStrToHPStr(RdtLoValue.PadRight(10), 10)
                        If RdtLoValue Is Nothing Then .RdtLoValue = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If RdtHiValue IsNot Nothing Then .RdtHiValue = QSSHPNET.VBStrToHPStr(RdtHiValue.PadRight(10), 10)
                        If RdtHiValue Is Nothing Then .RdtHiValue = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If RdtParmData50 IsNot Nothing Then .RdtParmData50 = QSSHPNET.VBStrToHPStr(RdtParmData50.PadRight(50), 50)
                        If RdtParmData50 Is Nothing Then .RdtParmData50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' The audit id gets eight characters in QDBI but only four in the HP
                        ' branch below, so the same value can be cut differently depending on the
                        ' format.
                        If RdtAuditId IsNot Nothing Then .RdtAuditId = QSSHPNET.VBStrToHPStr(RdtAuditId.PadRight(8), 8)
                        If RdtAuditId Is Nothing Then .RdtAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The audit date and time are written as unsigned numeric text here, while
                        ' the HP branch uses the COMP conversions. FromString reads each layout
                        ' back with the matching inverse.
                        .RdtAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RdtAuditDate)
                        .RdtAuditTime = QSSHPNET.VarToHPUnsignedNum(RdtAuditTime, 8, 0)
                    End With
                    ' The record is built from the sQDBIInt value just filled in, so the text
                    ' returned always reflects the fields as they were at this call.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' HP branch: the same field order and widths as HPStruct, with RdtDiNo as
                    ' plain two-character text instead of the inflated QDBI form.
                    With sHPInt
                        If RdtDiNo IsNot Nothing Then .RdtDiNo = QSSHPNET.VBStrToHPStr(RdtDiNo.PadRight(2), 2)
                        If RdtDiNo Is Nothing Then .RdtDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RdtRuleType IsNot Nothing Then .RdtRuleType = QSSHPNET.VBStrToHPStr(RdtRuleType.PadRight(4), 4)
                        If RdtRuleType Is Nothing Then .RdtRuleType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If RdtRuleId IsNot Nothing Then .RdtRuleId = QSSHPNET.VBStrToHPStr(RdtRuleId.PadRight(8), 8)
                        If RdtRuleId Is Nothing Then .RdtRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If RdtRuleField IsNot Nothing Then .RdtRuleField = QSSHPNET.VBStrToHPStr(RdtRuleField.PadRight(4), 4)
                        If RdtRuleField Is Nothing Then .RdtRuleField = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If RdtQualifier IsNot Nothing Then .RdtQualifier = QSSHPNET.VBStrToHPStr(RdtQualifier.PadRight(2), 2)
                        If RdtQualifier Is Nothing Then .RdtQualifier = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RdtOperator IsNot Nothing Then .RdtOperator = QSSHPNET.VBStrToHPStr(RdtOperator.PadRight(2), 2)
                        If RdtOperator Is Nothing Then .RdtOperator = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RdtLoValue IsNot Nothing Then .RdtLoValue = QSSHPNET.VBStrToHPStr(RdtLoValue.PadRight(10), 10)
                        If RdtLoValue Is Nothing Then .RdtLoValue = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If RdtHiValue IsNot Nothing Then .RdtHiValue = QSSHPNET.VBStrToHPStr(RdtHiValue.PadRight(10), 10)
                        If RdtHiValue Is Nothing Then .RdtHiValue = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If RdtParmData50 IsNot Nothing Then .RdtParmData50 = QSSHPNET.VBStrToHPStr(RdtParmData50.PadRight(50), 50)
                        If RdtParmData50 Is Nothing Then .RdtParmData50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If RdtAuditId IsNot Nothing Then .RdtAuditId = QSSHPNET.VBStrToHPStr(RdtAuditId.PadRight(4), 4)
                        If RdtAuditId Is Nothing Then .RdtAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' Date and time go through the COMP conversions. The arguments 8 and 0 for
                        ' the time are the same ones the QDBI branch passes to its unsigned
                        ' numeric conversion.
                        .RdtAuditDate = QSSHPNET.VBDateToCOMP(RdtAuditDate)
                        .RdtAuditTime = QSSHPNET.VarToCOMP(RdtAuditTime, 8, 0)
                    End With
                    ' HPStruct.AsString marshals sHPInt as it now stands, so the string always
                    ' reflects the fields assigned just above.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses one record in the named layout into a new D_RULE_DETAIL and returns it. The
        ''' fields of Me are not changed, but sQDBIInt or sHPInt is replaced by the parsed layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RULE_DETAIL
            Try
                ' The result starts from a separate instance, so any field not assigned below
                ' keeps whatever that constructor sets.
                Dim dbstruct As New D_RULE_DETAIL(Nothing)
                Dim nformatstring As String = Trim(UCase(DataFormatString))
                If nformatstring = "QDBI" Then
                    ' The layout's FromString pads a short input with spaces, so a truncated
                    ' record yields blank trailing fields instead of failing on the marshal.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString brings the three-character QDBI division number back to two
                    ' characters, using the same "0" fill that InflateString added in AsString.
                    dbstruct.RdtDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RdtDiNo), 2, "0", True)
                    dbstruct.RdtRuleType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtRuleType))
                    dbstruct.RdtRuleId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtRuleId))
                    dbstruct.RdtRuleField = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtRuleField))
                    dbstruct.RdtQualifier = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtQualifier))
                    dbstruct.RdtOperator = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtOperator))
                    dbstruct.RdtLoValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtLoValue))
                    dbstruct.RdtHiValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtHiValue))
                    dbstruct.RdtParmData50 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtParmData50))
                    dbstruct.RdtAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RdtAuditId))
                    dbstruct.RdtAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RdtAuditDate))
                    ' The time is converted to Integer with CInt. A value that does not fit in an
                    ' Integer throws, and that error is rethrown as an ApplicationException.
                    dbstruct.RdtAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RdtAuditTime)))
                Else
                    ' For any non-QDBI name the record is read as HPStruct, with each fixed array
                    ' turned back into a String before conversion.
                    sHPInt = sHPInt.FromString(str)
                    dbstruct.RdtDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtDiNo))
                    dbstruct.RdtRuleType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtRuleType))
                    dbstruct.RdtRuleId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtRuleId))
                    dbstruct.RdtRuleField = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtRuleField))
                    dbstruct.RdtQualifier = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtQualifier))
                    dbstruct.RdtOperator = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtOperator))
                    dbstruct.RdtLoValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtLoValue))
                    dbstruct.RdtHiValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtHiValue))
                    dbstruct.RdtParmData50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtParmData50))
                    dbstruct.RdtAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RdtAuditId))
                    ' The COMP readers mirror VBDateToCOMP and VarToCOMP used in AsString, so an
                    ' HP record read back from AsString keeps the same date and time.
                    dbstruct.RdtAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RdtAuditDate))
                    dbstruct.RdtAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.RdtAuditTime)))
                End If
                Return dbstruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_RULE_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the string is always built from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record parsed from str, boxed as IMasterfileRetriever. Me keeps its field
        ''' values, so callers must use the returned object.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure   'D_RULE_DETAIL

End Class
