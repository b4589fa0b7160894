' Converts one district option record between a structure of public string, date and integer
' fields and a fixed-width string, in one of two layouts chosen by a format name. AsString pads
' each field to its width, or uses blanks when it is Nothing, and copies it into a layout record:
' sHPInt for the default layout or sQDBIInt for "QDBI". It then returns that record's string form.
' FromString parses a string into the same record and copies the fields into a new
' DISTRICT_OPTION. The default layout is the private HPStruct, which marshals its fixed char
' arrays through unmanaged memory to move between bytes and characters. ObjectToString and
' StringToObject expose both directions through IMasterfileRetriever, and the conversion methods
' report any failure in a message box before throwing an ApplicationException that carries the
' original message and stack trace as text.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure DISTRICT_OPTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The public fields hold plain strings of any length. The trailing width in each comment
        ''' is applied only when AsString pads the value, and it matches the default layout; the
        ''' QDBI branch uses 3 for DiNo and 8 for AuditId.
        ''' </summary>
        Public DiNo As String        '2  N
        Public PersUc As String        '4  N
        Public StrsUc As String        '4  N
        Public WsMo As String        '4  N
        Public WsDa As String        '4  N
        Public WsHr As String        '4  N
        Public PersStrip As String        '1  N
        Public StrsStrip As String        '1  N
        Public StrsOt As String        '1  N
        Public DoWs As String        '1 A/Y
        Public Ac58Pc As String        '1 A/Y
        Public Rfu As String        '25 A
        Public AuditId As String        '4  A
        ''' <summary>
        ''' AuditDate and AuditTime are value types and can never be Nothing, so AsString converts
        ''' them directly instead of using the space fallback it applies to the string fields.
        ''' </summary>
        Public AuditDate As Date        '  A 
        Public AuditTime As Integer        '  N 

        ''' <summary>
        ''' HPStruct is the fixed-width image of a record in the default layout. Fields marshal in
        ''' declaration order, each taking SizeConst bytes, so the offsets follow from the running
        ''' total: DiNo 0-1, PersUc 2-5, StrsUc 6-9, WsMo 10-13, WsDa 14-17, WsHr 18-21, the five
        ''' one-byte flags 22-26, Rfu 27-51, AuditId 52-55, AuditDate 56-59 and AuditTime 60-63.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PersUc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend StrsUc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WsMo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WsDa() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WsHr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PersStrip() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend StrsStrip() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend StrsOt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DoWs() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Ac58Pc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=25)> _
            Friend Rfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            ''' <summary>
            ''' AuditDate and AuditTime are stored as four characters each here, and they receive
            ''' the results of the COMP converters in the default branch of the public AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim strlen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The byte buffer and the unmanaged block are both sized by Marshal.SizeOf.
                    ' This keeps the copy at exactly one record, so the returned string always has
                    ' that many characters.
                    Dim byHPData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrHPData As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strlen)
                    Try
                        ' StructureToPtr writes the char arrays into the block in field order.
                        ' Copying the block back gives the raw record bytes that ByteArrayToString
                        ' turns into text.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrHPData, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptrHPData, byHPData, 0, strlen)
                    Finally
                        ' The block is freed in Finally, so it is released even when marshalling
                        ' or copying throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrHPData)
                    End Try
                    Return ByteArrayToString(byHPData)
                Catch ex As Exception
                    ' A blocking dialog is shown before the exception is raised. The new exception
                    ' carries the original message and stack trace only as text, not as an
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' FromString returns a new HPStruct instead of filling the receiver, which is why its
            ''' callers assign the result back to the field they called it on.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim hpstr As HPStruct
                Try
                    Dim strlen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes str as ANSI bytes plus a terminating zero, and
                    ' PtrToStructure then reads SizeOf(Me) bytes. A shorter input is therefore
                    ' first padded with spaces to the full record length, 64 characters for this
                    ' layout.
                    Dim mPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strlen)))
                    ' PtrToStructure reads exactly SizeOf(Me) bytes. For input longer than one
                    ' record, only the first 64 characters reach the fields and the rest is
                    ' ignored.
                    hpstr = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mPtr, Me.GetType), HPStruct)
                    ' The block is freed only after the structure has been read out of it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(mPtr)
                    Return hpstr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record length is taken from sHPInt, so it is the default-layout size
                    ' (64) whatever the caller passes in.
                    Dim nBytesForStruct As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of 64 spaces rather than an empty
                        ' string.
                        ByteArrayToString = New String(CChar(Space(1)), nBytesForStruct)
                        Exit Function
                    End If
                    Dim myBuilder As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character through Chr, so the string
                        ' length equals the byte count. A 64-byte record gives a 64-character
                        ' string.
                        myBuilder.Append(Chr(b))
                    Next
                    ByteArrayToString = myBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces little-endian UTF-16 without a byte order mark, so
                    ' every character takes two bytes. For example, "AB" becomes the four bytes 41
                    ' 00 42 00.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed, so " qdbi " also selects the QDBI
            ' layout. Any other value goes to Case Else and uses the default layout.
            Select Case Trim(UCase(DataFormatString))
                Case Is = "QDBI"
                    Try
                        With sQDBIInt
                            ' DiNo is three characters wide in the QDBI layout and goes through
                            ' InflateString with "0" instead of VBStrToHPStr. For example, "7" is
                            ' padded to "7" plus two spaces before the call, and Nothing becomes
                            ' three spaces.
                            If Me.DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(Me.DiNo.PadRight(3), 3, "0", False) Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If Me.PersUc IsNot Nothing Then .PersUc = QSSHPNET.VBStrToHPStr(Me.PersUc.PadRight(4), 4) Else .PersUc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.StrsUc IsNot Nothing Then .StrsUc = QSSHPNET.VBStrToHPStr(Me.StrsUc.PadRight(4), 4) Else .StrsUc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsMo IsNot Nothing Then .WsMo = QSSHPNET.VBStrToHPStr(Me.WsMo.PadRight(4), 4) Else .WsMo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsDa IsNot Nothing Then .WsDa = QSSHPNET.VBStrToHPStr(Me.WsDa.PadRight(4), 4) Else .WsDa = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsHr IsNot Nothing Then .WsHr = QSSHPNET.VBStrToHPStr(Me.WsHr.PadRight(4), 4) Else .WsHr = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.PersStrip IsNot Nothing Then .PersStrip = QSSHPNET.VBStrToHPStr(Me.PersStrip.PadRight(1), 1) Else .PersStrip = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.StrsStrip IsNot Nothing Then .StrsStrip = QSSHPNET.VBStrToHPStr(Me.StrsStrip.PadRight(1), 1) Else .StrsStrip = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.StrsOt IsNot Nothing Then .StrsOt = QSSHPNET.VBStrToHPStr(Me.StrsOt.PadRight(1), 1) Else .StrsOt = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.DoWs IsNot Nothing Then .DoWs = QSSHPNET.VBStrToHPStr(Me.DoWs.PadRight(1), 1) Else .DoWs = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Ac58Pc IsNot Nothing Then .Ac58Pc = QSSHPNET.VBStrToHPStr(Me.Ac58Pc.PadRight(1), 1) Else .Ac58Pc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' PadRight only lengthens a value and never shortens it. A value
                            ' longer than its width reaches VBStrToHPStr at full length, with the
                            ' width as a separate argument.
                            If Me.Rfu IsNot Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(25), 25) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(25), 25)
                            ' AuditId is eight characters here but four in the default layout, so
                            ' "AB" is padded with six spaces in this branch.
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' The QDBI layout stores the date and time through the unsigned-number
                            ' converters, where the default branch uses the COMP converters.
                            ' HPUnsignedNumToVBDate and HPUnsignedNumToVar in FromString read them
                            ' back.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        End With
                        ' sQDBIInt is overwritten field by field on every call, so its contents
                        ' reflect only the most recent conversion.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' In the default branch each width equals the SizeConst of the
                            ' matching HPStruct array. For example, DiNo "1" becomes "1 " and
                            ' fills its two characters.
                            If Me.DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.PersUc IsNot Nothing Then .PersUc = QSSHPNET.VBStrToHPStr(Me.PersUc.PadRight(4), 4) Else .PersUc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.StrsUc IsNot Nothing Then .StrsUc = QSSHPNET.VBStrToHPStr(Me.StrsUc.PadRight(4), 4) Else .StrsUc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsMo IsNot Nothing Then .WsMo = QSSHPNET.VBStrToHPStr(Me.WsMo.PadRight(4), 4) Else .WsMo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsDa IsNot Nothing Then .WsDa = QSSHPNET.VBStrToHPStr(Me.WsDa.PadRight(4), 4) Else .WsDa = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.WsHr IsNot Nothing Then .WsHr = QSSHPNET.VBStrToHPStr(Me.WsHr.PadRight(4), 4) Else .WsHr = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.PersStrip IsNot Nothing Then .PersStrip = QSSHPNET.VBStrToHPStr(Me.PersStrip.PadRight(1), 1) Else .PersStrip = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.StrsStrip IsNot Nothing Then .StrsStrip = QSSHPNET.VBStrToHPStr(Me.StrsStrip.PadRight(1), 1) Else .StrsStrip = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.StrsOt IsNot Nothing Then .StrsOt = QSSHPNET.VBStrToHPStr(Me.StrsOt.PadRight(1), 1) Else .StrsOt = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.DoWs IsNot Nothing Then .DoWs = QSSHPNET.VBStrToHPStr(Me.DoWs.PadRight(1), 1) Else .DoWs = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Ac58Pc IsNot Nothing Then .Ac58Pc = QSSHPNET.VBStrToHPStr(Me.Ac58Pc.PadRight(1), 1) Else .Ac58Pc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Rfu IsNot Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(25), 25) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(25), 25)
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' AuditTime is passed with the same arguments, 8 and 0, as in the QDBI
                            ' branch; only the converter differs.
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                        End With
                        ' The result is HPStruct's marshalled form, one character per byte, 64
                        ' characters long.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' FromString leaves this instance's public fields untouched and returns a new
        ''' DISTRICT_OPTION. It does overwrite sQDBIInt or sHPInt as a side effect.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As DISTRICT_OPTION
            Try
                Dim rtn As New DISTRICT_OPTION
                Select Case Trim(UCase(DataFormatString))
                    Case Is = "QDBI"
                        ' The parsed record is stored back into sQDBIInt before its fields are
                        ' read, because the inner FromString returns a new value.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With rtn
                            ' DiNo is read back through DeflateString with width 2, the
                            ' counterpart of the three-character InflateString used when writing
                            ' the QDBI layout.
                            .DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                            .PersUc = QSSHPNET.HPStrToVBStr(sQDBIInt.PersUc)
                            .StrsUc = QSSHPNET.HPStrToVBStr(sQDBIInt.StrsUc)
                            .WsMo = QSSHPNET.HPStrToVBStr(sQDBIInt.WsMo)
                            .WsDa = QSSHPNET.HPStrToVBStr(sQDBIInt.WsDa)
                            .WsHr = QSSHPNET.HPStrToVBStr(sQDBIInt.WsHr)
                            .PersStrip = QSSHPNET.HPStrToVBStr(sQDBIInt.PersStrip)
                            .StrsStrip = QSSHPNET.HPStrToVBStr(sQDBIInt.StrsStrip)
                            .StrsOt = QSSHPNET.HPStrToVBStr(sQDBIInt.StrsOt)
                            .DoWs = QSSHPNET.HPStrToVBStr(sQDBIInt.DoWs)
                            .Ac58Pc = QSSHPNET.HPStrToVBStr(sQDBIInt.Ac58Pc)
                            .Rfu = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu)
                            .AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                            ' The date and time are decoded with the inverses of the
                            ' unsigned-number converters used by the QDBI branch of AsString.
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                            .AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        End With
                    Case Else
                        ' The inner FromString pads input shorter than 64 characters with spaces
                        ' and ignores anything past 64.
                        sHPInt = sHPInt.FromString(str)
                        With rtn
                            .DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                            .PersUc = QSSHPNET.HPStrToVBStr(sHPInt.PersUc)
                            .StrsUc = QSSHPNET.HPStrToVBStr(sHPInt.StrsUc)
                            .WsMo = QSSHPNET.HPStrToVBStr(sHPInt.WsMo)
                            .WsDa = QSSHPNET.HPStrToVBStr(sHPInt.WsDa)
                            .WsHr = QSSHPNET.HPStrToVBStr(sHPInt.WsHr)
                            .PersStrip = QSSHPNET.HPStrToVBStr(sHPInt.PersStrip)
                            .StrsStrip = QSSHPNET.HPStrToVBStr(sHPInt.StrsStrip)
                            .StrsOt = QSSHPNET.HPStrToVBStr(sHPInt.StrsOt)
                            .DoWs = QSSHPNET.HPStrToVBStr(sHPInt.DoWs)
                            .Ac58Pc = QSSHPNET.HPStrToVBStr(sHPInt.Ac58Pc)
                            .Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                            .AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                            ' The COMP-to-value converters mirror VBDateToCOMP and VarToCOMP in
                            ' the default branch of AsString.
                            .AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                            .AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        End With
                End Select
                Return rtn
            Catch ex As Exception
                ' Errors raised inside an inner FromString arrive here already reported once, so
                ' the user sees a second dialog whose message wraps the first one's text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The interface method serializes this instance, using the same format selection as
            ' AsString.
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The parsed DISTRICT_OPTION is a structure, so returning it as the interface type
            ' boxes a copy.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
