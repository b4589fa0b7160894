' Converts a D_AUDIT_LOG record between its typed fields and a fixed-width character string in one
' of two layouts: a format string of "QDBI" selects QDBIStruct, and any other value selects
' HPStruct. The public AsString converts each field into the matching character-array field of a
' shared layout instance, then that instance marshals itself to unmanaged memory and reads the
' bytes back as one character per byte. FromString runs the other way: it marshals the padded
' string into a new layout instance, stores it in the same shared field, and converts each array
' back into a field of a new record. The two shared layout instances are the only state carried
' between calls, and every call on every record overwrites them. Each failure is shown in a
' message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Text
Partial Public Class PERPAY

    Partial Public Structure D_AUDIT_LOG
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Set to a new Object only by the String constructor; a record made with the default
        ''' structure initializer has Nothing here.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The argument is never read. Calling this constructor is how a record gets a non-Nothing
        ''' Tag and ExtraData, which is why FromString builds its result with New
        ''' D_AUDIT_LOG(Nothing).
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Structures used for both QDBI and MPE data files"

        <StructLayout(LayoutKind.Sequential)> _
        Partial Private Structure HPStruct
            'QDBI1
            'END D_CHCKING,D_IRAS,D_STKPRX,
            '&      D_HCCLAIMS,D_HCCLAIMLINES,D_IOLOG,
            '&      D_CLMLINCOMM,D_EPBATCH_LOG,D_FSARETPROG,D_M71CONFIG,D_AUDIT_LOG,
            '&      D_REPORT_INSTANCE,D_HCFAMAP1500,D_UB92MAP,D_BTCHLOG,D_ESCHSTPRX
            'QDBI2
            'FILE D_AUDIT_LOG=DLOG,199,BUF:8,PRI,BLOCK:768,SHR,VPLIMIT:32767
            '       ITEMS
            '               DLOG-DI-NO,X(02); {DATA ITEM NUMBER}
            '               DLOG-SSN0,S9999; {DUMMY SSN - 12 BIT ASCII}
            '               DLOG-SSN,S999999998; {KEY-PART},{INDEX}
            '               DLOG-AUDIT-DET-KEY-MODULE,A10;
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlogDiNo() As Char
            ''' <summary>
            ''' Each SizeConst is a character count and, with the default ANSI marshaling, a byte
            ''' count. The fields therefore occupy 2+1+9+10+2+1+9+8+4+4+4 = 54 bytes in declaration
            ''' order, and that is the length of every HP-format string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DlogSsn0() As Char
            ''' <summary>
            ''' Filled from the Integer DlogSsn with a width of 9 digits and no decimals.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DlogSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DlogAuditDetKeyModule() As Char
            '       ITEMS
            '               DLOG-DI-NO,x(02); {DATA ITEM NUMBER}
            '               DLOG-SSN0,S9999; {DUMMY SSN - 12 BIT ASCII}
            '               DLOG-SSN,S999999998; {KEY-PART},{INDEX}
            '               DLOG-AUDIT-DET-DT-TM,y(08);
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlogDiNo2() As Char
            ''' <summary>
            ''' These two fields and DlogSsn2 repeat the key group above. AsString fills them from
            ''' the separate DlogDiNo2, DlogSsn02 and DlogSsn2 fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DlogSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DlogSsn2() As Char
            '               DLOG-AUDIT-DET-DT redefines DLOG-AUDIT-DET-DT-TM
            '               DLOG-AUDIT-DET-DT-USER,A08;
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DlogAuditDetUser() As Char
            '               DLOG-AUDIT-DET-DT-ID,X(4); 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlogAuditDetId() As Char
            '               DLOG-AUDIT-DET-DATE,u(4);
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlogAuditDetDate() As Char
            '               DLOG-AUDIT-DET-TIME,U(8);
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlogAuditDetTime() As Char

            ''' <summary>
            ''' The marshaled bytes are what this returns, not the managed arrays themselves. The
            ''' field order and SizeConst values above decide where each value sits in the string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    Dim Arr() As Byte
                    Dim ptr As IntPtr

                    'get the len of THIS structure
                    size = Marshal.SizeOf(Me)
                    'allocate c array  to be same size
                    ReDim Arr(Marshal.SizeOf(Me) - 1)
                    'Allocate a global memory area to hold the structure.
                    'It is allocated on a 32 bit boundary.
                    ptr = Marshal.AllocHGlobal(size)
                    'copy THIS into an IntPtr region (ptr) 
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        'copy IntPtr data into managed byte array
                        Marshal.Copy(ptr, Arr, 0, size)
                        'free the allocation we alloc above
                    Finally
                        ' This runs even when StructureToPtr or Copy throws, so the unmanaged
                        ' buffer is released before the outer Catch reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    'no we can convert the byte array to a string.
                    AsString = ByteArrayToString(Arr)

                Catch ex As Exception
                    ' The same text goes to a message box and into the rethrown exception. The
                    ' public AsString then catches that exception and wraps it again.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from the first Marshal.SizeOf(Me) bytes of str after
            ''' ANSI conversion, and Me is not changed. A shorter str is first padded with spaces
            ''' to that many characters. Characters outside the system ANSI code page are replaced
            ''' during conversion.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer
                    Dim ptr As IntPtr
                    ' A new instance produced by PtrToStructure. The caller stores it back into
                    ' the shared sHPInt.
                    Dim obj As HPStruct


                    'get the len of THIS structure
                    size = Marshal.SizeOf(Me)
                    'copy string into mpe string buffer
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    'now copy data into this instance
                    obj = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    'free the allocation
                    Marshal.FreeHGlobal(ptr)
                    'return this data
                    FromString = obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'convert byte array to string
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer, c As Byte
                    ' The size is used only when byteArray is Nothing, which yields 54 spaces. The
                    ' array built by AsString is always allocated, so that call never takes this
                    ' path.
                    size = Marshal.SizeOf(sHPInt)
                    'if byteArray is nothing, return empty string
                    If byteArray Is Nothing Then Return New String(Chr(32), size)
                    Dim oStringBuilder As New StringBuilder()
                    For Each c In byteArray
                        ' Chr turns each byte into one character, using the ANSI code page for
                        ' values above 127. The string therefore has one character for each
                        ' marshaled byte.
                        oStringBuilder.Append(Chr(c))
                    Next
                    Return oStringBuilder.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

        ''' <summary>
        ''' Strings left as Nothing are written by AsString as blanks of the field's width.
        ''' </summary>
        Dim DlogDiNo As String
        Dim DlogSsn0 As Integer
        Dim DlogSsn As Integer
        Dim DlogAuditDetKeyModule As String
        Dim DlogDiNo2 As String
        Dim DlogSsn02 As Integer
        Dim DlogSsn2 As Integer
        Dim DlogAuditDetUser As String
        Dim DlogAuditDetId As String
        ''' <summary>
        ''' Converted with the COMP date routines in the HP layout and with the HP unsigned-number
        ''' routines in the QDBI layout.
        ''' </summary>
        Dim DlogAuditDetDate As Date
        Dim DlogAuditDetTime As Integer

        ''' <summary>
        ''' Shared scratch instances used by every record. They give Marshal.SizeOf its type in
        ''' GetSize and ByteArrayToString, and each AsString or FromString call overwrites them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Like AsString and FromString, this test trims and uppercases before comparing, so
        ''' "qdbi" or " QDBI" gets the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format other than QDBI, including an empty string, gets the HP layout
                    ' size of 54.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared layout instance for the chosen format field by field, then returns that
        ''' instance's marshaled string. Me is only read.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' Because sQDBIInt is a field and not a copy, the assignments inside With
                    ' change the shared instance itself, and sQDBIInt.AsString below sees them.
                    With sQDBIInt
                        If DlogDiNo IsNot Nothing Then
                            .DlogDiNo = QSSHPNET.InflateString(DlogDiNo.PadRight(3), 3, "0", False)
                        Else
                            .DlogDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        .DlogSsn = QSSHPNET.VarToHPUnsignedNum(DlogSsn, 9, 0)
                        If DlogAuditDetKeyModule IsNot Nothing Then
                            .DlogAuditDetKeyModule = QSSHPNET.VBStrToHPStr(DlogAuditDetKeyModule.PadRight(10), 10)
                        Else
                            .DlogAuditDetKeyModule = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If DlogAuditDetUser IsNot Nothing Then
                            .DlogAuditDetUser = QSSHPNET.VBStrToHPStr(DlogAuditDetUser.PadRight(8), 8)
                        Else
                            .DlogAuditDetUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If DlogAuditDetId IsNot Nothing Then
                            .DlogAuditDetId = QSSHPNET.VBStrToHPStr(DlogAuditDetId.PadRight(8), 8)
                        Else
                            .DlogAuditDetId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The QDBI layout stores the date and time through the HP unsigned-number
                        ' conversions. The HP branch below uses the COMP ones instead.
                        .DlogAuditDetDate = QSSHPNET.VBDateToHPUnsignedNum(DlogAuditDetDate)
                        .DlogAuditDetTime = QSSHPNET.VarToHPUnsignedNum(DlogAuditDetTime, 8, 0)
                    End With
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' PadRight only lengthens a value. For example, a DlogDiNo of "A" becomes "A "
                    ' before VBStrToHPStr is called with width 2. Longer values are passed at
                    ' their full length along with the width.
                    With sHPInt
                        If DlogDiNo IsNot Nothing Then
                            .DlogDiNo = QSSHPNET.VBStrToHPStr(DlogDiNo.PadRight(2), 2)
                        Else
                            .DlogDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Widths are 1 digit for DlogSsn0 and 9 digits for DlogSsn, both with no
                        ' decimals.
                        .DlogSsn0 = QSSHPNET.VarToHPUnsignedNum(DlogSsn0, 1, 0)
                        .DlogSsn = QSSHPNET.VarToHPUnsignedNum(DlogSsn, 9, 0)
                        If DlogAuditDetKeyModule IsNot Nothing Then
                            .DlogAuditDetKeyModule = QSSHPNET.VBStrToHPStr(DlogAuditDetKeyModule.PadRight(10), 10)
                        Else
                            .DlogAuditDetKeyModule = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        ' The second key group is taken from its own fields, so it can differ from
                        ' DlogDiNo, DlogSsn0 and DlogSsn.
                        If DlogDiNo2 IsNot Nothing Then
                            .DlogDiNo2 = QSSHPNET.VBStrToHPStr(DlogDiNo2.PadRight(2), 2)
                        Else
                            .DlogDiNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DlogSsn02 = QSSHPNET.VarToHPUnsignedNum(DlogSsn02, 1, 0)
                        .DlogSsn2 = QSSHPNET.VarToHPUnsignedNum(DlogSsn2, 9, 0)
                        If DlogAuditDetUser IsNot Nothing Then
                            .DlogAuditDetUser = QSSHPNET.VBStrToHPStr(DlogAuditDetUser.PadRight(8), 8)
                        Else
                            .DlogAuditDetUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If DlogAuditDetId IsNot Nothing Then
                            .DlogAuditDetId = QSSHPNET.VBStrToHPStr(DlogAuditDetId.PadRight(4), 4)
                        Else
                            .DlogAuditDetId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The date and time go through the COMP routines in this layout, unlike
                        ' the QDBI branch.
                        .DlogAuditDetDate = QSSHPNET.VBDateToCOMP(DlogAuditDetDate)
                        .DlogAuditDetTime = QSSHPNET.VarToCOMP(DlogAuditDetTime, 8, 0)
                    End With
                    ' The resulting string is as long as the HP layout, 54 characters.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new record and leaves Me's fields unchanged. The shared layout instance is
        ''' replaced by the parsed one, and the new record keeps IsDirty False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_AUDIT_LOG
            Try
                Dim obj As New D_AUDIT_LOG(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The instance method is used only for its type and size. Its result replaces
                    ' the shared instance.
                    sQDBIInt = sQDBIInt.FromString(str)
                    obj.DlogDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DlogDiNo), 2, "0", True)
                    obj.DlogSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DlogSsn), 0))
                    obj.DlogAuditDetKeyModule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DlogAuditDetKeyModule))
                    ' In this layout DlogDiNo2 and DlogSsn2 are read from the same fields as
                    ' DlogDiNo and DlogSsn. DlogSsn0 and DlogSsn02 are not assigned and stay 0.
                    obj.DlogDiNo2 = QSSHPNET.DeflateString(New String(sQDBIInt.DlogDiNo), 2, "0", True)
                    obj.DlogSsn2 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DlogSsn), 0))
                    obj.DlogAuditDetUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DlogAuditDetUser))
                    obj.DlogAuditDetId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DlogAuditDetId))
                    obj.DlogAuditDetDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DlogAuditDetDate))
                    obj.DlogAuditDetTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DlogAuditDetTime), 0))
                Else
                    ' Any format other than QDBI parses the 54-character HP layout.
                    sHPInt = sHPInt.FromString(str)
                    obj.DlogDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DlogDiNo))
                    obj.DlogSsn0 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DlogSsn0), 0))
                    obj.DlogSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DlogSsn), 0))
                    obj.DlogAuditDetKeyModule = QSSHPNET.HPStrToVBStr(New String(sHPInt.DlogAuditDetKeyModule))
                    obj.DlogDiNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DlogDiNo2))
                    obj.DlogSsn02 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DlogSsn02), 0))
                    obj.DlogSsn2 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DlogSsn2), 0))
                    obj.DlogAuditDetUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.DlogAuditDetUser))
                    obj.DlogAuditDetId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DlogAuditDetId))
                    obj.DlogAuditDetDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DlogAuditDetDate))
                    ' CInt throws if the converted value can't become an Integer. The Catch below
                    ' reports that and wraps it in an ApplicationException, like any other field
                    ' failure.
                    obj.DlogAuditDetTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.DlogAuditDetTime), 0))
                End If
                FromString = obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The string is always built from Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned D_AUDIT_LOG is a value type, so it is boxed as the interface. Me is not
        ''' changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
