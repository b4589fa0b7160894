' Converts a position record between its object form and a fixed-width text image. The two
' IMasterfileRetriever members hand off to AsString and FromString overloads that take a format
' string. The nested HPStruct lays the record out as back-to-back fixed-width character fields.
' Its AsString marshals the fields into unmanaged memory and reads the bytes back as a string, and
' its FromString does the reverse. Every conversion helper reports a failure in a message box and
' then rethrows it as an ApplicationException.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.Shared
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_PC_POSITION
        Implements IMasterfileRetriever
#Region "String to Object and Back"
        ''' <summary>
        ''' A string representing the value of this object is returned.  Either assign the value to a string 
        ''' variable or use the existing string variable containing the DataFormatString value passed in.
        ''' </summary>
        ''' <param name="obj">A reference to this object.</param>
        ''' <param name="DataFormatString">A string that contains instructions used to build the string that will be returned.  They are passed to the Format function.</param>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is never read, so the text always comes from this instance and the
            ' format string alone shapes it.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a dynamic refrence to this object that is filled in with the values contained in the str parameter passed in.
        ''' </summary>
        ''' <param name="str">A string containing the values expected to be returned in this object.  The str should look exactly as the string returned by ObjectToString.</param>
        ''' <param name="DataFormatString">A string that contains instructions used in conjuction with the actual string passed in.  Thisis required because various precisions can be represented in the string passed in.</param>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Both arguments go unchanged to the two-argument FromString, and its result comes
            ' back typed as the interface. Nothing is checked here, so an empty or Nothing str
            ' reaches FromString as it is.
            Return FromString(str, DataFormatString)
        End Function
#End Region

        ''' <summary>
        ''' Layout is sequential with ANSI characters, so each Char array takes exactly SizeConst
        ''' bytes, in declaration order, with no gaps. For example, RefDi is bytes 0-1, RefYear is
        ''' 2-3, Code is 4-9 and RefDiFm is 10-11. Inserting, removing or resizing a field shifts
        ''' every later offset and changes the record width both ways.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYearFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CodeFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoardDate() As Char
            ''' <summary>
            ''' Name holds 30 characters at offsets 58-87, after the seven 4-character fields from
            ''' AuditDate through BoardDate, which end at offset 57.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Location() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Notice() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BudgetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BudgetBenefits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Rfu6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaysWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Shift() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend JobCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SchedRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CalcFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApplOpenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApplCloseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Bonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonusPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SplitFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SupDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SupPos() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PositionStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RolloverStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MonthsYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HoursDay() As Char
            ''' <summary>
            ''' The 32 BenMaskX1 fields are separate one-character arrays at offsets 206-237, so
            ''' each one is read and set on its own rather than as a single 32-character string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteMultiplier() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend JobSharingRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UsePosForBens() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OpenProjFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)> Friend FlagRfu() As Char
            ''' <summary>
            ''' Comment occupies offsets 262-311 and is the widest field; the five 6-character
            ''' BonusCode fields that follow fill offsets 312-341.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_5() As Char
            ''' <summary>
            ''' The 32 BenMaskX2 fields mirror the first mask block as one-character arrays at
            ''' offsets 342-373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MaxOverlapDays() As Char
            ''' <summary>
            ''' Rfu is the last field, at offsets 376-411, so it closes the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend Rfu() As Char

            ''' <summary>
            ''' StructureToPtr writes each Char array into unmanaged memory as single-byte ANSI
            ''' characters at its offset. Marshal.Copy then copies that block into a managed array,
            ''' and ByteArrayToString turns each byte into one character. The returned string
            ''' therefore always has as many characters as the marshalled size, even when fields are
            ''' blank.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is size - 1, so the array holds exactly size bytes and
                    ' Marshal.Copy fills it completely.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr converts every field in declaration order, so the bytes
                        ' in the buffer follow the layout described on HPStruct.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                        ' The block is freed after Marshal.Copy has moved the bytes into the managed
                        ' array, and the Finally also frees it when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' This runs only after the Finally has released the unmanaged block; the bytes
                    ' are already in the managed array.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The dialog blocks until it is dismissed, and only then does the rethrow
                    ' happen. The new ApplicationException carries the original message and stack
                    ' trace as text only, not as InnerException, so callers cannot catch the
                    ' original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Me supplies only the size and the target type. The parsed record is a new HPStruct
            ''' value and Me is left unchanged, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi allocates unmanaged memory and converts with the system
                    ' ANSI code page. PadRight only lengthens the string and never cuts it. For
                    ' example, a 400-character str gains 12 spaces. A longer str is copied whole,
                    ' but PtrToStructure reads only the leading bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads Marshal.SizeOf(HPStruct) bytes, which is 412, from the
                    ' buffer, so a shorter str is first padded with spaces to the full record width.
                    ' Each field array comes back with exactly its SizeConst characters.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The buffer can be released here because PtrToStructure has already copied
                    ' its contents into the new managed arrays of result.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    ' This reports the failure the same way AsString does: a blocking dialog, then
                    ' an ApplicationException holding only the text of the original error.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' The method is Shared, so it depends only on its argument and on sHPInt, never on an
            ''' instance's fields.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The size is used only for the Nothing case, where it sets the length of the
                    ' blank string that is returned.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) gives a single space, and CChar turns it into the character
                        ' repeated size times. A Nothing array therefore produces a blank record
                        ' rather than an empty string or an error.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    ' Each byte becomes exactly one character, so N bytes give N characters. Chr
                    ' maps values 0-127 as ASCII and maps 128-255 through the current ANSI code
                    ' page, which matches the ANSI conversion used when marshalling. Zero bytes
                    ' become NUL characters and stay in the string.
                    For Each b As Byte In byteArray
                        result &= Chr(b).ToString()
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Unlike the marshalling path, which uses one byte per character, this produces UTF-16
            ''' little-endian bytes, two per character, so its output length is twice the string
            ''' length.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' For example, "AB" becomes the four bytes 41 00 42 00 with no byte-order
                    ' mark. A Nothing str makes GetBytes throw ArgumentNullException, which the
                    ' Catch below turns into a dialog and an ApplicationException.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' Failures here are reported the same way as in the other helpers, by a dialog
                    ' first and then an ApplicationException that has no InnerException.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure 'D_PC_POSITION

End Class 'PERPAY
