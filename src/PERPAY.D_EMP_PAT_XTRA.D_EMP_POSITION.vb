' Converts fixed-width text records to and from field layouts, using interop marshalling over
' unmanaged memory. D_EMP_PAT_XTRA holds two private layouts, HPStruct and QDBIStruct. Each
' layout's AsString writes its fields to a buffer and reads them back as one character per byte.
' Each layout's FromString pads a string to the record width and reads the fields back out of an
' ANSI copy. D_EMP_POSITION holds one position row as public fields, with a constructor that
' allocates its arrays and a GetSize that gives the record width for a named format.
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANOR.Processing
Imports TELTANOR.Utility
Imports TELTANOR.SystemFramework


Partial Public Class PERPAY


#Region "Structures"
Partial Public Structure D_EMP_PAT_XTRA
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' HP record layout, where each Char array marshals as one ANSI byte per element, so the widths
    ''' add up to a 92-character record. Declaration order is record order, so widening or moving
    ''' one field shifts every field after it.
    ''' </summary>
    Private Structure HPStruct

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatExDiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatExSsn0() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PatExSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatExDiNo() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatExDi() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatExSch() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatExType() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatExRfu() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatExCode() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PatExData() As Char
        ''' <summary>
        ''' The three audit fields are 4 characters wide here but 8 wide in QDBIStruct.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatExAuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatExAuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatExAuditTime() As Char

        ''' <summary>
        ''' Gives the record as a string exactly as wide as the marshalled layout, with each byte of
        ''' the buffer becoming one character.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim siSize As Integer = Marshal.SizeOf(Me)
                Dim bytArray(Marshal.SizeOf(Me) - 1) As Byte
                Dim intptrBuf As IntPtr = Marshal.AllocHGlobal(siSize)
                Try
                    ' StructureToPtr lays the fields into the buffer in declaration order, and the
                    ' copy then takes exactly siSize bytes back out.
                    Marshal.StructureToPtr(Me, intptrBuf, True)
                    Marshal.Copy(intptrBuf, bytArray, 0, siSize)
                Finally
                    ' The buffer is released in Finally, so it is freed even if the marshalling or
                    ' the copy throws.
                    Marshal.FreeHGlobal(intptrBuf)
                End Try
                ' One character per byte, so an HP record always comes back 92 characters long.
                Return ByteArrayToString(bytArray)
            Catch ex As Exception
                ' The user sees a message box, and the caller then gets an ApplicationException
                ' carrying the original message and stack trace as text only, not as an inner
                ' exception.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        '''<summary>Fills self from string pointer.</summary>
        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Marshal.SizeOf(Me)
                ' The string is copied to unmanaged memory as ANSI, one byte per character.
                ' PtrToStructure then reads the full record width from that copy, so a shorter
                ' string is first padded with spaces to that many characters.
                Dim intptrStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                ' PtrToStructure reads exactly the record width from the copy, so any characters
                ' past that width are ignored. For example, a 30-character string fills PatExDiSsn
                ' through PatExCode (2+1+9+2+2+4+1+1+8 = 30) and leaves PatExData and the audit
                ' fields all spaces.
                Dim t As Object = Marshal.PtrToStructure(intptrStr, Me.GetType())
                Dim newStruct As HPStruct
                ' A Nothing string gives a zero pointer, and PtrToStructure then gives back
                ' Nothing. In that case a default structure is returned, with its arrays left
                ' Nothing.
                If t Is Nothing Then
                    Dim tmpStruct As New HPStruct
                    newStruct = tmpStruct
                Else
                    newStruct = DirectCast(t, HPStruct)
                End If
                ' PtrToStructure has already copied the characters into managed arrays, so the
                ' ANSI copy can be freed before returning.
                Marshal.FreeHGlobal(intptrStr)
                Return newStruct
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        ''' <summary>
        ''' Turns marshalled bytes into text one character per byte, so the string length always
        ''' equals the byte count.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim size As Integer
                size = Marshal.SizeOf(sHPInt)
                If (byteArray Is Nothing) Then
                    ' A Nothing array yields a string of spaces as wide as the shared sHPInt
                    ' instance.
                    Return New [String](Space(1), size)
                End If
                Dim strBuff As New System.Text.StringBuilder
                Dim b As Byte
                For Each b In byteArray
                    ' Chr maps bytes 0 to 127 directly, while higher values are translated through
                    ' the system's ANSI code page.
                    strBuff.Append(Chr(CInt(b)))
                Next
                Return strBuff.ToString()
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Encodes as UTF-16, two bytes per character, so a 92-character record gives 184 bytes
        ''' rather than the one-byte-per-character layout AsString reads.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim enc As New System.Text.UnicodeEncoding()
                Return enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' QDBI record layout, 100 characters at one byte each. PatExDiSsn is 3 wide, there is no Ssn0,
    ''' DiNo or Di field, and the audit fields are 8 wide. An HP string therefore cannot be read as
    ''' a QDBI record directly; fields must be moved one by one.
    ''' </summary>
    Private Structure QDBIStruct

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PatExDiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PatExSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatExSch() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatExType() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatExRfu() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatExCode() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PatExData() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatExAuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatExAuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatExAuditTime() As Char



        ''' <summary>
        ''' Same conversion as HPStruct.AsString, giving a 100-character string.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim siSize As Integer = Marshal.SizeOf(Me)
                Dim bytArray(Marshal.SizeOf(Me) - 1) As Byte
                Dim intptrBuf As IntPtr = Marshal.AllocHGlobal(siSize)
                Try
                    Marshal.StructureToPtr(Me, intptrBuf, True)
                    Marshal.Copy(intptrBuf, bytArray, 0, siSize)
                Finally
                    Marshal.FreeHGlobal(intptrBuf)
                End Try
                Return ByteArrayToString(bytArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        '''<summary>Fills self from string pointer.</summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
                Marshal.SizeOf(Me)
                ' A shorter string is padded with spaces to 100 characters. For example, 26
                ' characters fill PatExDiSsn through PatExCode, and everything from PatExData on
                ' is spaces.
                Dim intptrStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                Dim t As Object = Marshal.PtrToStructure(intptrStr, Me.GetType())
                Dim newStruct As QDBIStruct
                ' As in the HP layout, a Nothing string ends here and returns a default structure
                ' whose arrays are Nothing.
                If t Is Nothing Then
                    Dim tmpStruct As New QDBIStruct
                    newStruct = tmpStruct
                Else
                    newStruct = DirectCast(t, QDBIStruct)
                End If
                Marshal.FreeHGlobal(intptrStr)
                Return newStruct
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim size As Integer
                ' Width for the all-spaces result comes from the shared sQDBIInt instance.
                size = Marshal.SizeOf(sQDBIInt)
                If (byteArray Is Nothing) Then
                    Return New [String](Space(1), size)
                End If
                Dim strBuff As New System.Text.StringBuilder
                Dim b As Byte
                For Each b In byteArray
                    strBuff.Append(Chr(CInt(b)))
                Next
                Return strBuff.ToString()
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' UTF-16 output, so 100 characters become 200 bytes.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim enc As New System.Text.UnicodeEncoding()
                Return enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

    End Structure
