' Converts an employee education record between its public fields and two fixed-width text
' layouts, chosen by a format name: "QDBI" or any other name, which selects the HP layout.
' AsString copies each field into a shared layout structure and asks that structure for its
' string. FromString parses a string into the same shared structure and copies the values into a
' new record. The interface methods only delegate to these two. The layout structures are Shared,
' so every instance and every call reuses and overwrites the same buffers. A UTF-16 byte helper
' for the degree record's QDBI layout sits alongside.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure D_EMP_DEGREE
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian with two bytes per character, so "AB"
            ''' yields 4 bytes; a Nothing argument makes GetBytes throw, which lands in the catch
            ''' below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch Ex As Exception
                    ' This error pattern repeats through the file: a modal message box that blocks
                    ' until dismissed, then an ApplicationException whose text carries the
                    ' original message and stack trace. The caller still receives an exception
                    ' after the dialog closes.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
	
	Partial Public Structure D_EMP_EDUCATION
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The constructor sets this to a new Object, but a record declared without that
        ''' constructor leaves it Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Neither AsString nor FromString reads or writes this dictionary, so anything stored here
        ''' never reaches the fixed-width text.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No method in this structure sets this flag, so records built by FromString come back
        ''' with it False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' The HP layout stores 2 characters, while QDBI stores 3, filled with "0" by
        ''' InflateString.
        ''' </summary>
        Public DiSsn As String
        ''' <summary>
        ''' Only the HP branch writes and reads this field, so a record read from QDBI text has Ssn0
        ''' = 0.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        ''' <summary>
        ''' Only the HP branch writes this field; the QDBI read fills it from the stored DiSsn text.
        ''' </summary>
        Public DiNo As String
        Public DateSubmitted As Date
        Public DateCompleted As Date
        Public Course As String
        Public CourseTitle As String
        Public College As Integer
        ''' <summary>
        ''' Converted with 5 digits and 2 decimals in both layouts: packed in HP, signed in QDBI.
        ''' </summary>
        Public SemUnits As Double
        Public Request As String
        Public Eligibility As String
        Public EligibilityFlag As String
        Public FlagRfu As String
        Public Rfu As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
