' Converts one employee-experience record between its .NET field values and flat fixed-width text,
' in one of two layouts. The layout is chosen by a format name: "QDBI" (case and surrounding
' blanks ignored) selects a 120-character layout, and any other name selects a 100-character HP
' layout. AsString runs each field through a QSSHPNET encoder into the matching private layout
' structure held in sQDBIInt or sHPInt, then marshals that structure to bytes and turns each byte
' into one character. FromString runs the same path in reverse. Both directions overwrite sQDBIInt
' or sHPInt, so those fields hold only the last record converted. Each conversion step shows a
' message box on failure and then rethrows.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY




    Partial Public Structure D_EMP_EXPERIENCE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Only the trimmed, upper-cased name "QDBI" picks the 120-character layout; every other
        ''' name is treated as HP. Fields are encoded into the layout structure first, and that
        ''' structure is marshaled only at the end, so one failing encoder aborts the whole record.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field follows one pattern: Nothing becomes blanks of the field
                        ' width, and otherwise PadRight widens a short value to that width.
                        ' PadRight never shortens, so an over-long value reaches the encoder at
                        ' full length. DiSsn alone goes through InflateString with a "0" fill, to
                        ' a width of 3.
                        If Not IsNothing(DiSsn) Then .DiSsn = QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False) Else .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The width argument matches the QDBI slot size: 9 for Ssn, 4 for Rating
                        ' and 8 for AuditTime. Each has no decimals.
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not IsNothing(ExpType) Then .ExpType = QSSHPNET.VBStrToHPStr(ExpType.PadRight(2), 2) Else .ExpType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not IsNothing(Years) Then .Years = QSSHPNET.VBStrToHPStr(Years.PadRight(2), 2) Else .Years = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' VBDateToHPUnsignedNum fills the 8-character DateStart, DateEnd and
                        ' AuditDate slots of this layout.
                        .DateStart = QSSHPNET.VBDateToHPUnsignedNum(DateStart)
                        .DateEnd = QSSHPNET.VBDateToHPUnsignedNum(DateEnd)
                        .Rating = QSSHPNET.VarToHPUnsignedNum(Rating, 4, 0)
                        If Not IsNothing(Employer) Then .Employer = QSSHPNET.VBStrToHPStr(Employer.PadRight(30), 30) Else .Employer = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not IsNothing(LeaveReason) Then .LeaveReason = QSSHPNET.VBStrToHPStr(LeaveReason.PadRight(30), 30) Else .LeaveReason = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not IsNothing(AuditId) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' sQDBIInt now holds this record's encoded fields, and its AsString
                        ' flattens them to 120 characters.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box appears before the rethrow, so it shows even when a caller
                    ' handles the exception. The new ApplicationException carries the original
                    ' message and stack trace as text only, not as an InnerException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' assume HP
                Try
                    ' The HP layout adds Ssn0 and DiNo and keeps DiSsn at 2 characters. It narrows
                    ' AuditId to 4 and stores dates, Rating and AuditTime with COMP encoders in
                    ' slots of 4, 2 and 4 characters. Output from the two branches is therefore
                    ' not interchangeable.
                    With sHPInt
                        If Not IsNothing(DiSsn) Then .DiSsn = QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2) Else .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Ssn0 is a single-digit slot placed just ahead of the 9-digit Ssn. It and
                        ' DiNo appear only in this layout.
                        .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0)
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not IsNothing(DiNo) Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not IsNothing(ExpType) Then .ExpType = QSSHPNET.VBStrToHPStr(ExpType.PadRight(2), 2) Else .ExpType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not IsNothing(Years) Then .Years = QSSHPNET.VBStrToHPStr(Years.PadRight(2), 2) Else .Years = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' VBDateToCOMP puts each date into a 4-character slot, whereas the QDBI
                        ' branch uses 8 digit characters for the same date.
                        .DateStart = QSSHPNET.VBDateToCOMP(DateStart)
                        .DateEnd = QSSHPNET.VBDateToCOMP(DateEnd)
                        ' Rating is declared with 4 digits but occupies 2 characters, and
                        ' AuditTime is declared with 8 digits but occupies 4.
                        .Rating = QSSHPNET.VarToCOMP(Rating, 4, 0)
                        If Not IsNothing(Employer) Then .Employer = QSSHPNET.VBStrToHPStr(Employer.PadRight(30), 30) Else .Employer = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not IsNothing(LeaveReason) Then .LeaveReason = QSSHPNET.VBStrToHPStr(LeaveReason.PadRight(30), 30) Else .LeaveReason = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not IsNothing(AuditId) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        ' The result has one character per marshaled byte, 100 in all. Employer
                        ' sits at offsets 28 to 57.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new structure built from str and leaves Me's own field values untouched. The
        ''' trimmed, upper-cased "QDBI" test decides the layout, so text must be read back with a
        ''' format name that selects the same layout it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_EXPERIENCE
            Try
                ' RtnObj starts from the constructor given Nothing. Any field the chosen layout
                ' does not carry, such as Ssn0 in the QDBI branch, keeps whatever that constructor
                ' sets.
                Dim RtnObj As New D_EMP_EXPERIENCE(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The parsed layout replaces sQDBIInt, so the value held there from any
                    ' earlier AsString is lost.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' The DiSsn slot was written 3 wide through InflateString. DeflateString
                        ' is called here with width 2, the same "0" fill and True.
                        RtnObj.DiSsn = QSSHPNET.DeflateString(New String(.DiSsn), 2, "0", True)
                        RtnObj.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(.Ssn), 0)
                        RtnObj.DiNo = QSSHPNET.DeflateString(New String(.DiSsn), 2, "0", True)
                        RtnObj.ExpType = QSSHPNET.HPStrToVBStr(New String(.ExpType))
                        RtnObj.Years = QSSHPNET.HPStrToVBStr(New String(.Years))
                        ' Dates are decoded from the unsigned digit text that
                        ' VBDateToHPUnsignedNum produced in AsString.
                        RtnObj.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateStart))
                        RtnObj.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateEnd))
                        RtnObj.Rating = QSSHPNET.HPUnsignedNumToVar(New String(.Rating), 0)
                        RtnObj.Employer = QSSHPNET.HPStrToVBStr(New String(.Employer))
                        RtnObj.LeaveReason = QSSHPNET.HPStrToVBStr(New String(.LeaveReason))
                        RtnObj.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        RtnObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                        RtnObj.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0)
                    End With
                Else
                    ' assume HP
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        RtnObj.DiSsn = QSSHPNET.HPStrToVBStr(New String(.DiSsn))
                        RtnObj.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(.Ssn0), 0)
                        RtnObj.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(.Ssn), 0)
                        RtnObj.DiNo = QSSHPNET.HPStrToVBStr(New String(.DiNo))
                        RtnObj.ExpType = QSSHPNET.HPStrToVBStr(New String(.ExpType))
                        RtnObj.Years = QSSHPNET.HPStrToVBStr(New String(.Years))
                        ' COMPToVBDate reads the 4-character date slots that VBDateToCOMP wrote.
                        RtnObj.DateStart = QSSHPNET.COMPToVBDate(New String(.DateStart))
                        RtnObj.DateEnd = QSSHPNET.COMPToVBDate(New String(.DateEnd))
                        ' Rating and AuditTime come back through COMPToVar with zero decimals,
                        ' mirroring VarToCOMP in AsString.
                        RtnObj.Rating = QSSHPNET.COMPToVar(New String(.Rating), 0)
                        RtnObj.Employer = QSSHPNET.HPStrToVBStr(New String(.Employer))
                        RtnObj.LeaveReason = QSSHPNET.HPStrToVBStr(New String(.LeaveReason))
                        RtnObj.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        RtnObj.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                        RtnObj.AuditTime = QSSHPNET.COMPToVar(New String(.AuditTime), 0)
                    End With
                End If
                ' RtnObj is returned as a fresh value, so the caller's copy does not share the
                ' layout structures.
                Return RtnObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY " &
                        "and structure>D_EMP_EXPERIENCE.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY " &
                        "and structure>D_EMP_EXPERIENCE.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ' convert from Object to String - IMasterfileRetriever
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
                            Implements IMasterfileRetriever.ObjectToString
            ' obj is never read. The text is built from Me's fields, so callers must call this on
            ' the record they want converted.
            Return AsString(DataFormatString)
        End Function

        ' convert from String to Object - IMasterfileRetriever
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) _
                            As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new structure is boxed as IMasterfileRetriever. This instance changes only
            ' through the shared layout field that FromString overwrites.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The fixed 100-character HP record. Each field is a char array marshaled by value at its
        ''' SizeConst length, one byte per character, placed in declaration order with no
        ''' separators. DiSsn takes offsets 0 to 1, Ssn0 takes 2, Ssn 3 to 11, DiNo 12 to 13,
        ''' ExpType 14 to 15, Years 16 to 17, DateStart 18 to 21, DateEnd 22 to 25, Rating 26 to 27,
        ''' Employer 28 to 57, LeaveReason 58 to 87, AuditId 88 to 91, AuditDate 92 to 95 and
        ''' AuditTime 96 to 99. Resizing or reordering any field shifts every later column.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Ssn0() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ExpType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Years() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateStart() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateEnd() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Rating() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Employer() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend LeaveReason() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory and back into a managed byte array, which
            ''' yields exactly the byte image of the record layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is freed in the Finally block, so it is released even if
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character through Chr. Bytes above 127 therefore map
                    ' through the ANSI code page, and the text length always equals size.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Returns a new HPStruct. Me supplies only its size and type, and none of its field
            ''' values are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    ' The text goes back through the ANSI code page. PtrToStructure then reads
                    ' SizeOf bytes from the start, so a shorter str is first padded with spaces to a
                    ' full record: 100 characters for HP.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object
                    ' PtrToStructure reads exactly size bytes from the buffer into fresh char
                    ' arrays. Any characters in str beyond the 100th are ignored.
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim RtnStruc As HPStruct = CType(obj, HPStruct)
                    ' The ANSI buffer is released only after PtrToStructure has copied it into
                    ' managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return RtnStruc
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' A Nothing array yields a blank record of the HP marshaled size, which is 100 spaces.
            ''' Otherwise each byte maps to one character, so the length follows the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim StringSize As Int32 = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), StringSize)
                    Dim builder As StringBuilder = New StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        builder.Append(Chr(CInt(b)))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character, so a 100-character record
            ''' gives 200 bytes. That is not the one-byte-per-character form that AsString and
            ''' FromString marshal.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The fixed 120-character QDBI record follows the same one-byte-per-character
            ''' marshaling. DiSsn takes offsets 0 to 2, Ssn 3 to 11, ExpType 12 to 13, Years 14 to
            ''' 15, DateStart 16 to 23, DateEnd 24 to 31, Rating 32 to 35, Employer 36 to 65,
            ''' LeaveReason 66 to 95, AuditId 96 to 103, AuditDate 104 to 111 and AuditTime 112 to
            ''' 119.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ExpType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Years() As Char

            ''' <summary>
            ''' Dates here take 8 characters each, twice the HP slot width, because they hold
            ''' unsigned digit text rather than COMP values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStart() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateEnd() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Rating() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Employer() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend LeaveReason() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy path as HPStruct.AsString, but over this layout's 120
            ''' bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The unmanaged buffer is freed even if marshaling or copying fails.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each marshaled byte becomes one character, so a QDBI record is 120
                    ' characters long.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY " &
                            "and structure>D_EMP_EXPERIENCE.  message>" &
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