End Structure


Partial Public Structure D_EMP_POSITION
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Tag and ExtraData are only allocated by the String constructor. A structure made with plain
    ''' New, or left as a default value, has both set to Nothing.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    #Region "DataMembers"

    Public IsDirty As Boolean

    Public DiSsn As String
    Public Ssn0 As Integer
    Public Ssn As Integer
    Public Dist As String
    Public Ssn10 As Integer
    Public Ssn1 As Integer
    Public Year As String
    Public PositNo As Integer
    Public DiNo As String
    Public YrNo As String
    Public PositionNo As Integer
    Public DateStart As Date
    Public DateEnd As Date
    Public AdvanceDate As Date
    Public SalarySched As String
    Public RangeOrClass As String
    Public [Step] As String
    Public AdvanceSched As String
    Public AdvanceRange As String
    Public AdvanceStep As String
    Public MonthsYear As Double
    Public DaysYear As Double
    Public HoursDay As Double
    Public ContractType As String
    Public PrimePosFlag As String
    Public BenefitsFlag As String
    Public SeniorityFlag As String
    Public SchedEditFlag As String
    Public WorkWeek As Integer
    Public AllowOverrideFlag As String
    Public FrozenPlacement As String
    Public Percent As Double
    Public Word1 As Integer
    Public Word2 As Integer
    Public Word3 As Integer
    Public Word4 As Integer
    Public TotSeniorityHrs As Double
    Public ShiftWorked As String
    Public RateType As String
    Public PayrollBase As Double
    Public AnnualBase As Double
    Public AddtlPay As Double
    Public BonusPct As Double
    Public PerDiem As Double
    Public BenefitAmount As Double
    Public DegreePay As Double
    Public LongBonus As Double
    Public OtherBonus As Double
    Public WorkCalendar As Integer
    Public Component1Days As Double
    Public Component2Days As Double
    Public PaySchedule As String
    Public LongRule As String
    Public DaysValidFlag As String
    Public Days As Double
    Public PercentBonus As Double
    Public PerDiemBonus As Double
    Public EffDate As Date
    Public UploadPayDate As Date
    Public ProjAnnBase As Double
    Public ProjAdditional As Double
    Public ProjPercent As Double
    Public ProjPerDiem As Double
    Public ProjDegree As Double
    Public ProjLongevity As Double
    Public ProjOther As Double
    Public AuditDate As Date
    Public AuditTime As Integer
    Public AuditId As String
    Public SeqNo As Integer
    Public ContractNo As Integer
    Public AbtLocation As Integer
    Public JhPafComment As String
    ''' <summary>
    ''' Allocated by the String constructor with 7 entries, indices 0 to 6; otherwise Nothing.
    ''' </summary>
    <ArraySize(6)> Public DowFlag() As String
    Public Pp83AreaValid As String
    <ArraySize(6)> Public DowHrsDay() As Double
    Public JhPafAction As String
    Public JhPafDate As Date
    Public OverlapDays As Integer
    ''' <summary>
    ''' Allocated by the String constructor with 64 entries, indices 0 to 63.
    ''' </summary>
    <ArraySize(63)> Public BenMaskX() As String
    Public AbtWorkCalendar As Integer
    Public WorkCalendarFlag As String
    Public AbtWorkCalendarFlag As String
    Public PayrollEnd As String
    Public PayrollEndUpdDate As Date
    #End Region

    ''' <summary>
    ''' Shared instances measured by GetSize. The width comes from their layout and not from any
    ''' row's data, so GetSize works before any row exists.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

#Region "Exernal Methods"
    ''' <summary>
    ''' The argument is never read. A Visual Basic structure cannot declare a parameterless
    ''' constructor, so this overload is the way to get a value with its arrays and dictionary
    ''' allocated.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
        ' A Visual Basic array bound is the upper index, so New String(6) {} holds 7 elements and
        ' New String(63) {} holds 64.
        DowFlag = New String(6) {}
        DowHrsDay = New Double(6) {}
        BenMaskX = New String(63) {}
    End Sub

    ''' <summary>
    ''' The value is trimmed and upper-cased before the comparison, so lowercase "qdbi" also
    ''' returns the QDBI size. Any other value returns the HP size, including Nothing and an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        If (Trim(UCase(DataFormatString)) = "QDBI") Then
            Try
                ' Measures the marshalled width of the shared QDBI instance. Callers can use this
                ' value to size or split fixed-width buffers.
                Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        Else
            Try
                ' Every format name other than QDBI falls through to the shared HP instance's
                ' width. The error text for this branch names GetSizeMPE.
                Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End If
    End Function
#End Region

End Structure

#End Region

End Class