#Region "    Universal Declarations "

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so a dummy string selects this
        ''' initializer; its value is ignored, and FromString passes Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so " qdbi "
        ''' picks the QDBI size here just as it picks QDBI there.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Every name except "QDBI" measures the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf(Of T) measures the marshalled layout of the type, so the result does
                    ' not depend on what the shared value currently holds.
                    Return Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The same normalization as GetSize, so "qdbi" and " QDBI " both take the first case
            ' and every other string takes Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' The value is padded to 3 and then inflated with "0"; a Nothing field
                            ' is sent as 3 spaces.
                            If DiSsn IsNot Nothing Then .DiSsn = InflateString(DiSsn.PadRight(3), 3, "0", False) Else .DiSsn = InflateString(Space(3), 3, "0", False)
                            ' The width 9 and scale 0 here match the HP branch and the 9-character
                            ' HPStruct.Ssn field.
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            .DateSubmitted = VBDateToHPUnsignedNum(DateSubmitted)
                            .DateCompleted = VBDateToHPUnsignedNum(DateCompleted)
                            ' PadRight fills short text to the field width, so "MATH" becomes
                            ' "MATH" plus four spaces. PadRight never shortens, so longer text
                            ' reaches VBStrToHPStr at full length. Nothing becomes 8 spaces, so
                            ' the helper never receives null.
                            If Course IsNot Nothing Then .Course = VBStrToHPStr(Course.PadRight(8), 8) Else .Course = VBStrToHPStr(Space(8), 8)
                            If CourseTitle IsNot Nothing Then .CourseTitle = VBStrToHPStr(CourseTitle.PadRight(30), 30) Else .CourseTitle = VBStrToHPStr(Space(30), 30)
                            .College = VarToHPUnsignedNum(College, 6, 0)
                            ' Scale 2 matches the 2 passed to QDBISignedNumToVar in FromString, so
                            ' both decimals survive a round trip.
                            .SemUnits = VarToQDBISignedNum(SemUnits, 5, 2)
                            If Request IsNot Nothing Then .Request = VBStrToHPStr(Request.PadRight(1), 1) Else .Request = VBStrToHPStr(Space(1), 1)
                            If Eligibility IsNot Nothing Then .Eligibility = VBStrToHPStr(Eligibility.PadRight(1), 1) Else .Eligibility = VBStrToHPStr(Space(1), 1)
                            If EligibilityFlag IsNot Nothing Then .EligibilityFlag = VBStrToHPStr(EligibilityFlag.PadRight(1), 1) Else .EligibilityFlag = VBStrToHPStr(Space(1), 1)
                            If FlagRfu IsNot Nothing Then .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(7), 7) Else .FlagRfu = VBStrToHPStr(Space(7), 7)
                            If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(7), 50) Else .Rfu = VBStrToHPStr(Space(7), 50)
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' The string comes from the shared structure, so it must be taken
                            ' before another call on any record overwrites sQDBIInt.
                            Return (sQDBIInt.AsString)
                        End With
                    Catch Ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                    End Try
                Case Else
                    Try
                        ' Each of the 18 HPStruct members declared below is assigned here in
                        ' declaration order, so no value from an earlier call survives in them.
                        With sHPInt
                            If DiSsn IsNot Nothing Then .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2) Else .DiSsn = VBStrToHPStr(Space(2), 2)
                            .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            If DiNo IsNot Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)
                            ' Dates are stored as COMP values in 4-character fields and read back
                            ' by COMPToVBDate.
                            .DateSubmitted = VBDateToCOMP(DateSubmitted)
                            .DateCompleted = VBDateToCOMP(DateCompleted)
                            If Course IsNot Nothing Then .Course = VBStrToHPStr(Course.PadRight(8), 8) Else .Course = VBStrToHPStr(Space(8), 8)
                            If CourseTitle IsNot Nothing Then .CourseTitle = VBStrToHPStr(CourseTitle.PadRight(30), 30) Else .CourseTitle = VBStrToHPStr(Space(30), 30)
                            .College = VarToHPUnsignedNum(College, 6, 0)
                            ' The 5 digits with 2 decimals are packed into the 4-character
                            ' SemUnits field; FromString unpacks with the same 5 and 2.
                            .SemUnits = VarToCOMP3(SemUnits, 5, 2)
                            If Request IsNot Nothing Then .Request = VBStrToHPStr(Request.PadRight(1), 1) Else .Request = VBStrToHPStr(Space(1), 1)
                            If Eligibility IsNot Nothing Then .Eligibility = VBStrToHPStr(Eligibility.PadRight(1), 1) Else .Eligibility = VBStrToHPStr(Space(1), 1)
                            If EligibilityFlag IsNot Nothing Then .EligibilityFlag = VBStrToHPStr(EligibilityFlag.PadRight(1), 1) Else .EligibilityFlag = VBStrToHPStr(Space(1), 1)
                            If FlagRfu IsNot Nothing Then .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(7), 7) Else .FlagRfu = VBStrToHPStr(Space(7), 7)
                            If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(50), 50) Else .Rfu = VBStrToHPStr(Space(50), 50)
                            ' Width 4 matches the SizeConst of HPStruct.AuditId.
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                            .AuditDate = VBDateToCOMP(AuditDate)
                            ' The time is written as an 8-digit COMP value with scale 0, mirrored
                            ' by COMPToVar with scale 0 on read.
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                            Return (sHPInt.AsString)
                        End With
                    Catch Ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

                    End Try
            End Select
        End Function

        ''' <summary>
        ''' The fields of Me are never changed, so callers must use the return value, as in rec =
        ''' rec.FromString(line, fmt). The result gets a fresh Tag and ExtraData from the dummy
        ''' constructor.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_EDUCATION
            Try
                Dim r As New D_EMP_EDUCATION(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed value is stored back into the shared buffer so that the
                        ' copies below read from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString with "0" reverses the inflation done in AsString, giving a
                        ' 2-character value.
                        r.DiSsn = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        r.Ssn = HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        r.DiNo = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        r.DateSubmitted = HPUnsignedNumToVBDate(sQDBIInt.DateSubmitted)
                        r.DateCompleted = HPUnsignedNumToVBDate(sQDBIInt.DateCompleted)
                        r.Course = HPStrToVBStr(sQDBIInt.Course)
                        r.CourseTitle = HPStrToVBStr(sQDBIInt.CourseTitle)
                        r.College = HPUnsignedNumToVar(sQDBIInt.College, 0)
                        ' The same scale 2 used when writing restores values such as 12.50 with
                        ' their decimals.
                        r.SemUnits = QDBISignedNumToVar(sQDBIInt.SemUnits, 2)
                        r.Request = HPStrToVBStr(sQDBIInt.Request)
                        r.Eligibility = HPStrToVBStr(sQDBIInt.Eligibility)
                        r.EligibilityFlag = HPStrToVBStr(sQDBIInt.EligibilityFlag)
                        r.FlagRfu = HPStrToVBStr(sQDBIInt.FlagRfu)
                        r.Rfu = HPStrToVBStr(sQDBIInt.Rfu)
                        r.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        r.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        r.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    Case Else
                        ' Mirrors the QDBI path: parse into sHPInt, then convert each member.
                        sHPInt = sHPInt.FromString(str)
                        r.DiSsn = HPStrToVBStr(sHPInt.DiSsn)
                        r.Ssn0 = HPUnsignedNumToVar(sHPInt.Ssn0, 0)
                        r.Ssn = HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        r.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        r.DateSubmitted = COMPToVBDate(sHPInt.DateSubmitted)
                        r.DateCompleted = COMPToVBDate(sHPInt.DateCompleted)
                        r.Course = HPStrToVBStr(sHPInt.Course)
                        r.CourseTitle = HPStrToVBStr(sHPInt.CourseTitle)
                        r.College = HPUnsignedNumToVar(sHPInt.College, 0)
                        ' COMP3ToVar takes the same 5 digits and 2 decimals that VarToCOMP3 used
                        ' when writing.
                        r.SemUnits = COMP3ToVar(sHPInt.SemUnits, 5, 2)
                        r.Request = HPStrToVBStr(sHPInt.Request)
                        r.Eligibility = HPStrToVBStr(sHPInt.Eligibility)
                        r.EligibilityFlag = HPStrToVBStr(sHPInt.EligibilityFlag)
                        r.FlagRfu = HPStrToVBStr(sHPInt.FlagRfu)
                        r.Rfu = HPStrToVBStr(sHPInt.Rfu)
                        r.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        r.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        r.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                End Select
                ' This line is reached only if every conversion succeeded; any failure jumps to
                ' the catch, so a half-filled record is never returned.
                Return r
            Catch Ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)

            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, and the current record is serialized.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record boxed as the interface without changing Me; callers must cast back
        ''' to D_EMP_EDUCATION to read its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' ByValArray with SizeConst marshals each member as an inline fixed-length run of
            ''' characters, which is what GetSize measures. Each width must agree with the padding
            ''' and digit counts used in AsString.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateSubmitted() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateCompleted() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Course() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend CourseTitle() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend College() As Char
            ''' <summary>
            ''' Holds the packed 5-digit, 2-decimal value produced by VarToCOMP3.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SemUnits() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Request() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Eligibility() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EligibilityFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend FlagRfu() As Char
            ''' <summary>
            ''' The widest member; the HP branch pads Rfu to 50 before writing it here.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
        End Structure

        ''' <summary>
        ''' One Shared buffer per layout is used by every record and every call to GetSize, AsString
        ''' and FromString, so calls made at the same time on different records share this same
        ''' storage.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

#End Region
    End Structure

End Class
