' Turns the public fields of a D_EMP_JOB_HIST record into a fixed-width string in one of two
' layouts, chosen by a format string, and shows in D_EMP_INSERVICE.QDBIStruct how such a layout is
' turned into text and back. AsString copies each field into a Shared layout structure, converting
' strings, numbers and dates with helpers such as VBStrToHPStr and VarToCOMP3, then returns that
' structure's own AsString. QDBIStruct.AsString marshals the structure to unmanaged memory, copies
' out its bytes and makes one character per byte. FromString takes the reverse path from a padded
' string. Because both layout instances are Shared, every record writes into the same scratch
' structure, so each conversion must finish before the next one starts.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


    Partial Public Structure D_EMP_INSERVICE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "RECORDLAYOUT"
        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order. Each ByValArray's SizeConst
        ''' fixes that field's width in the record, so the total record length comes from these
        ''' constants and not from the data.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend InsComponent() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Institution() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend InserviceHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the marshaled layout, not the managed structure. The
                    ' buffer and the byte array both get this length, so the copy below fills the
                    ' array exactly.
                    Dim srcLen As Integer = Marshal.SizeOf(Me)
                    Dim srcarray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim srcPtr As IntPtr = Marshal.AllocHGlobal(srcLen)
                    Try
                        ' StructureToPtr writes the fixed-width arrays into the unmanaged block.
                        ' Marshal.Copy then moves exactly srcLen bytes into the managed array.
                        Marshal.StructureToPtr(Me, srcPtr, True)
                        Marshal.Copy(srcPtr, srcarray, 0, srcLen)
                    Finally
                        ' The Finally block frees the unmanaged block even when the marshal or
                        ' copy step throws.
                        Marshal.FreeHGlobal(srcPtr)
                    End Try
                    AsString = ByteArrayToString(srcarray)
                Catch ex As Exception
                    ' Every Catch in this file follows this pattern. The error is shown in a
                    ' message box, which waits for the user, and is then thrown again as an
                    ' ApplicationException. That exception's text holds the original message and
                    ' stack trace, but the original exception is not passed on as its
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function  'AsString
            ''' <summary>
            ''' Leaves Me unchanged and returns a new QDBIStruct, so callers must use the return
            ''' value. Short input is right-padded with spaces to the record length, so "12" fills
            ''' the first two positions and blanks the rest. Longer input is not cut here, but only
            ''' the bytes the layout covers are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim srcLen As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the text as ANSI bytes followed by a terminating
                    ' null into newly allocated unmanaged memory.
                    Dim srcPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(srcLen)))
                    ' PtrToStructure returns a boxed copy of the structure, so DirectCast unboxes
                    ' it. The copy no longer depends on srcPtr, which is why the next line can
                    ' free that memory.
                    Dim U = DirectCast(Marshal.PtrToStructure(srcPtr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(srcPtr)
                    FromString = U
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function  'FromString
            ''' <summary>
            ''' Maps each byte to one character, so the string length equals the byte count. For
            ''' example, the bytes 48, 65 give "0A".
            ''' </summary>
            Private Overloads Shared Function ByteArrayToString _
            (ByVal byteArray() As Byte) As String
                Dim obsMsg As String
                Try
                    ' When no array is given, the blank result uses the marshaled size of the
                    ' shared sQDBIInt instance as its length.
                    Dim strLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        obsMsg = New String(CChar(Space(1)), strLen)
                        ByteArrayToString = obsMsg
                        ' The function result is already set, so Exit Try skips the conversion
                        ' loop.
                        Exit Try
                    End If
                    Dim sb As New StringBuilder
                    Dim ch As Byte
                    For Each ch In byteArray
                        ' Chr maps bytes 0 to 127 straight to ASCII. Bytes 128 to 255 go through
                        ' the system ANSI code page.
                        sb.Append(Chr(ch))
                    Next ch
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function  'ByteArrayToString
            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, with no byte-order
            ''' mark, so "AB" becomes 65, 0, 66, 0. This is not the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_INSERVICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'QDBIStruct
