' Converts an M_REQ_RULE record between its public fields and one of two fixed-width text layouts:
' a 129-character layout for the format name "QDBI" and a 116-character host layout for any other
' name. On the way out, the public AsString fills one of two shared marshalling structures from
' the fields, using spaces for any text field that is Nothing. That structure's own AsString then
' turns its bytes into a string with one character per byte. FromString runs the reverse path: the
' structure's FromString parses the text into the shared structure, and the QSSHPNET helpers turn
' each fixed slot back into a string, Date or Integer on a new M_REQ_RULE. ObjectToString and
' StringToObject expose these two paths through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure M_REQ_RULE
        Implements IMasterfileRetriever

#Region "Structures"

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The SizeConst widths set the record layout in declaration order:
            ''' 3+12+30+8+1+1+1+49+8+8+8 = 129 characters, one byte each when marshalled, which is
            ''' the size GetSize reports for "QDBI".
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqrlDiRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqrlRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqrlName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrlNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvaluate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvaluateAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvalAcctFields() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=49)> Friend RqrlRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrlAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrlAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrlAuditId() As Char

        End Structure

        ''' <summary>
        ''' The host layout has the same field order as the QDBI layout but narrower slots: a
        ''' 2-character DiRule and 4-character audit fields, giving 2+12+30+8+1+1+1+49+4+4+4 = 116
        ''' characters.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqrlDiRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqrlRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqrlName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqrlNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvaluate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvaluateAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqrlEvalAcctFields() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=49)> Friend RqrlRfu() As Char
            ''' <summary>
            ''' These three audit slots are filled by the COMP conversion helpers in the public
            ''' AsString rather than the unsigned-number helpers used for the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqrlAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqrlAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqrlAuditId() As Char

#Region "Utilities"

            ''' <summary>
            ''' Serializes the structure's current field contents by marshalling it into unmanaged
            ''' memory and reading that block back as bytes, so the string follows the declared
            ''' field order and widths exactly.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' Marshal.SizeOf gives the unmanaged size of 116 bytes here; the byte array
                    ' and the allocation both use it, so Copy reads exactly the marshalled record.
                    Dim lsize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytearray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lsize)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, bytearray, 0, lsize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(bytearray)

                Catch ex As Exception
                    ' Each method here shows the error in a message box and then rethrows it as an
                    ' ApplicationException carrying the original message and stack trace, so
                    ' callers still see the failure after the user does.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Only the type and marshalled size of Me are used; the parsed fields come back in a
            ''' new HPStruct value, and the caller decides where to store it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim hpsize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding to the record size guarantees that the ANSI buffer holds at least as
                    ' many bytes as PtrToStructure will read; a 10-character input, for example,
                    ' gets 106 trailing spaces.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(hpsize))
                    ' PtrToStructure reads only the first hpsize bytes, so characters past
                    ' position 116 in a longer input are ignored.
                    Dim result As HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width comes from the shared host instance, so a Nothing array yields a
                    ' blank record of the full 116 characters.
                    Dim hpsize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), hpsize)
                    End If
                    Dim tempstr As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes one character through Chr, so the result has exactly
                        ' as many characters as there are bytes, and slot positions are preserved.
                        tempstr &= Chr(b).ToString
                    Next
                    Return tempstr

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 encoding gives two bytes per character, so "AB" becomes four bytes;
                    ' this differs from the one-byte-per-character layout the other methods use.
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

#End Region

        End Structure

