' Converts fixed-width records between .NET strings and unmanaged memory in two formats, HP and
' QDBI, and declares the public fields of the header record along with a lookup of record size by
' format. FromString pads the text to the record length, copies it into unmanaged memory as ANSI
' bytes and reads it back as a structure. AsString goes the other way: StructureToPtr writes the
' structure out, and ByteArrayToString turns each byte into one character. Sizes come from
' Marshal.SizeOf on the shared instances sHPInt and sQDBIInt, and GetSize chooses between them.
' Every helper handles a failure by showing a message box and then throwing an
' ApplicationException with the same text, so the caller waits until the box is dismissed, and the
' original exception survives only as that text.
Option Strict Off
Option Explicit On

Imports LorroZo.DBUtilities

Partial Public Class PERPAY

    Partial Public Structure D_PC_ASN_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "WebData Layer [D_PC_ASN_DETAIL]"

        ''FILE IS: D_PC_ASN_DETAIL

        Partial Private Structure HPStruct

            Friend Function FromString(ByVal str As String) As D_PC_ASN_DETAIL.HPStruct
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
                    ' A Nothing argument is passed through without padding. Otherwise the text is
                    ' padded to SizeOf(Me) characters, which matches the byte length only when
                    ' each character becomes one ANSI byte.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Runtime.InteropServices.Marshal.SizeOf(Me))))

                    ' As with the QDBI layout, shorter text is padded with spaces to the
                    ' whole record, and the buffer must not be freed until this read is
                    ' done.
                    Dim val As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)

                    ' PtrToStructure has already copied the fields into the managed val, so
                    ' freeing the buffer here leaves val holding no unmanaged memory. Me is used
                    ' only for its type and size and is not changed.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return val
                Catch ex As Exception
                    ' The text is shown first and then rethrown as an ApplicationException without
                    ' an inner exception, so callers cannot catch the original exception type.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the string has the same length as the array. For
            ''' Nothing it returns a string of spaces whose length is the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) returns the String " ", and it is accepted as the Char argument
                        ' of New String only because Option Strict is Off.
                        Return New String(Space(1), len)
                    End If

                    Dim r As String = ""
                    For Each b As Byte In byteArray
                        r = r & Chr(b).ToString
                    Next
                    Return r
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian, two bytes per character with no
            ''' byte-order mark, so "AB" becomes four bytes. Passing its result to ByteArrayToString
            ''' therefore doubles the length instead of restoring the text. A Nothing argument makes
            ''' GetBytes throw, which surfaces as the wrapped ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Private Structure QDBIStruct
            ''' <summary>
            ''' The SizeConst values add up to 257 characters, and the fields lie back to back in
            ''' declaration order. For example, EodDistNo takes offsets 0 to 2, EodSsn 3 to 11,
            ''' EodYearNo 12 to 15 and EodSeqNo 16 to 17. With one byte per Char, as the ANSI
            ''' padding in FromString assumes, this is the record length, and changing any SizeConst
            ''' moves every later field.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EodDistNo() As Char    '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend EodSsn() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EodYearNo() As Char    '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EodSeqNo() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodAuditDate() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodAuditTime() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodAuditId() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EodDetSeqNo() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodDateStart() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodDateEnd() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodMonthsYear() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EodDaysYear() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHoursDay() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EodWorkWeek() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EodAllowOverrideFlag() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodPercent() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EodShiftWorked() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodRateHr() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodRateDa() As Char '1
            ''' <summary>
            ''' This is the first of three 12-character fields. Counting forward from the start of
            ''' the record, EodPayRate occupies offsets 105 to 116.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend EodPayRate() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend EodPayAnnBonus() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend EodPayAnnBase() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EodPaySchedule() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodEffDate() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodUploadPayDate() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend EodProjBase() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend EodProjBonus() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EodPaidDaysBa() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EodPaidDaysAa() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EodPaidDaysTot() As Char '1
            ''' <summary>
            ''' The seven EodHdHoursDay fields are 5 characters each, 35 in a row. They start at
            ''' offset 208 and end just before offset 243.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_1() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_2() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_3() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_4() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_5() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_6() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend EodHdHoursDay_7() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EodUseHrsDayFlag() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EodFlagRfu() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EodPayrollEnd() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EodPayrollEndUpdDate() As Char '1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EodOverlapDays() As Char '1

            ''' <summary>
            ''' Produces the record as text with one character per marshaled byte. The QDBI example
            ''' above gives a 257-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' A VB array bound is the highest index, so subtracting 1 gives exactly len
                    ' elements, for example arr(256) for 257 bytes.
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(len)
                    Try
                        ' With fDeleteOld True, the marshaler first treats the new buffer as an
                        ' existing structure. The fields are inline Char arrays with no pointers
                        ' inside them, so nothing in the buffer is released.
                        Runtime.InteropServices.Marshal.StructureToPtr(Of QDBIStruct)(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        ' The buffer is released in the Finally block whether or not the copy
                        ' succeeds. The managed array already holds the bytes, so the conversion
                        ' below does not depend on the buffer.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' arr is never Nothing here, so the space-filled fallback in ByteArrayToString
                    ' is not reached from this call.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As D_PC_ASN_DETAIL.QDBIStruct
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' Shorter text is first padded with spaces to the record length.
                    ' PtrToStructure reads SizeOf bytes from a buffer that holds only the padded
                    ' ANSI text and one terminator, and characters with no ANSI mapping are
                    ' converted lossily.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Runtime.InteropServices.Marshal.SizeOf(Me))))

                    ' Only SizeOf bytes are read, so text longer than the record is ignored past
                    ' that point. With a 300-character string, the last 43 characters never reach
                    ' any field. PtrToStructure returns a boxed copy, which CType unboxes.
                    Dim val As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)

                    ' The copy has already been made into val, so releasing the buffer here does
                    ' not affect the returned value.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return val
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Does the same as the HP version, but the Nothing fallback is sized by sQDBIInt
            ''' instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), len)
                    End If

                    Dim r As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0 to 127 to the same ASCII characters, and for higher
                        ' bytes it depends on the current ANSI code page. The result then feeds
                        ' FromString's ANSI conversion.
                        r = r & Chr(b).ToString
                    Next
                    Return r
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, unlike the one-byte-per-character
            ''' mapping that AsString and FromString rely on.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region


    End Structure

    Partial Public Structure D_PC_ASN_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Private Const dummyrecompilevar As String = ""
        ''' <summary>
        ''' In a value created without Sub New, Tag, ExtraData and EohBenMaskX are all Nothing,
        ''' because a structure's default value gives reference fields no instance.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public EohDiSsn As String
        Public EohSsn0 As Integer
        Public EohSsn As Integer
        Public EohDist As String
        Public EohSsn10 As Integer
        Public EohSsn1 As Integer
        Public EohYear As String
        Public EohPositNo As Integer
        Public EohDiNo As String
        Public EohYrNo As String
        Public EohPositionNo As Integer
        Public EohDist2 As String
        Public EohSsn20 As Integer
        Public EohSsn2 As Integer
        Public EohYear2 As String
        Public EohAuditDate As Date
        Public EohAuditTime As Integer
        Public EohAuditId As String
        Public EohSeqNo As String
        Public EohAdvanceDate As Date
        Public EohSalarySched As String
        Public EohRangeOrClass As String
        Public EohStep As String
        Public EohAdvanceSched As String
        Public EohAdvanceRange As String
        Public EohAdvanceStep As String
        Public EohContractType As String
        Public EohPrimePosFlag As String
        Public EohBenefitsFlag As String
        Public EohSeniorityFlag As String
        Public EohSchedEditFlag As String
        Public EohFrozenPlacement As String
        Public EohTotSeniorityHrs As Double
        Public EohRateType As String
        Public EohWorkCalendar As Integer
        Public EohSalYears As Double
        ''' <summary>
        ''' Sub New ReDims this to bound 63, which gives 64 elements (indexes 0 to 63), all
        ''' initially Nothing.
        ''' </summary>
        <ArraySize(63)> Public EohBenMaskX() As String
        Public EohLongBaseDate As Date
        Public EohAnnvBaseDate As Date
        Public EohRfu As String
        Public EohSeniorityDate As Date
        Public EohStatus As String
        Public EohContractNo As String
        Public EohAbtLocation As Integer
        Public EohAbtWorkCalendar As Integer
        Public EohWorkCalendarFlag As String
        Public EohAbtWorkCalendarFlag As String

        ''' <summary>
        ''' These shared default instances serve GetSize as arguments to Marshal.SizeOf, so each
        ''' call measures the layout without building a new value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. The parameter exists because a VB structure cannot declare a
        ''' parameterless Sub New, and this constructor is what creates Tag, ExtraData and the
        ''' EohBenMaskX array.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim EohBenMaskX(63)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased before the comparison, so lower-case "qdbi" also
            ' selects the QDBI size. Every other value, including Nothing, returns the HP record
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the boxed instance measures the unmanaged marshaled layout, not
                    ' the managed size of the structure.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch handles every format string that is not QDBI, so a misspelled
                    ' format silently gets the HP size instead of an error.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The label names this branch GetSizeMPE, although it measures sHPInt, so the
                    ' message text does not match the variable.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


        End Function

    End Structure

End Class
