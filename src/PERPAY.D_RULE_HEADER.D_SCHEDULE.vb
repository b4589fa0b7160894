' Converts rule header records between fixed-width text and D_RULE_HEADER fields, and defines the
' fields and record-size lookup of D_SCHEDULE. Two private marshalling layouts, HP and QDBI,
' differ only in the widths of RhdDiNo and the three audit fields. Each layout turns its record
' into a string, and back, by copying through unmanaged memory. The public FromString picks a
' layout from the format name and parses into a shared layout instance. It then converts each char
' array with the QSSHPNET helpers into a new D_RULE_HEADER, which StringToObject returns through
' IMasterfileRetriever.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.EncryptionDecryption
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Structure D_RULE_HEADER
        Implements IMasterfileRetriever


#Region " Private Interop Structure "
        ''' <summary>
        ''' HP record layout: with sequential layout and CharSet.Ansi, each Char array is marshalled
        ''' as exactly SizeConst bytes, one per character, with no padding between fields. Offsets
        ''' follow declaration order: RhdName starts at byte 14 (2+4+8), RhdParmData50 at 116, and
        ''' the audit id, date and time at 166, 170 and 174, for 178 bytes in all.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RhdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RhdRuleType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RhdRuleId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RhdName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend RhdDefaultMsg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RhdErrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RhdErrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RhdUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RfuFlags() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RhdParmData50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RhdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RhdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RhdAuditTime() As Char
            ''' <summary>
            ''' Produces the record text by marshalling this value into an unmanaged buffer of
            ''' Marshal.SizeOf bytes and copying those bytes back into a managed array. The result
            ''' has one character per byte, so its length equals the layout size: 178 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim bytSt(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(mysize)
                    Try
                        ' The Finally below frees the buffer even if StructureToPtr or Copy
                        ' throws, so a failed conversion does not leak unmanaged memory.
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, bytSt, 0, mysize)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    Return ByteArrayToString(bytSt)
                Catch ex As Exception
                    ' Every catch block in this file follows this pattern: it shows the message
                    ' and stack trace in a modal box, then throws an ApplicationException carrying
                    ' the same text, so callers see the original exception only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, then a terminating null. PtrToStructure then lays the first 178 bytes
                    ' over the fields in declaration order. A shorter input is first padded with
                    ' spaces to a whole HP record of 178 characters. Fields are purely positional,
                    ' so a record shifted by one character misreads every later field.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    ' PtrToStructure reads the layout size in bytes from the ANSI copy and builds
                    ' a new HPStruct. Me is not modified, so the caller must assign the returned
                    ' value to keep it.
                    Dim oStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return oStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character Chr gives for that code. Bytes 0 to 127 keep their
            ''' value, and higher bytes go through the current ANSI code page, the same code page
            ''' StringToHGlobalAnsi uses when reading the text back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim myLen As Integer = Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank record of the shared layout's length instead
                    ' of an empty string.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), myLen)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next byt
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            ''' <summary>
            ''' GetBytes with UnicodeEncoding writes two little-endian bytes per character, so "AB"
            ''' gives 4 bytes. This is not the one-byte-per-character form that AsString and
            ''' ByteArrayToString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout: the same fields in the same order as HP, but RhdDiNo is 3 bytes and
        ''' the three audit fields are 8 bytes each. Every field after RhdDiNo therefore sits one
        ''' byte later than in HP (RhdName at 15, RhdParmData50 at 117), and the audit fields start
        ''' at 167, 175 and 183.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RhdDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RhdRuleType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RhdRuleId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RhdName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend RhdDefaultMsg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RhdErrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RhdErrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RhdUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RfuFlags() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RhdParmData50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RhdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RhdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RhdAuditTime() As Char
            ''' <summary>
            ''' Same marshalling round trip as the HP AsString, giving a 191-character string for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    Dim bytSt(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(mysize)
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, bytSt, 0, mysize)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    Return ByteArrayToString(bytSt)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ' Works as in the HP layout, but the QDBI record is 191 bytes, so a shorter
                    ' input string is padded with spaces to 191 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    ' As in the HP layout, this returns a new value parsed from the first 191
                    ' bytes and leaves Me unchanged.
                    Dim oStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return oStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            ''' <summary>
            ''' For a missing array, the blank record is sized from the shared QDBI instance, so it
            ''' is as long as a QDBI record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim myLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), myLen)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next byt
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End Function
        End Structure
#End Region
        'READER ONLY.
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RULE_HEADER
            'this class should be able to generate STRING format for whatever database you are using.
            'when calling from client get from application if appropriate.
            Try
                ' retObj is a fresh value, so the instance this is called on keeps its own fields;
                ' the parsed record is reached only through the return value.
                Dim retObj As New D_RULE_HEADER

                ' Only the exact text QDBI, after trimming and upper-casing, selects the QDBI
                ' layout. Every other value, including blank or unknown names, falls to the HP
                ' branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in the shared sQDBIInt field and stays there
                        ' until the next QDBI parse replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' RhdDiNo is the only field read through DeflateString, called with 2 and
                        ' "0", because the QDBI field holds 3 characters where the HP field holds
                        ' 2.
                        retObj.RhdDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RhdDiNo), 2, "0", True)
                        retObj.RhdRuleType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdRuleType))
                        retObj.RhdRuleId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdRuleId))
                        retObj.RhdName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdName))
                        retObj.RhdDefaultMsg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdDefaultMsg))
                        retObj.RhdErrClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdErrClass))
                        retObj.RhdErrType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdErrType))
                        retObj.RhdUseFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdUseFlag))
                        retObj.RfuFlags = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RfuFlags))
                        retObj.RhdParmData50 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdParmData50))
                        retObj.RhdAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RhdAuditId))
                        ' QDBI audit date and time are 8-character fields read with the
                        ' unsigned-number helpers. The time is passed 0 as the second argument, as
                        ' in the HP branch.
                        retObj.RhdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RhdAuditDate))
                        retObj.RhdAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RhdAuditTime), 0)

                    Case Else
                        ' The HP parse likewise overwrites the shared sHPInt field on every call.
                        sHPInt = sHPInt.FromString(str)
                        ' In the HP layout, RhdDiNo is a plain 2-character field, so it takes the
                        ' same HPStrToVBStr conversion as the other text fields.
                        retObj.RhdDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdDiNo))
                        retObj.RhdRuleType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdRuleType))
                        retObj.RhdRuleId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdRuleId))
                        retObj.RhdName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdName))
                        retObj.RhdDefaultMsg = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdDefaultMsg))
                        retObj.RhdErrClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdErrClass))
                        retObj.RhdErrType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdErrType))
                        retObj.RhdUseFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdUseFlag))
                        retObj.RfuFlags = QSSHPNET.HPStrToVBStr(New String(sHPInt.RfuFlags))
                        retObj.RhdParmData50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdParmData50))
                        retObj.RhdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RhdAuditId))
                        ' The HP audit date and time are 4-byte fields and go through the COMP
                        ' helpers instead of the unsigned-number helpers used for QDBI.
                        retObj.RhdAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RhdAuditDate))
                        retObj.RhdAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.RhdAuditTime), 0)

                End Select
                Return retObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_RULE_HEADER.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
            End Try
        End Function
        ''' <summary>
        ''' The text comes from this instance's AsString for the given format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly built D_RULE_HEADER boxed as IMasterfileRetriever; this instance is
        ''' not changed by the parse.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Structure D_SCHEDULE
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty, Tag and ExtraData are plain public fields that no code here reads or sets,
        ''' apart from the constructor creating Tag and ExtraData.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public YrNo As String
        Public No As String
        Public ModelNo As String
        Public DiNoX As String
        Public YrNoX As String
        Public BuNo As String
        Public Name As String
        Public MasterPay As Double
        Public DoctorPay As Double
        ''' <summary>
        ''' The array is not allocated by the field declaration; only the constructor below creates
        ''' it, so a default D_SCHEDULE holds Nothing here.
        ''' </summary>
        <ArraySize(9)> _
        Public LongBonus() As Double
        Public MiscBonus As Double
        Public CalcDefinition As Integer
        Public FteFactor As String
        Public CalcIncrease As String
        Public MaxStep As String
        Public BegStep As String
        Public StepIncPercent As Double
        Public RangeIncPercent As Double
        <ArraySize(9)> _
        Public LongInc() As Integer
        Public PctFlag As String
        Public RangeType As String
        Public Kind As String
        Public AdvanceType As String
        Public Word1 As Integer
        Public Word2 As Integer
        Public AdvanceVector As String
        Public RangeIncType As String
        Public MdType As String
        Public RoundRule As Integer
        Public PayClass As String
        Public StepIncType As String
        Public CalcPriority As String
        Public DefaultCalendar As Integer
        Public FaCutoffDate As Date
        Public PaySchedule As String
        Public PayType As String
        Public PayTypeBonus As String
        Public PayRate As String
        Public RetBaseRate As String
        Public PayCalcRule As String
        <ArraySize(5)> _
        Public PaySplitFlag() As String
        Public IncStepValue As String
        Public Word3 As Integer
        Public Word4 As Integer
        Public Ben64Active As String
        Public BenTable As String
        Public LongRule As String
        Public LongExt As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        <ArraySize(4)> _
        Public LongBonus2() As Double
        <ArraySize(4)> _
        Public LongInc2() As Integer
        Public BenMask1 As String
        Public BenMask2 As String
        'READER ONLY.
        Shared Private sHPInt As New HPStruct
        Shared Private sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this overload takes a
        ''' string that the body never reads. A D_SCHEDULE created as New D_SCHEDULE() leaves Tag,
        ''' ExtraData and every array as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' Visual Basic array bounds are upper bounds, so LongBonus and LongInc get 10 elements
            ' (0 to 9), PaySplitFlag gets 6, and LongBonus2 and LongInc2 get 5. These counts match
            ' the numbers given to ArraySize.
            LongBonus = New Double(9) {}
            LongInc = New Integer(9) {}
            ' The PaySplitFlag elements start as Nothing strings, while the numeric arrays start
            ' at zero.
            PaySplitFlag = New String(5) {}
            LongBonus2 = New Double(4) {}
            LongInc2 = New Integer(4) {}
        End Sub
        ''' <summary>
        ''' Returns the marshalled byte length of the layout chosen by the format string, taken from
        ''' the shared instances above.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like D_RULE_HEADER.FromString, this comparison trims and upper-cases first, so
            ' "QDBI", "qdbi" and " QDBI" return the QDBI size; Nothing returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The QDBI and HP sizes each have their own Try block, so the message box
                    ' names the layout whose size lookup failed.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_SCHEDULE.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_SCHEDULE.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_SCHEDULE.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_SCHEDULE.  message>" + (ex.Message.ToString) + "<stacktrace>" + (ex.StackTrace.ToString))
                End Try
            End If
        End Function
    End Structure

End Class