#End Region

        ''' <summary>
        ''' Returns the fixed record length in characters for the named layout. Any name other than
        ''' "QDBI", after trimming and ignoring case, gives the host size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim size As Integer
            ' Trimmed and upper-cased before comparing, as in AsString and FromString. For
            ' example, " qdbi" returns the database size of 129.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size is measured on the shared QDBI instance, so it reflects the
                    ' declared layout and not any record data.
                    size = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The host branch measures the shared host instance, giving 116 for any name
                    ' other than "QDBI".
                    size = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            Return size
        End Function

        ''' <summary>
        ''' Tag and ExtraData are created by the constructor and are not part of either text layout,
        ''' so FromString results always carry fresh, empty ones.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' RqrlDiRule is written to 3 characters in the QDBI layout and to 2 characters in the host
        ''' layout.
        ''' </summary>
        Public RqrlDiRule As String
        Public RqrlRule As String
        Public RqrlName As String
        Public RqrlNameAbbr As String
        Public RqrlEvaluate As String
        Public RqrlEvaluateAcct As String
        Public RqrlEvalAcctFields As String
        Public RqrlRfu As String
        ''' <summary>
        ''' RqrlAuditDate and RqrlAuditTime are the only non-string fields; the QSSHPNET helpers
        ''' convert them to and from numeric text in both layouts.
        ''' </summary>
        Public RqrlAuditDate As Date
        Public RqrlAuditTime As Integer
        ''' <summary>
        ''' RqrlAuditId gets an 8-character slot in the QDBI layout and a 4-character slot in the
        ''' host layout.
        ''' </summary>
        Public RqrlAuditId As String

        ''' <summary>
        ''' Both scratch structures are shared by every M_REQ_RULE value, so each AsString or
        ''' FromString call overwrites whatever the previous call left in them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes
        ''' an argument it never reads; a value made with the default constructor has Tag and
        ''' ExtraData left as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim retstr As String
            ' Names are trimmed and upper-cased, so any value other than "QDBI", including an
            ' empty string, falls to the host branch.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A field that is Nothing is written as spaces of the slot width, so
                            ' the output always keeps the full record length.
                            If RqrlDiRule IsNot Nothing Then
                                ' DiRule is padded to 3 characters and then passed through
                                ' InflateString with "0", unlike the plain string conversion used
                                ' for every other text field.
                                .RqrlDiRule = QSSHPNET.InflateString(RqrlDiRule.PadRight(3), 3, "0", False)
                            Else
                                .RqrlDiRule = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If RqrlRule IsNot Nothing Then
                                .RqrlRule = QSSHPNET.VBStrToHPStr(RqrlRule.PadRight(12), 12)
                            Else
                                .RqrlRule = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If RqrlName IsNot Nothing Then
                                .RqrlName = QSSHPNET.VBStrToHPStr(RqrlName.PadRight(30), 30)
                            Else
                                .RqrlName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If RqrlNameAbbr IsNot Nothing Then
                                .RqrlNameAbbr = QSSHPNET.VBStrToHPStr(RqrlNameAbbr.PadRight(8), 8)
                            Else
                                .RqrlNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If RqrlEvaluate IsNot Nothing Then
                                .RqrlEvaluate = QSSHPNET.VBStrToHPStr(RqrlEvaluate.PadRight(1), 1)
                            Else
                                .RqrlEvaluate = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlEvaluateAcct IsNot Nothing Then
                                .RqrlEvaluateAcct = QSSHPNET.VBStrToHPStr(RqrlEvaluateAcct.PadRight(1), 1)
                            Else
                                .RqrlEvaluateAcct = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlEvalAcctFields IsNot Nothing Then
                                .RqrlEvalAcctFields = QSSHPNET.VBStrToHPStr(RqrlEvalAcctFields.PadRight(1), 1)
                            Else
                                .RqrlEvalAcctFields = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlRfu IsNot Nothing Then
                                .RqrlRfu = QSSHPNET.VBStrToHPStr(RqrlRfu.PadRight(49), 49)
                            Else
                                .RqrlRfu = QSSHPNET.VBStrToHPStr(Space(49), 49)
                            End If
                            ' The date and time go through the unsigned-number helpers; the time
                            ' is passed with the arguments 8 and 0 to fill its 8-character slot.
                            .RqrlAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RqrlAuditDate)
                            .RqrlAuditTime = QSSHPNET.VarToHPUnsignedNum(RqrlAuditTime, 8, 0)
                            If RqrlAuditId IsNot Nothing Then
                                .RqrlAuditId = QSSHPNET.VBStrToHPStr(RqrlAuditId.PadRight(8), 8)
                            Else
                                .RqrlAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                        End With
                        ' The filled shared structure is marshalled into the final 129-character
                        ' string.
                        retstr = sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' In the host layout DiRule is padded to 2 characters and converted
                            ' like the other text fields, with no InflateString step.
                            If RqrlDiRule IsNot Nothing Then
                                .RqrlDiRule = QSSHPNET.VBStrToHPStr(RqrlDiRule.PadRight(2), 2)
                            Else
                                .RqrlDiRule = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RqrlRule IsNot Nothing Then
                                .RqrlRule = QSSHPNET.VBStrToHPStr(RqrlRule.PadRight(12), 12)
                            Else
                                .RqrlRule = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If RqrlName IsNot Nothing Then
                                .RqrlName = QSSHPNET.VBStrToHPStr(RqrlName.PadRight(30), 30)
                            Else
                                .RqrlName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If RqrlNameAbbr IsNot Nothing Then
                                .RqrlNameAbbr = QSSHPNET.VBStrToHPStr(RqrlNameAbbr.PadRight(8), 8)
                            Else
                                .RqrlNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If RqrlEvaluate IsNot Nothing Then
                                .RqrlEvaluate = QSSHPNET.VBStrToHPStr(RqrlEvaluate.PadRight(1), 1)
                            Else
                                .RqrlEvaluate = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlEvaluateAcct IsNot Nothing Then
                                .RqrlEvaluateAcct = QSSHPNET.VBStrToHPStr(RqrlEvaluateAcct.PadRight(1), 1)
                            Else
                                .RqrlEvaluateAcct = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlEvalAcctFields IsNot Nothing Then
                                .RqrlEvalAcctFields = QSSHPNET.VBStrToHPStr(RqrlEvalAcctFields.PadRight(1), 1)
                            Else
                                .RqrlEvalAcctFields = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqrlRfu IsNot Nothing Then
                                .RqrlRfu = QSSHPNET.VBStrToHPStr(RqrlRfu.PadRight(49), 49)
                            Else
                                .RqrlRfu = QSSHPNET.VBStrToHPStr(Space(49), 49)
                            End If
                            ' In the host layout, the date and the time are converted by the COMP
                            ' helpers into the 4-character slots.
                            .RqrlAuditDate = QSSHPNET.VBDateToCOMP(RqrlAuditDate)
                            .RqrlAuditTime = QSSHPNET.VarToCOMP(RqrlAuditTime, 8, 0)
                            If RqrlAuditId IsNot Nothing Then
                                ' The audit id is padded to 4 here, half the width it gets in the
                                ' QDBI layout.
                                .RqrlAuditId = QSSHPNET.VBStrToHPStr(RqrlAuditId.PadRight(4), 4)
                            Else
                                .RqrlAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                        End With
                        ' The filled shared structure is marshalled into the final 116-character
                        ' string.
                        retstr = sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select
            ' Both branches either assign retstr or throw, so a returned value always holds a full
            ' record string.
            Return retstr
        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_REQ_RULE
            Try
                ' Going through the constructor gives the result its own Tag and ExtraData; the
                ' fields of Me are neither read nor changed by this method.
                Dim retstruct As New M_REQ_RULE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared QDBI structure is replaced by the parsed record, and the
                        ' fields below read from it before any later call can overwrite it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiRule is read from its 3-character slot through DeflateString with the
                        ' arguments 2, "0" and True, the counterpart of the InflateString step in
                        ' AsString.
                        retstruct.RqrlDiRule = QSSHPNET.DeflateString(New String(sQDBIInt.RqrlDiRule), 2, "0", True)
                        retstruct.RqrlRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlRule))
                        retstruct.RqrlName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlName))
                        retstruct.RqrlNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlNameAbbr))
                        retstruct.RqrlEvaluate = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlEvaluate))
                        retstruct.RqrlEvaluateAcct = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlEvaluateAcct))
                        retstruct.RqrlEvalAcctFields = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlEvalAcctFields))
                        retstruct.RqrlRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlRfu))
                        ' The QDBI audit date and time are read back with the unsigned-number
                        ' helpers, matching how AsString wrote them.
                        retstruct.RqrlAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqrlAuditDate))
                        retstruct.RqrlAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqrlAuditTime), 0)
                        retstruct.RqrlAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqrlAuditId))
                    Case Else
                        ' Any format name other than "QDBI" parses the text as the 116-character
                        ' host layout.
                        sHPInt = sHPInt.FromString(str)
                        retstruct.RqrlDiRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlDiRule))
                        retstruct.RqrlRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlRule))
                        retstruct.RqrlName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlName))
                        retstruct.RqrlNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlNameAbbr))
                        retstruct.RqrlEvaluate = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlEvaluate))
                        retstruct.RqrlEvaluateAcct = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlEvaluateAcct))
                        retstruct.RqrlEvalAcctFields = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlEvalAcctFields))
                        retstruct.RqrlRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlRfu))
                        ' The host audit date and time come from their 4-character COMP slots,
                        ' matching the COMP helpers used in AsString.
                        retstruct.RqrlAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqrlAuditDate))
                        retstruct.RqrlAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.RqrlAuditTime), 0)
                        retstruct.RqrlAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqrlAuditId))
                End Select
                ' The result is a new, separate M_REQ_RULE value; only the shared scratch
                ' structure was changed along the way.
                Return retstruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; this value's own fields are serialized in the requested
        ''' layout.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The parsed M_REQ_RULE is returned boxed as IMasterfileRetriever, so the caller gets a
        ''' copy that is independent of this value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
