' Holds the field set of the D_PC_POSITION record and the string-conversion helpers of
' D_PC_CELL_VALUE, both partial structures of PERPAY that implement IMasterfileRetriever. GetSize
' picks one of two marshalled layouts, QDBI or the default HP one, and returns the unmanaged size
' of a shared instance of it. The nested HPStruct and QDBIStruct turn themselves into a flat
' string by marshalling to unmanaged memory and mapping each byte to one character. They rebuild
' themselves from such a string by the reverse path. Each size and conversion helper shows
' failures in a message box and then rethrows them as an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Structure Definition - D_PC_POSITION - Extended Data Dictionary CONTAINER"

    Partial Public Structure D_PC_POSITION
        Implements IMasterfileRetriever
#Region "Embedded Structures"
        ''' <summary>
        ''' Members declared with Dim inside a structure are Public. A default-constructed structure
        ''' leaves Tag, ExtraData and the three arrays as Nothing; only the String constructor below
        ''' allocates them.
        ''' </summary>
        Dim Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region
#Region "Interface Members"
        ''' <summary>
        ''' RefDi, RefYear and Code appear again below with an Fm suffix and the same types.
        ''' </summary>
        Dim RefDi As String
        Dim RefYear As String
        Dim Code As Integer
#End Region

#Region "Structure Member Declarations"
        Dim RefDiFm As String
        Dim RefYearFm As String
        Dim CodeFm As Integer
        Dim Dist As Integer
        Dim Year As Integer
        Dim SchedDi As String
        Dim SchedYr As String
        Dim SchedNo As String
        Dim AuditDate As Date
        Dim AuditTime As Integer
        Dim AuditId As String
        Dim EffDate As Date
        Dim StartDate As Date
        Dim EndDate As Date
        Dim BoardDate As Date
        Dim Name As String
        Dim NameAbbr As String
        Dim Location As Integer
        Dim Notice As String
        Dim PayRate As Double
        Dim BudgetPay As Double
        Dim BudgetBenefits As Double
        Dim Rfu6 As String
        Dim DaysWeek As String
        Dim Shift As String
        Dim PayType As String
        Dim JobFte As Double
        Dim JobCat As Integer
        Dim JobCode As Integer
        Dim SchedRange As String
        Dim SchedStep As String
        Dim CalcFlag As String
        Dim ExperienceType As String
        Dim ApplOpenDate As Date
        Dim ApplCloseDate As Date
        Dim SeniorityClass As String
        Dim Bonus As Double
        Dim BonusPct As Double
        Dim PerDiem As Double
        Dim SplitFlag As String
        Dim Rfu2 As String
        Dim SupDiNo As String
        Dim SupPos As Integer
        Dim Rfu3 As String
        Dim ContractType As String
        Dim WorkCalendar As Integer
        Dim PositionStatus As String
        Dim RolloverStatus As String
        Dim MonthsYear As Double
        Dim DaysYear As Double
        Dim HoursDay As Double
        ''' <summary>
        ''' ArraySize(31) matches ReDim BenMaskX1(31) in the constructor. In Visual Basic that ReDim
        ''' gives bounds 0 to 31, so the array holds 32 elements.
        ''' </summary>
        <ArraySize(31)> Public BenMaskX1() As String
        Dim FteMultiplier As Double
        Dim JobSharingRule As String
        Dim UsePosForBens As String
        Dim OpenProjFlag As String
        Dim FlagRfu As String
        Dim Comment As String
        ''' <summary>
        ''' ReDim BonusCode(4) in the constructor gives bounds 0 to 4, which is five elements.
        ''' </summary>
        <ArraySize(4)> Public BonusCode() As String
        <ArraySize(31)> Public BenMaskX2() As String
        Dim MaxOverlapDays As Integer
        Dim SSType As String
        Dim SSFteFactor As String
        Dim SSAmount As Double
        Dim Rfu As String
#End Region

#Region "Structure Size Declarations"
        ''' <summary>
        ''' These shared instances are read only by GetSize, through Marshal.SizeOf. The result
        ''' comes from the marshalled layout of their type, not from the values they hold.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Visual Basic does not allow a parameterless structure constructor. The dummy argument is
        ''' never read and only selects this overload, which allocates Tag, ExtraData and the three
        ''' arrays.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim BenMaskX1(31)
            ReDim BonusCode(4)
            ReDim BenMaskX2(31)
        End Sub