#End Region
    End Structure  'D_EMP_INSERVICE
    ''' <summary>
    ''' D_EMP_JOB_HIST Datafile
    ''' </summary>
    <Serializable()> Partial Public Structure D_EMP_JOB_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the New(dummy) constructor. A default-initialized
        ''' record leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        ''' <summary>
        ''' Ssn0, Dist, Ssn10, Ssn1, Year, DiNo, YrNo and PositionNo are written only into the
        ''' non-QDBI layout. The QDBI branch of AsString ignores them.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public YrSsn As String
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
        Public SalarySched As String
        Public RangeOrClass As String
        Public [Step] As String
        Public Percent As Double
        Public PrimePosFlag As String
        Public SeniorityFlag As String
        Public TotSeniorityHrs As Double
        Public PayAmount As Double
        Public JobFte As Double
        Public JobCode As Integer
        Public ExperienceType As String
        Public AuditId As String
        Public AuditDate As Date
        ''' <summary>
        ''' Written as an unsigned number of up to 8 digits in both layouts.
        ''' </summary>
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared scratch layouts filled by AsString. All records of this type write into the same
        ''' two instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless constructor, so this one
        ''' takes an argument it never reads. Its only effect is to create Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "RECORDLAYOUT"
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is trimmed and upper-cased before the match, so "qdbi" and " QDBI "
            ' both pick the QDBI layout. Any other text picks the other layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' In QDBI, DiSsn is padded to 3 characters and passed to InflateString
                            ' with "0". The other layout uses only 2 characters. A Nothing string
                            ' becomes spaces of the field width, here and on every string field
                            ' below.
                            If Not DiSsn Is Nothing Then .DiSsn = InflateString(DiSsn.PadRight(3), 3, "0", False) Else .DiSsn = InflateString(Space(3), 3, "0", False)
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            ' QDBI stores YrSsn at width 4 through VBStrToQDBIYear with the
                            ' pattern "XXXX". The other layout stores 2 plain characters.
                            If Not YrSsn Is Nothing Then .YrSsn = VBStrToQDBIYear(YrSsn.PadRight(4), "XXXX") Else .YrSsn = VBStrToQDBIYear(Space(4), "XXXX") 'X
                            .PositNo = VarToHPUnsignedNum(PositNo, 6, 0)
                            ' QDBI dates use VBDateToHPUnsignedNum, while the other layout uses
                            ' VBDateToCOMP for the same three date fields.
                            .DateStart = VBDateToHPUnsignedNum(DateStart)
                            .DateEnd = VBDateToHPUnsignedNum(DateEnd)
                            ' PadRight only lengthens. "A" becomes "A ", but a value longer than
                            ' the width reaches VBStrToHPStr unchanged, along with the width
                            ' argument.
                            If Not SalarySched Is Nothing Then .SalarySched = VBStrToHPStr(SalarySched.PadRight(2), 2) Else .SalarySched = VBStrToHPStr(Space(2), 2) 'X
                            If Not RangeOrClass Is Nothing Then .RangeOrClass = VBStrToHPStr(RangeOrClass.PadRight(4), 4) Else .RangeOrClass = VBStrToHPStr(Space(4), 4) 'X
                            If Not [Step] Is Nothing Then .Step = VBStrToHPStr([Step].PadRight(2), 2) Else .Step = VBStrToHPStr(Space(2), 2) 'X
                            ' Each numeric field gets the same pair of width arguments in both
                            ' layouts: Percent 3,4, TotSeniorityHrs 5,2, PayAmount 9,2, JobFte
                            ' 3,4, JobCode 6,0. Only the conversion helper differs.
                            .Percent = VarToQDBISignedNum(Percent, 3, 4)
                            If Not PrimePosFlag Is Nothing Then .PrimePosFlag = VBStrToHPStr(PrimePosFlag.PadRight(2), 2) Else .PrimePosFlag = VBStrToHPStr(Space(2), 2) 'X
                            If Not SeniorityFlag Is Nothing Then .SeniorityFlag = VBStrToHPStr(SeniorityFlag.PadRight(2), 2) Else .SeniorityFlag = VBStrToHPStr(Space(2), 2) 'X
                            .TotSeniorityHrs = VarToQDBISignedNum(TotSeniorityHrs, 5, 2)
                            .PayAmount = VarToQDBISignedNum(PayAmount, 9, 2)
                            .JobFte = VarToQDBISignedNum(JobFte, 3, 4)
                            .JobCode = VarToHPUnsignedNum(JobCode, 6, 0)
                            If Not ExperienceType Is Nothing Then .ExperienceType = VBStrToHPStr(ExperienceType.PadRight(2), 2) Else .ExperienceType = VBStrToHPStr(Space(2), 2) 'X
                            ' AuditId is 8 characters here but 4 in the other layout. A value such
                            ' as "ABCDEFGH" keeps all 8 characters here, but the other branch pads
                            ' nothing and passes width 4.
                            If Not AuditId Is Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8) 'X
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        End With
                        ' The fixed-width text comes from the shared layout instance that was just
                        ' filled, not from this record directly.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every other format name, including an empty one.
                Case Else
                    Try
                        With sHPInt
                            If Not DiSsn Is Nothing Then .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2) Else .DiSsn = VBStrToHPStr(Space(2), 2) 'X
                            ' Ssn0 and Ssn10 are one-digit fields. Ssn and Ssn1 get 9 digits.
                            .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            If Not YrSsn Is Nothing Then .YrSsn = VBStrToHPStr(YrSsn.PadRight(2), 2) Else .YrSsn = VBStrToHPStr(Space(2), 2) 'X
                            If Not Dist Is Nothing Then .Dist = VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = VBStrToHPStr(Space(2), 2) 'X
                            .Ssn10 = VarToHPUnsignedNum(Ssn10, 1, 0)
                            .Ssn1 = VarToHPUnsignedNum(Ssn1, 9, 0)
                            If Not Year Is Nothing Then .Year = VBStrToHPStr(Year.PadRight(2), 2) Else .Year = VBStrToHPStr(Space(2), 2) 'X
                            .PositNo = VarToHPUnsignedNum(PositNo, 6, 0)
                            If Not DiNo Is Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2) 'X
                            If Not YrNo Is Nothing Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = VBStrToHPStr(Space(2), 2) 'X
                            .PositionNo = VarToHPUnsignedNum(PositionNo, 6, 0)
                            ' This layout writes DateStart, DateEnd and AuditDate with
                            ' VBDateToCOMP.
                            .DateStart = VBDateToCOMP(DateStart)
                            .DateEnd = VBDateToCOMP(DateEnd)
                            If Not SalarySched Is Nothing Then .SalarySched = VBStrToHPStr(SalarySched.PadRight(2), 2) Else .SalarySched = VBStrToHPStr(Space(2), 2) 'X
                            If Not RangeOrClass Is Nothing Then .RangeOrClass = VBStrToHPStr(RangeOrClass.PadRight(4), 4) Else .RangeOrClass = VBStrToHPStr(Space(4), 4) 'X
                            If Not [Step] Is Nothing Then .Step = VBStrToHPStr([Step].PadRight(2), 2) Else .Step = VBStrToHPStr(Space(2), 2) 'X
                            ' Signed decimal fields go through VarToCOMP3, while JobCode and
                            ' AuditTime below use VarToCOMP.
                            .Percent = VarToCOMP3(Percent, 3, 4)
                            If Not PrimePosFlag Is Nothing Then .PrimePosFlag = VBStrToHPStr(PrimePosFlag.PadRight(2), 2) Else .PrimePosFlag = VBStrToHPStr(Space(2), 2) 'X
                            If Not SeniorityFlag Is Nothing Then .SeniorityFlag = VBStrToHPStr(SeniorityFlag.PadRight(2), 2) Else .SeniorityFlag = VBStrToHPStr(Space(2), 2) 'X
                            .TotSeniorityHrs = VarToCOMP3(TotSeniorityHrs, 5, 2)
                            .PayAmount = VarToCOMP3(PayAmount, 9, 2)
                            .JobFte = VarToCOMP3(JobFte, 3, 4)
                            .JobCode = VarToCOMP(JobCode, 6, 0)
                            If Not ExperienceType Is Nothing Then .ExperienceType = VBStrToHPStr(ExperienceType.PadRight(2), 2) Else .ExperienceType = VBStrToHPStr(Space(2), 2) 'X
                            ' Only 4 characters of AuditId fit in this layout, against 8 in QDBI.
                            If Not AuditId Is Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4) 'X
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        End With
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Reports the marshaled size of the chosen shared layout. That size depends only on the
        ''' layout, so it is the same for every record.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString, this comparison trims and upper-cases. "qdbi" or " QDBI" reports the
            ' QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared QDBI instance returns the fixed record length
                    ' of that layout.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' Every format name other than QDBI gets the size of the shared non-QDBI
                    ' layout, matching the Case Else branch of AsString.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If


        End Function
#End Region

    End Structure  'D_EMP_JOB_HIST

End Class
