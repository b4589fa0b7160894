' Converts fixed-width character records to and from plain strings, and reports the byte size of a
' record layout. Inside D_EMP_ABT_LEAVE, QDBIStruct describes the record as a run of char arrays.
' AsString copies the record into unmanaged memory and hands the bytes to ByteArrayToString, which
' turns each byte into one character. FromString goes the other way: it pads the text, writes it
' to unmanaged memory as ANSI and reads the record back field by field. D_EMP_ABT_LV_CAT holds the
' same kind of data as typed public fields, and GetSize measures one of two shared layout
' instances.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_EMP_ABT_LEAVE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Each field is a fixed-length char array marshalled in line (ByValArray). The structure
        ''' uses the default sequential ANSI layout, so every char takes one byte and the fields
        ''' follow each other in declaration order with no gaps. The record width is the sum of the
        ''' SizeConst values: 3+9+2+2, then eight-byte fields and one-byte flags, for 390 bytes in
        ''' all. Changing any SizeConst or the field order moves every later field in the string
        ''' form.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EalDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EalSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalLg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalLgCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalLgStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalLgEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalPayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalBalance_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalProbFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalProbEndDate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EalHrsOrDys() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EalOverrideFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalOverrideRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalHoursPerDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalDaysPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalMonthsPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalDateLastRolled() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalDateLastChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalDockRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EalAltDockRate() As Char

            ''' <summary>
            ''' Result has one character per marshalled byte, so its length equals the record width
            ''' and each field starts at the sum of the widths before it. For example, EalSsn starts
            ''' at offset 3 and EalLg at offset 12. Errors show a message box and are then rethrown
            ''' as an ApplicationException carrying the original message and stack trace, so callers
            ''' get a UI side effect as well as the exception.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' Upper bound SizeOf-1 gives exactly SizeOf elements, one per byte that
                    ' StructureToPtr writes.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the marshalled bytes back into managed memory before the Finally
                        ' block frees the unmanaged buffer.
                        Marshal.Copy(ptr, byteArray, 0, structSize)
                    Finally
                        ' Runs even if StructureToPtr or Copy throws, so the AllocHGlobal block is
                        ' released on every path out of the inner Try.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new record from text and leaves this instance unchanged. The text is
            ''' converted to ANSI bytes and the fields are read in order from the start, so the
            ''' first 3 characters fill EalDiSsn, the next 9 fill EalSsn, and so on. A shorter str
            ''' is first padded with spaces to the record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' PadRight only lengthens the text and never cuts it. A 3-character string
                    ' becomes 390 characters with trailing spaces, while a longer string is passed
                    ' whole and only its first record-width bytes are read. StringToHGlobalAnsi
                    ' converts to the system ANSI code page and appends a terminating null.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Me.GetType() is QDBIStruct, so PtrToStructure fills each char array from
                    ' consecutive bytes of the buffer in the layout order described above.
                    Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' The fields now live in managed arrays, so the unmanaged copy can be freed
                    ' before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to characters one for one, so the output string has exactly as many
            ''' characters as the input has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array still yields a full-width record of spaces. With Option
                    ' Strict Off, Space(1) converts to the Char " ", and the count comes from the
                    ' shared layout instance's marshalled size.
                    If byteArray Is Nothing Then Return New String(Space(1), structSize)
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr returns the same code for bytes 0 to 127. For bytes 128 to 255 it
                        ' converts through the current ANSI code page, so those characters depend
                        ' on the system settings.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 little-endian, two bytes per character. For example, "AB" becomes
            ''' 65,0,66,0, which is twice the one-byte-per-character width that ByteArrayToString
            ''' and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_EMP_ABT_LV_CAT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are Nothing in a default instance; only New(dummy) creates them, so
        ''' code reading them must handle Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public EalcDiSsn As String
        Public EalcSsn0 As Integer
        Public EalcSsn As Integer
        Public EalcLg As String
        Public EalcCat As String
        Public EalcDiSsn1 As String
        Public EalcSsn01 As Integer
        Public EalcSsn1 As Integer
        Public EalcLg2 As String
        Public EalcDiSsn2 As String
        Public EalcSsn02 As Integer
        Public EalcSsn2 As Integer
        Public EalcDiNo As String
        Public EalcLgNo As String
        Public EalcLgCode As String
        Public EalcCategory As String
        ''' <summary>
        ''' Unset Date fields hold Date.MinValue, not Nothing, in a default instance.
        ''' </summary>
        Public EalcLgStartDate As Date
        Public EalcLgEndDate As Date
        ''' <summary>
        ''' VBFixedArray(9) gives upper bound 9, so ten balances indexed 0 to 9. It does not
        ''' allocate the array; a structure whose EalcBalance was never sized fails on the first
        ''' index in AsString and ends in the Catch.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)> Public EalcBalance() As Double
        Public EalcAuditId As String
        Public EalcAuditDate As Date
        Public EalcAuditTime As Integer
        Public EalcLg3 As String

        ''' <summary>
        ''' The parameter is never read. A VB structure cannot declare its own parameterless
        ''' constructor, so a parameter is needed for this initializer to exist at all. Callers must
        ''' use this constructor rather than the default one to get a ten-element EalcBalance and
        ''' non-null Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 9 creates ten elements, matching the VBFixedArray(9)
            ' declaration, all starting at 0.
            ReDim EalcBalance(9)
        End Sub

        ''' <summary>
        ''' Returns the marshalled width of one layout, which callers can use to size or step
        ''' through fixed-width records. Each branch wraps its Marshal.SizeOf call in the same
        ''' message-box-then-rethrow handling as the other methods.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only "QDBI", after Trim and UCase, selects the QDBI layout. Any other value, including
            ' Nothing, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The value depends only on QDBIStruct's layout, not on the contents of the
                    ' shared instance.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Shared default instances whose only use here is as the argument to Marshal.SizeOf, in
        ''' GetSize and ByteArrayToString. Their field values never affect the result because the
        ''' size depends only on the layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

    End Structure

End Class
