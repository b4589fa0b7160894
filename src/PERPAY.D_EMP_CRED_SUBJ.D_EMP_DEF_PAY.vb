Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure D_EMP_CRED_SUBJ
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each byte becomes exactly one character, so the text is as long as the byte array. A
            ''' null array gives a run of spaces as long as the shared layout instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim asciiSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is converted to its single space character here, so the result
                        ' is asciiSize blanks.
                        ByteArrayToString = New String(Space(1), asciiSize)
                    Else
                        Dim s As New StringBuilder
                        For Each b As Byte In byteArray
                            s.Append(Chr(b))
                        Next
                        ByteArrayToString = s.ToString
                    End If
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it, and only then is the wrapped
                    ' exception thrown. The new exception carries the original message and stack
                    ' trace as text, not as an inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so the result is twice the string
            ''' length and does not have the one-byte-per-character layout that ByteArrayToString
            ''' reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The sizeconst values add up to 114 characters, in this order:
        ''' 3+9+2+2+2+2+6+60+2+2+8+8+8. Changing a size or the field order moves every later field.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend EcrsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend EcrsSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsCertLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsSubjType1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsSubjType2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend EcrsSubjCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)>
            Friend EcrsSubjDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend EcrsRfuFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend EcrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend EcrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend EcrsAuditTime() As Char
            Friend Function AsString() As String
                Try
                    ' The record is marshalled to unmanaged memory and copied back, so every field
                    ' sits at its fixed offset in declared order before it is turned into text.
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim byteArrayPtr As IntPtr = Marshal.AllocHGlobal(myStructSize)
                    Try
                        Marshal.StructureToPtr(Me, byteArrayPtr, True)
                        Marshal.Copy(byteArrayPtr, byteArray, 0, myStructSize)
                    Finally
                        Marshal.FreeHGlobal(byteArrayPtr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Each character of str becomes one ANSI byte, and PtrToStructure then reads the
            ''' record size from that buffer. The string should be laid out in field order, and a
            ''' shorter one is first padded with spaces to one full record.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim qdbiSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArrayPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(qdbiSize)))
                    Dim hp As QDBIStruct = Marshal.PtrToStructure(byteArrayPtr, Me.GetType)
                    Marshal.FreeHGlobal(byteArrayPtr)
                    Return hp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works the same way as the HPStruct version, but the blank fill for a null array is
            ''' sized by the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim asciiSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), asciiSize)
                    Else
                        Dim s As New StringBuilder
                        For Each b As Byte In byteArray
                            s.Append(Chr(b))
                        Next
                        ByteArrayToString = s.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_SUBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_EMP_DEF_PAY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ' ReSharper disable MemberCanBePrivate.Global
        Public Tag As Object 'Optional tag, external modules may use this as they wish
        Public ExtraData As Dictionary(Of String, Object) 'used by copy function, passing additional data between structures - can store anything needed below
        ''' <summary>
        ''' This flag tells copy() that Fill() has written changes that are not yet committed.
        ''' </summary>
        Dim IsDirty As Boolean 'set to true when an update has been performed by the Fill() call but no commit yet - used by copy()
        'D_EMP_DEF_PAY
        Public DedDiSsn As String '@ Char 3 Pos 1 Duplicate DI/SSN, Required, Key (1 of 3)
        Public DedSsn0 As Integer '#0 Int 4 Pos 1 SSN, Required, Key (2 of 3)
        Public DedSsn As Integer '#A Int 4 Pos 5 SSN, Required, Key (2 of 3)
        Public DedDiSsn2 As String '@ Char 3 Pos 9 Duplicate DI/SSN, Required, Key (3 of 3)
        Public DedSsn02 As Integer '#0 Int 4 Pos 9 SSN, Required, Key (4 of 3)
        Public DedSsn2 As Integer '#A Int 4 Pos 13 SSN, Required, Key (4 of 3)
        Public DedYrNo As String '@ Char 2 Pos 17 Year Number (Hidden field based on Year/Dist/View/User Key, if Year Applies)
        Public DedDistNo As String '@ Char 3 Pos 19 District Number (Hidden field based on Year/Dist/View/User Key, if District Applies)
        Public DedYearNo As String '@ Char 4 Pos 22 Sequence Year
        Public DedWrNo As Integer '# Int 4 Pos 26 Warrant Number, Required
        ''' <summary>
        ''' The date takes 8 positions, 30 through 37, so the next field starts at 38.
        ''' </summary>
        Public DedDatePaid As Date '# Date(8) (6) Pos 30 Date Paid, Required
        Public DedPostingCtl As String '@ Char 3 Pos 38 Posting Control, Required
        Public DedPaySched As String '@ Char 3 Pos 41 Pay Schedule, Required
        Public DedPayrollNo As String '@ Char 4 Pos 44 Payroll Number, Required
        Public DedNumDefPays As String '@ Char 3 Pos 48 From "Number of Deferred Pays" in Weekly Permanent Deductions Entry Screen
        Public DedNumTotPays As String '@ Char 3 Pos 51 From "Total Number of Pays" in Weekly Permanent Deductions Entry Screen
        Public DedAmount As Double '# Numeric 8 Pos 54 Over-Ride Amount if <>0, Optional
        Public DedVdNo As String '@ Char 5 Pos 62 Vendor Number, Required
        Public DedFlag As String '@ Char 2 Pos 67 Multiple Amounts/Vendor Flag
        Public DedRfu As String
        Public DedAuditId As String
        Public DedAuditDate As Date
        Public DedAuditTime As Integer

        ''' <summary>
        ''' These shared instances let Marshal.SizeOf measure each layout without building a record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this parameter only exists to
        ''' make initialization run. A structure created with New D_EMP_DEF_PAY() leaves Tag and
        ''' ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The name is trimmed and upper-cased, and then only "QDBI" selects the QDBI size. Any
        ''' other value, including an empty string or Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'assume map data is native mpe data rather than a Q DBI Pak
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
    ' ReSharper restore MemberCanBePrivate.Global
End Class
