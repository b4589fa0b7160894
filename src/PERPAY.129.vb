Option Strict Off
Option Explicit On

Imports LorroZo.DBAlias
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.MasterfileRetrieverHelper


Partial Public Class PERPAY

    Public Partial Structure D_EMP_POSITION
        Implements IMasterfileRetriever

        '-- This implementation of IMasterfileRetriever is required by the IMasterfileRetriever
        '-- interface to aid in implementing MasterFiles in the future based on arbitrary metadata.

        ' --<summary>
        ' --  Converts this structure into a formatted string based on the FIELD specifications
        ' --  from the Dataset.prn file.
        ' --</summary>
        ' --<param name="obj"></param>
        ' --<param name="DataFormatString"></param>
        ' --<returns></returns>
        ' --<remarks></remarks>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        '-- <summary>
        '-- Given a formatted structure, returns a structure implementing IMasterfileRetriever
        '-- from that string.
        '-- </summary>
        '-- <param name="str"></param>
        '-- <param name="DataFormatString"></param>
        '-- <returns></returns>
        '-- <remarks>Needs DataFormatString for future expansion, when width and types may vary between lines or records. For now, just pass in "D".</remarks>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Each field is a Char array marshalled by value as one ANSI byte per Char, so the
        ''' record is the fields laid end to end with no padding, 340 characters in all.
        ''' Declaration order is the record layout, and changing any SizeConst or the order
        ''' shifts every field after it; for example PositNo starts at offset 24, after
        ''' 2+1+9+2+1+9 characters.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositionNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdvanceDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AdvanceRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AdvanceStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MonthsYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HoursDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenefitsFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SchedEditFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WorkWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AllowOverrideFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FrozenPlacement() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Percent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Word4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShiftWorked() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PayrollBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AnnualBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AddtlPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonusPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BenefitAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DegreePay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LongBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend OtherBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Component1Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Component2Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LongRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaysValidFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Days() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PercentBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PerDiemBonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UploadPayDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjAnnBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjAdditional() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjPercent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjPerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjDegree() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjLongevity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProjOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbtLocation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend JhPafComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Pp83AreaValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DowHrsDay_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JhPafAction() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend JhPafDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OverlapDays() As Char

            ''' <summary>
            ''' Produces the fixed-width record text from the marshalled bytes of this
            ''' structure, one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array is sized to the marshalled record, so Marshal.Copy fills it
                    ' completely.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Marshal.StructureToPtr(Me, ptr, True)
                    Marshal.Copy(ptr, bytes, 0, size)
                    ' The unmanaged block is freed only after its contents have been copied
                    ' into the managed array.
                    Marshal.FreeHGlobal(ptr)
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message is shown to the user before rethrowing, and the caller still
                    ' receives an ApplicationException that carries the original message and
                    ' stack trace as text rather than as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Parses a fixed-width record string into a new HPStruct, with each field taking
            ''' the next SizeConst characters of the string in field order.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI text with a trailing null, one byte per
                    ' character under a single-byte code page, so character positions line up
                    ' with field offsets.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    ' PtrToStructure reads Marshal.SizeOf bytes from the buffer into a new
                    ' HPStruct, filling each field in declaration order; Me is not changed and
                    ' only supplies the type.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled record bytes back into text so the record can travel as a plain
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record made of spaces, with its
                        ' length taken from sHPInt rather than from the caller.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string length equals
                        ' the byte count; for example byte 65 becomes "A". Bytes above 127 are
                        ' decoded through the ANSI code page.
                        result &= Chr(b).ToString()
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UTF-16 gives two bytes per character, so "AB" becomes four bytes, twice
                    ' the width of the same text in the one-byte-per-character record layout.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

End Class
