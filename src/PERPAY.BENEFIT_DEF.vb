' Converts a BENEFIT_DEF record between its fixed-width text form and the structure's typed
' fields, using one of two layouts chosen by a format string. When reading, StringToObject passes
' the text to FromString. FromString marshals the text into a packed character-array structure:
' sQDBIInt for "QDBI", sHPInt for any other format. It then converts each array into a string,
' date or number on a new BENEFIT_DEF. When writing, ObjectToString hands off to AsString with the
' same format, and HPStruct.AsString marshals a packed structure back into bytes for
' ByteArrayToString. The parsed intermediate stays in sQDBIInt or sHPInt, so each read replaces
' the one before.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY
    Partial Public Structure BENEFIT_DEF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a newly built BENEFIT_DEF and does not copy the fields of the instance it is
        ''' called on. Both branches fill the same fields in the same order. A new field has to be
        ''' added to both branches and to the packed layouts; otherwise it keeps its default value
        ''' in the result.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As BENEFIT_DEF
            ' This Catch also receives an exception thrown by the layout's own FromString. That
            ' inner failure produces its own dialog first, and its message text is then nested
            ' inside the message built here.
            Try
                Dim tmpBenefit_def As New PERPAY.BENEFIT_DEF
                ' Trim and UCase ignore case and surrounding spaces, so " qdbi " takes the first
                ' branch. Every other value, including an empty string or Nothing (which VB
                ' compares as equal to ""), falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The whole record is parsed into sQDBIInt first, and the lines after only
                        ' read from it. The field widths of that layout therefore decide where
                        ' each value is cut from str.
                        PERPAY.BENEFIT_DEF.sQDBIInt = PERPAY.BENEFIT_DEF.sQDBIInt.FromString(str)
                        ' DiNo is the only field in this branch that goes through DeflateString,
                        ' with width 2 and "0". Case Else converts it with HPStrToVBStr, so the
                        ' two formats treat this code differently.
                        tmpBenefit_def.DiNo = QSSHPNET.DeflateString(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DiNo), 2, "0", True)
                        ' New String(array) turns each fixed-width Char array into a .NET string
                        ' before conversion. The debit pairs that follow use the same pattern for
                        ' slots 1 to 12.
                        tmpBenefit_def.RecType = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.RecType))
                        tmpBenefit_def.No = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.No))
                        tmpBenefit_def.DrOb1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb1))
                        tmpBenefit_def.DrSo1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo1))
                        tmpBenefit_def.DrOb2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb2))
                        tmpBenefit_def.DrSo2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo2))
                        tmpBenefit_def.DrOb3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb3))
                        tmpBenefit_def.DrSo3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo3))
                        tmpBenefit_def.DrOb4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb4))
                        tmpBenefit_def.DrSo4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo4))
                        tmpBenefit_def.DrOb5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb5))
                        tmpBenefit_def.DrSo5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo5))
                        tmpBenefit_def.DrOb6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb6))
                        tmpBenefit_def.DrSo6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo6))
                        tmpBenefit_def.DrOb7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb7))
                        tmpBenefit_def.DrSo7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo7))
                        tmpBenefit_def.DrOb8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb8))
                        tmpBenefit_def.DrSo8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo8))
                        tmpBenefit_def.DrOb9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb9))
                        tmpBenefit_def.DrSo9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo9))
                        tmpBenefit_def.DrOb10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb10))
                        tmpBenefit_def.DrSo10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo10))
                        tmpBenefit_def.DrOb11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb11))
                        tmpBenefit_def.DrSo11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo11))
                        tmpBenefit_def.DrOb12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrOb12))
                        tmpBenefit_def.DrSo12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.DrSo12))
                        ' The credit pairs mirror the debit pairs slot for slot, and both sets are
                        ' converted the same way as plain text.
                        tmpBenefit_def.CrOb1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb1))
                        tmpBenefit_def.CrSo1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo1))
                        tmpBenefit_def.CrOb2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb2))
                        tmpBenefit_def.CrSo2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo2))
                        tmpBenefit_def.CrOb3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb3))
                        tmpBenefit_def.CrSo3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo3))
                        tmpBenefit_def.CrOb4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb4))
                        tmpBenefit_def.CrSo4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo4))
                        tmpBenefit_def.CrOb5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb5))
                        tmpBenefit_def.CrSo5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo5))
                        tmpBenefit_def.CrOb6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb6))
                        tmpBenefit_def.CrSo6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo6))
                        tmpBenefit_def.CrOb7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb7))
                        tmpBenefit_def.CrSo7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo7))
                        tmpBenefit_def.CrOb8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb8))
                        tmpBenefit_def.CrSo8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo8))
                        tmpBenefit_def.CrOb9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb9))
                        tmpBenefit_def.CrSo9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo9))
                        tmpBenefit_def.CrOb10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb10))
                        tmpBenefit_def.CrSo10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo10))
                        tmpBenefit_def.CrOb11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb11))
                        tmpBenefit_def.CrSo11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo11))
                        tmpBenefit_def.CrOb12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrOb12))
                        tmpBenefit_def.CrSo12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.CrSo12))
                        tmpBenefit_def.AuditId = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sQDBIInt.AuditId))
                        ' In this layout the audit date and time go through the HPUnsigned
                        ' converters. Case Else uses the COMP converters for the same fields, so
                        ' the two layouts encode these numbers differently.
                        tmpBenefit_def.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(PERPAY.BENEFIT_DEF.sQDBIInt.AuditDate))
                        ' The same second argument, 0, is passed to the AuditTime converter in
                        ' Case Else.
                        tmpBenefit_def.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(PERPAY.BENEFIT_DEF.sQDBIInt.AuditTime), 0)
                    ' Any format other than QDBI reads through sHPInt, whose FromString takes only
                    ' the string.
                    Case Else
                        ' Parsing replaces the contents of sHPInt, and every field below is read
                        ' from that fresh copy.
                        PERPAY.BENEFIT_DEF.sHPInt = PERPAY.BENEFIT_DEF.sHPInt.FromString(str)
                        ' Here DiNo gets the same HPStrToVBStr conversion as every other text
                        ' field.
                        tmpBenefit_def.DiNo = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DiNo))
                        tmpBenefit_def.RecType = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.RecType))
                        tmpBenefit_def.No = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.No))
                        tmpBenefit_def.DrOb1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb1))
                        tmpBenefit_def.DrSo1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo1))
                        tmpBenefit_def.DrOb2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb2))
                        tmpBenefit_def.DrSo2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo2))
                        tmpBenefit_def.DrOb3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb3))
                        tmpBenefit_def.DrSo3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo3))
                        tmpBenefit_def.DrOb4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb4))
                        tmpBenefit_def.DrSo4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo4))
                        tmpBenefit_def.DrOb5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb5))
                        tmpBenefit_def.DrSo5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo5))
                        tmpBenefit_def.DrOb6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb6))
                        tmpBenefit_def.DrSo6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo6))
                        tmpBenefit_def.DrOb7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb7))
                        tmpBenefit_def.DrSo7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo7))
                        tmpBenefit_def.DrOb8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb8))
                        tmpBenefit_def.DrSo8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo8))
                        tmpBenefit_def.DrOb9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb9))
                        tmpBenefit_def.DrSo9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo9))
                        tmpBenefit_def.DrOb10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb10))
                        tmpBenefit_def.DrSo10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo10))
                        tmpBenefit_def.DrOb11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb11))
                        tmpBenefit_def.DrSo11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo11))
                        tmpBenefit_def.DrOb12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrOb12))
                        tmpBenefit_def.DrSo12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.DrSo12))
                        tmpBenefit_def.CrOb1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb1))
                        tmpBenefit_def.CrSo1 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo1))
                        tmpBenefit_def.CrOb2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb2))
                        tmpBenefit_def.CrSo2 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo2))
                        tmpBenefit_def.CrOb3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb3))
                        tmpBenefit_def.CrSo3 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo3))
                        tmpBenefit_def.CrOb4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb4))
                        tmpBenefit_def.CrSo4 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo4))
                        tmpBenefit_def.CrOb5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb5))
                        tmpBenefit_def.CrSo5 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo5))
                        tmpBenefit_def.CrOb6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb6))
                        tmpBenefit_def.CrSo6 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo6))
                        tmpBenefit_def.CrOb7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb7))
                        tmpBenefit_def.CrSo7 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo7))
                        tmpBenefit_def.CrOb8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb8))
                        tmpBenefit_def.CrSo8 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo8))
                        tmpBenefit_def.CrOb9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb9))
                        tmpBenefit_def.CrSo9 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo9))
                        tmpBenefit_def.CrOb10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb10))
                        tmpBenefit_def.CrSo10 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo10))
                        tmpBenefit_def.CrOb11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb11))
                        tmpBenefit_def.CrSo11 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo11))
                        tmpBenefit_def.CrOb12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrOb12))
                        tmpBenefit_def.CrSo12 = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.CrSo12))
                        tmpBenefit_def.AuditId = QSSHPNET.HPStrToVBStr(New String(PERPAY.BENEFIT_DEF.sHPInt.AuditId))
                        ' AuditDate and AuditTime are read from their 4-character arrays as
                        ' numbers, not as text, unlike AuditId just above.
                        tmpBenefit_def.AuditDate = QSSHPNET.COMPToVBDate(New String(PERPAY.BENEFIT_DEF.sHPInt.AuditDate))
                        tmpBenefit_def.AuditTime = QSSHPNET.COMPToVar(New String(PERPAY.BENEFIT_DEF.sHPInt.AuditTime), 0)
                End Select
                ' This line is reached only when every conversion succeeded, so a failure never
                ' returns a partly filled record.
                Return tmpBenefit_def
            Catch e As System.Exception
                ' MsgBox blocks until the dialog is closed, so the exception below only propagates
                ' after a user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text in
                ' its message; the original exception is not attached as InnerException.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The text always comes from Me, through the AsString overload that takes
        ''' a format.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the BENEFIT_DEF built by FromString, boxed as IMasterfileRetriever. The
        ''' receiving instance only serves to make the call.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
        <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi)>
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Sequential layout with Pack 1 and Ansi marshalling packs the fields back to back
            ''' with one byte per Char, so field order and SizeConst define the record. DiNo is
            ''' bytes 0-1, RecType 2-3, No 4-11, the 48 eight-byte debit and credit fields 12-395,
            ''' and the three audit fields 396-407: 408 bytes in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend No As Char()
            ''' <summary>
            ''' DrOb and DrSo alternate, so slot n's debit pair starts at byte 12 + 16(n-1). For
            ''' slot 3 that is 12 + 32 = 44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrOb12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrSo12 As Char()
            ''' <summary>
            ''' Credit pairs start at byte 204, just after the 192 debit bytes, so slot n's CrOb
            ''' begins at 204 + 16(n-1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrOb12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrSo12 As Char()
            ''' <summary>
            ''' The three audit fields take 4 bytes each. Changing any SizeConst here shifts every
            ''' later offset and changes the 408-byte length that FromString pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()

            ''' <summary>
            ''' Produces the inverse of FromString: the marshalled bytes of Me in a managed array
            ''' whose length always equals Marshal.SizeOf, 408 bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim intLen As Integer
                    Dim barr As Byte()
                    Dim ptr As IntPtr
                    ' SizeOf is computed from the layout attributes, not from the current lengths
                    ' of the arrays.
                    intLen = Marshal.SizeOf(Me)
                    ' VB ReDim takes an upper bound, hence the -1: for 408 bytes the indices run
                    ' from 0 to 407.
                    ReDim barr(Marshal.SizeOf(Me) - 1)
                    ' An unmanaged buffer is used because StructureToPtr writes to a pointer, not
                    ' to a managed byte array.
                    ptr = Marshal.AllocHGlobal(intLen)
                    Try
                        ' Each Char array is written as SizeConst ANSI bytes at its fixed offset,
                        ' producing the same byte positions that FromString reads.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly intLen bytes, so the managed array holds the full record
                        ' and nothing beyond it.
                        Marshal.Copy(ptr, barr, 0, intLen)
                    Finally
                        ' Freeing in Finally releases the buffer even when StructureToPtr or Copy
                        ' throws and control moves to the outer Catch.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns the 408 bytes into the string returned to callers.
                    Return ByteArrayToString(barr)
                Catch e As System.Exception
                    ' Uses the same report-then-rethrow pattern as the other methods here, so the
                    ' dialog appears before the exception leaves this method.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fills a new HPStruct from the first 408 bytes of str's ANSI form. The instance it is
            ''' called on supplies only the type and the size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim intLen As Integer
                    Dim ptr As IntPtr
                    ' Declared as Object because PtrToStructure returns a boxed value that can be
                    ' Nothing.
                    Dim tmpStruct As Object
                    ' intLen, 408 here, is the width str is padded to. For a 300-character str,
                    ' PadRight adds 108 spaces, so CrOb7 (starting at byte 300) and every field
                    ' after it read as spaces.
                    intLen = Marshal.SizeOf(Me)
                    ' The string is copied with the system ANSI code page into a null-terminated
                    ' unmanaged buffer, so field widths count bytes of that encoding, not .NET
                    ' characters. PtrToStructure below reads Marshal.SizeOf(HPStruct) bytes, which
                    ' is 408, so a shorter str is first padded with spaces to one full record.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intLen)))
                    ' PtrToStructure builds a boxed HPStruct whose Char arrays each get exactly
                    ' SizeConst characters from successive bytes. Bytes past 408 in a longer str
                    ' are ignored.
                    tmpStruct = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing result comes from a Nothing str: StringToHGlobalAnsi then returns
                    ' a zero pointer, PtrToStructure yields Nothing, and a default HPStruct with
                    ' unset arrays is returned instead.
                    FromString = If(tmpStruct Is Nothing, New HPStruct, DirectCast(tmpStruct, HPStruct))
                    ' The buffer can be freed here because PtrToStructure has already copied its
                    ' bytes into managed arrays, and the result holds no reference to ptr.
                    Marshal.FreeHGlobal(ptr)
                Catch e As System.Exception
                    ' When this method was called from the outer FromString, that method's Catch
                    ' shows a second dialog after this one.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