#End Region

#Region "Structure Size Functions"
        ''' <summary>
        ''' The format name is upper-cased and trimmed before the test, so " qdbi " selects the QDBI
        ''' layout and every other value falls to the HP layout. Marshal.SizeOf reports the
        ''' unmanaged marshalled size, which can differ from the managed one.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch Ex As Exception
                    ' The error is shown before the throw. The original exception survives only as
                    ' text in the new message, not as InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_POSITION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_POSITION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_POSITION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_POSITION.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region

    End Structure

#End Region

#Region "Structure Definition - D_PC_CELL_VALUE"
    Partial Public Structure D_PC_CELL_VALUE
        Implements IMasterfileRetriever

#Region "Structure Size Functions"
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Marshals the structure into an unmanaged buffer of its marshalled size and copies
            ''' that buffer into a byte array. Each byte then becomes one character, so the string
            ''' is exactly Marshal.SizeOf characters long. The Finally block frees the buffer even
            ''' if StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' An upper bound of size minus one gives exactly iSize elements, which matches
                    ' the count that Marshal.Copy writes.
                    Dim ByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrWrite As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrWrite, True)
                        Runtime.InteropServices.Marshal.Copy(ptrWrite, ByteArray, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrWrite)
                    End Try
                    AsString = ByteArrayToString(ByteArray)
                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct read from the string and leaves Me unchanged, so callers must
            ''' use the return value. The input is padded with spaces to the marshalled size, so a
            ''' short string still fills every field. A longer string is not cut, and only its first
            ''' iSize bytes are read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text to the system ANSI code page before
                    ' the fields are read from it.
                    Dim ptStRead As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim st = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptStRead, Me.GetType), HPStruct)
                    ' The unmanaged copy is released only after PtrToStructure has copied every
                    ' field into managed memory.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptStRead)
                    Return st
                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte to the character with that code, one character per byte, so byte
            ''' 65 becomes "A". An array of n bytes gives an n-character string. A Nothing array
            ''' yields spaces as long as the marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), iSize)
                    Dim sb As New Text.StringBuilder()
                    For Each B As Byte In byteArray
                        sb.Append(Chr(B))
                    Next

                    Return sb.ToString
                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, so each character takes two bytes and "AB"
            ''' becomes 65, 0, 66, 0. This does not reverse ByteArrayToString, which uses one byte
            ''' per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The fixed-width text layout is read and written in declaration order. Each field is a
        ''' Char array whose SizeConst sets its width, and the widths 3, 4, 2, 2, 2, 4, 2 and 12 add
        ''' up to 31 characters.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Changing any SizeConst or the field order changes Marshal.SizeOf. That also changes
            ''' the length AsString produces, the width FromString pads to, and the slice of text
            ''' each field receives.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PstDiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PstYrNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PstSsNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PstModelNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PstIteration() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PstRangeR() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PstStepC() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend PstAmount() As Char

            ''' <summary>
            ''' Follows the same marshal, copy and free path as HPStruct.AsString, so the result
            ''' length equals this layout's marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrWrite As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrWrite, True)
                        Runtime.InteropServices.Marshal.Copy(ptrWrite, ByteArray, 0, iSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrWrite)
                    End Try
                    AsString = ByteArrayToString(ByteArray)
                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Padding decides which text lands in each field. If the marshalled size is 31, the
            ''' string "12345" is padded to 31 characters. PstDiNo then reads "123", PstYrNo reads
            ''' "45" followed by two spaces, and every later field reads only spaces.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptStRead As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim st = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptStRead, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptStRead)
                    Return st
                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as the HPStruct version, but a Nothing array yields
            ''' spaces as long as the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), iSize)
                    Dim sb As New Text.StringBuilder()
                    For Each B As Byte In byteArray
                        sb.Append(Chr(B))
                    Next

                    Return sb.ToString
                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces two bytes per character, as in the HPStruct version. Its output is twice as
            ''' long as the input and not in the one-byte-per-character form that FromString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure
#End Region

End Class
