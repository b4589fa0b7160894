' Converts appointment records between a fixed-width text form and a marshalled structure, and
' reports the buffer width of an extra-data record in one of two layouts. QDBIStruct lays out its
' fields as fixed-length character arrays in declaration order. AsString copies the structure's
' unmanaged image into bytes and turns each byte into a character. FromString goes the other way:
' it copies the text into unmanaged memory and reads a new structure back from it. D_PERS_EXTRA
' holds a record as typed public fields, and GetSize measures shared layout instances to choose a
' width. Every failure is shown in a message box and then rethrown as an ApplicationException that
' carries the original message and stack trace.
Imports System.Data
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORCompilerIndependants

Partial Public Class RETSYS

    Partial Public Structure D_PERS_APPT

        ''' <summary>
        ''' Fixed-width record image: each field is marshalled inline as exactly its SizeConst
        ''' characters, in declaration order, so the text form places fields by position alone. For
        ''' example, RpaSsn takes the first 9 characters and RpaDiNo the next 3. Changing a
        ''' SizeConst or reordering fields moves every later field and changes the record width that
        ''' AsString, FromString and GetSize depend on.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary> Sentinel or social security nr 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RpaSsn() As Char
            ''' <summary> DI Nr. (See DA_DI_TYPE) 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RpaDiNo() As Char
            ''' <summary> Effective startdate specific appt info 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpaApptEffDate() As Char
            ''' <summary> Appointment ID 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RpaApptId() As Char
            ''' <summary> Total retirement base amount 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend RpaRetBase() As Char
            ''' <summary>
            ''' Fields without a summary follow the same inline rule: the 6-character coverage code
            ''' is followed by twenty one-character flags at offsets 48 through 67.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend RpaCoverageCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpaMiscFlag_20() As Char
            ''' <summary>
            ''' Begin and end periods are each split into a 4-character year followed by a
            ''' 2-character month, with no separator between them in the record text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpaEffYyB() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpaEffMmB() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpaEffYyE() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpaEffMmE() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpaLastDateOfService() As Char
            ''' <summary>
            ''' RpaRfu is 14 characters and sits between the last date of service and the audit
            ''' fields, so its width fixes where the audit fields start.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)>
            Friend RpaRfu() As Char
            ''' <summary> Audit 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpaAuditId() As Char
            ''' <summary> Date of last update 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpaAuditDate() As Char
            ''' <summary> Time of last update, format is HHHHMMSS 	</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpaAuditTime() As Char

            ''' <summary>
            ''' Returns the record as text, one character per marshalled byte. The structure is
            ''' written to a temporary unmanaged block of its own marshalled size and copied into a
            ''' managed byte array, and the Finally releases the block even if the copy fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim numBytes As Integer = Marshal.SizeOf(Me)

                    Dim byteArray() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim bArrayPtr As IntPtr = Marshal.AllocHGlobal(numBytes)
                    Try
                        Marshal.StructureToPtr(Me, bArrayPtr, True)
                        Marshal.Copy(bArrayPtr, byteArray, 0, numBytes)
                    Finally
                        Marshal.FreeHGlobal(bArrayPtr)
                    End Try

                    ' ByteArrayToString maps byte values one to one, so a byte of 65 becomes "A"
                    ' and the result is numBytes characters long.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The error is shown to the user and then rethrown, so callers still receive
                    ' the failure as an ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new structure rather than changing this one; Me supplies only
            ''' the size and the type to read. If the text is longer than one record, all of it is
            ''' copied, but only the first record width is read.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text into unmanaged memory in the system ANSI
                    ' code page, one byte per character, which is the width the padding counts in.
                    Dim bArrayPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure reads a full record width from the copy, so a shorter str is
                    ' first padded with spaces to one whole record (126 chars for this layout) and
                    ' the read stays inside the copied text.
                    Dim tsWork As D_PERS_APPT.QDBIStruct = CType(Marshal.PtrToStructure(bArrayPtr, Me.GetType), D_PERS_APPT.QDBIStruct)
                    ' The unmanaged copy can be released here because PtrToStructure has already
                    ' filled tsWork with its own managed arrays.
                    Marshal.FreeHGlobal(bArrayPtr)
                    Return tsWork
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shared helper that turns marshalled bytes into text by appending Chr of each byte
            ''' value in order.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim iBuffLen As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array yields a blank record: a string of spaces as long as the
                    ' measured record size.
                    If byteArray Is Nothing Then
                        Return (New String(Space(1), iBuffLen))
                    End If
                    Dim strWork As String = ""
                    For Each chrVal As Byte In byteArray
                        strWork = strWork & Chr(chrVal).ToString
                    Next
                    Return (strWork)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes text as UTF-16, two bytes per character, so "AB" gives 4 bytes. It is
            ''' therefore not the inverse of ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_PERS_EXTRA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are Nothing in a default instance; only the New(dummy) constructor
        ''' allocates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Record values here are typed: dates are DateTime, amounts are Double, and RpeSeqNo and
        ''' RpeAuditTime are Integer. By contrast, every field in QDBIStruct is a character array.
        ''' </summary>
        Public RpeSsn0 As String
        Public RpeSsn As String
        Public RpeSsn02 As String
        Public RpeSsn2 As String
        Public RpeRepYear As String
        Public RpeRepMonth As String
        Public RpeDiNo As String
        Public RpeSeqNo As Integer
        Public RpeStatus As String
        Public RpeTransType As String
        Public RpeServBegDate As DateTime
        Public RpeServEndDate As DateTime
        Public RpeRetBase As Double
        Public RpeRetGross As Double
        Public RpeUnits As Double
        Public RpeContAmt As Double
        Public RpeBoContAmt As Double
        Public RpeFlag01 As String
        Public RpeFlag02 As String
        Public RpeFlag03 As String
        Public RpeFlag04 As String
        Public RpeFlag05 As String
        Public RpeFlagsRfu As String
        Public RpeRfu As String
        Public RpeAuditId As String
        Public RpeAuditDate As DateTime
        Public RpeAuditTime As Integer

        ''' <summary>
        ''' The dummy argument is never read. It provides a constructor that allocates Tag and
        ''' ExtraData, because Me.New() alone leaves every field at its default.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.New()
            Me.Tag = New Object
            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Shared instances that give Marshal.SizeOf something to measure for each layout; GetSize
        ''' reads them for their size only.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Returns the marshalled width of one record for the named data format. Only "QDBI"
        ''' selects the QDBI layout; the GoTo skips the HP measurement, so exactly one size is taken
        ''' and returned.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim iBuffLen As Integer
            ' The text is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
            ' QDBI size; any other value, empty included, gives the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then GoTo getSizeQDBI
            ' Any value other than QDBI falls through to the HP measurement, which returns before
            ' the QDBI label is reached.
            Try
                iBuffLen = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return iBuffLen

' Reached only through the GoTo above. The different error texts, GetSizeQDBI here and GetSizeMPE
' above, show which layout failed to measure.
getSizeQDBI:
            Try
                iBuffLen = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return iBuffLen
        End Function
    End Structure

End Class
