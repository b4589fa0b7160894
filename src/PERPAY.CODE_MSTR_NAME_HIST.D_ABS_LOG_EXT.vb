Imports LorroZo.QSSNETBase
Partial Public Class PERPAY

    'Definition of Structure Code_Mstr_Name_Hist begin.

    Partial Public Structure CODE_MSTR_NAME_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' HP layout. The declared widths add up to 200 chars: 2+4+16+60+16+4+4+1, then nine Flag
        ''' fields of 9 (81), then three audit fields of 4 (12).
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Each sizeconst fixes one field's width in the raw record, and fields follow
            ''' declaration order. Changing a width or moving a field shifts every field after it
            ''' and changes the record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend CmnhDiNo() As Char '(2 char) Division Number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhCodeType() As Char '(4 char) Code Type
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend CmnhCodeValue() As Char '(16 char) Code Master Code Value
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend CmnhName() As Char '(60 char) Name
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend CmnhAbbr() As Char '(16 char) Abbr
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhDateStart() As Char '(4 char) Date Start
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhDateEnd() As Char '(4 char) Date End
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhActiveFlag() As Char '(1 char) Active Flag
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag02() As Char '(9 char) Flag 02
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag03() As Char '(9 char) Flag 03
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag04() As Char '(9 char) Flag 04
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag05() As Char '(9 char) Flag 05
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag06() As Char '(9 char) Flag 06
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag07() As Char '(9 char) Flag 07
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag08() As Char '(9 char) Flag 08
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag09() As Char '(9 char) Flag 09
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend CmnhFlag10() As Char '(9 char) Flag 10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhAuditId() As Char '(4 char) Audit Id
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhAuditDate() As Char '(4 char) Audit Date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhAuditTime() As Char '(4 char) Audit Time

            'Public Functions go here

            Friend Function AsString() As String
                ' Serialises this record to its raw text form. The fields are marshalled into
                ' unmanaged memory in layout order and each resulting byte becomes one char, so
                ' the string is as long as the record width (200 for this layout).
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The managed array and the unmanaged block are both sized from SizeOf(Me), so
                    ' Copy moves the whole record and nothing more.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, intSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch err As System.Exception
                    ' MsgBox is modal, so the rethrow waits until the box is dismissed. The new
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            ''' <summary>
            ''' Parses a raw record into a new HPStruct and returns it. Me supplies only the type
            ''' and is left unchanged, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied at one byte per char, the same one-byte-per-char form
                    ' that AsString produces.
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim retVal As HPStruct

                    ' PtrToStructure reads exactly one record's worth of bytes from the start of
                    ' the ANSI copy. A shorter string was therefore padded with spaces to the record
                    ' width, and any chars beyond it are ignored.
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    ' This branch returns a default structure whose arrays are all Nothing, not
                    ' blank-filled fields.
                    If obj Is Nothing Then
                        retVal = New HPStruct
                    Else
                        retVal = CType(obj, HPStruct)
                    End If

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = retVal
                Catch err As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.CODE_MSTR_NAME_HIST.sHPInt)
                    ' A missing array still yields a fixed-width value: a string of spaces as long
                    ' as the record, measured from the shared sHPInt instance.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intSize)
                        Exit Function
                    End If
                    Dim strBuff As String = ""
                    Dim iCount As Byte
                    For Each iCount In byteArray
                        ' Chr maps bytes 0 to 127 to ASCII. For 128 to 255 the char returned
                        ' depends on the current thread's code page.
                        strBuff &= Chr(iCount).ToString
                    Next
                    ByteArrayToString = strBuff
                Catch err As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch err As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout has the same fields in the same order as HPStruct, with different widths.
        ''' DiNo is 3 wide, the dates and audit fields are 8, and each Flag field is 1. The widths
        ''' add up to 149 chars instead of 200, so a string in one layout cannot be read with the
        ''' other.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend CmnhDiNo() As Char '(3 char) Division Number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend CmnhCodeType() As Char '(4 char) Code Type
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend CmnhCodeValue() As Char '(16 char) Code Master Code Value
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend CmnhName() As Char '(60 char) Name
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend CmnhAbbr() As Char '(16 char) Abbr
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend CmnhDateStart() As Char '(8 char) Date Start
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend CmnhDateEnd() As Char '(8 char) Date End
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhActiveFlag() As Char '(1 char) Active Flag
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag02() As Char '(1 char) Flag 02
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag03() As Char '(1 char) Flag 03
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag04() As Char '(1 char) Flag 04
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag05() As Char '(1 char) Flag 05
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag06() As Char '(1 char) Flag 06
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag07() As Char '(1 char) Flag 07
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag08() As Char '(1 char) Flag 08
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag09() As Char '(1 char) Flag 09
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend CmnhFlag10() As Char '(1 char) Flag 10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend CmnhAuditId() As Char '(8 char) Audit Id
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend CmnhAuditDate() As Char '(8 char) Audit Date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend CmnhAuditTime() As Char '(8 char) Audit Time

            'Public Functions go here

            Friend Function AsString() As String
                ' Same steps as HPStruct.AsString; the string produced is 149 chars long.
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, intSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch err As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString, but one record here is 149 chars. A 200-char HP
            ''' string fed in would be read with every field after DiNo misaligned.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim retVal As QDBIStruct

                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    If obj Is Nothing Then
                        retVal = New QDBIStruct
                    Else
                        retVal = CType(obj, QDBIStruct)
                    End If

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = retVal
                Catch err As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Sized from sQDBIInt, so a missing array gives 149 spaces rather than the 200
                    ' of the HP layout.
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.CODE_MSTR_NAME_HIST.sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intSize)
                        Exit Function
                    End If
                    Dim strBuff As String = ""
                    Dim iCount As Byte
                    For Each iCount In byteArray
                        strBuff &= Chr(iCount).ToString
                    Next
                    ByteArrayToString = strBuff
                Catch err As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch err As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End Function

        End Structure

    End Structure 'Definition of Structure Code_Mstr_Name_Hist end.

    'Definition of Structure D_ABS_LOG_EXT begin.
    Partial Public Structure D_ABS_LOG_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        'An extra object argument that is not marshalled to the database.  
        Public Tag As Object
        'A dictionary for passing arbitrary data in.  Not marshalled 
        'to the database.
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean


        Public AbxDiSsn As String
        '(3 char) Ssn{first 2 digits = Division; last 9 = Ssn}
        Public AbxSsn0 As Integer
        '(9 digits, numeric field, stored as 4 byte integer) Ssn
        'As a numeric field with leading zeros represented in 4 bytes.  
        'Remaining 5 digits of Ssn not stored.
        Public AbxSsn As Integer
        '(9 digit, numeric field stored as 4 byte integer) Ssn
        'As a numeric field with leading zeros represented in 4 bytes.
        Public AbxSeqNo As String
        '(1 char) Sequence No, space or alpha, user defined.  First item 
        'defaults to a space 2nd item defaults to alpha character A for each 
        'additional item entered by user.  
        Public AbxDiSsn2 As String
        '(3 char) Ssn{first 2 digits = Division; last 9 = Ssn} of No Work 
        'entity if employee is not working.
        Public AbxSsn20 As Integer
        '(9 digits, numeric field, stored as 4 byte integer) Second Ssn 
        'when different from Employee Ssn.  
        Public AbxSsn2 As Integer
        '(9 digit, numeric field stored as 4 byte integer) Ssn
        'As a numeric field with leading zeros represented in 4 bytes.
        Public AbxSubDiSsn As String
        '(3 char) Ssn{first 2 digits = Division; last 9 = Ssn} of entity in 
        'the Subsidiary Record, when different from Employee Ssn.
        Public AbxSubSsn0 As Integer
        '(9 digits, numeric field, stored as 4 byte integer) Ssn
        'As a numeric field with leading zeros represented in 4 bytes.
        Public AbxSubSsn As Integer
        '(9 digit, numeric field stored as 4 byte integer) Ssn
        'As a numeric field with leading zeros represented in 4 bytes.
        Public AbxSubUnits As Double
        '(1 packed byte, 10 digit, numeric signed field stored as 12 digits 
        'stored as 7 byte packed) Hours/Units
        '
        'to the nearest hundredth as NNNNNNNNNN.NN Increment is always 
        ' .01 .  The value cannot be zero.
        Public AbxSubPayType As String
        '(15 char left just) Pay Type of the entry
        Public AbxSubLocation As String
        '(1 char left just) Subsidiary Record Location
        'B = Beginning of period transaction
        'D = During period Adjusting (prior) transaction
        'E = Ending of period transaction
        <ArraySize(9)> _
        Public AbxFlag() As String
        '(10 char) Flags
        '
        'Flag 01:  Audit Log
        '          0 = no Audit Log entry
        '          1 = Do not produce  Audit Log entry
        'Flag 02:  Subsidiary Record Location
        '          blank = entry in the current subsidiary
        '          1 = entry in a prior subsidiary record
        '          2 = entry is not in the subsidiary record but is part 
        '              of subsidiary record beginning balance. 
        '
        'Flag 02 only has meaning where subsidiary is a beginning balance 
        'record.
        'As such, Flag 02 is never reported when producing the Audit Log.
        'Flag 03 thru Flag 10: Unused
        Public AbxRfu As String
        '(10 char) Reserved for Future Use
        Public AbxAuditId As String
        'Audit Id
        Public AbxAuditDate As Date
        'Audit Date
        Public AbxAuditTime As Integer
        'Audit Time

        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared instances exist only so Marshal.SizeOf has a value to measure. Their field
        ''' contents never affect the result.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
        ''' value it never reads. Only this constructor creates Tag and ExtraData and sizes AbxFlag.
        ''' A structure made without it has all three as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 9 gives ten elements, indexes 0 through 9, one for each of the ten
            ' flags described above.
            ReDim AbxFlag(9)
        End Sub

        ''' <summary>
        ''' Returns the raw record length for the named storage format. Only "QDBI", after
        ''' trimming and upper-casing, selects the QDBI size; every other value, including
        ''' Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch err As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch err As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & err.Message.ToString & _
                        "<stacktrace>" & err.StackTrace.ToString)
                Finally
                End Try
            End If
        End Function

    End Structure 'Definition of Structure D_ABS_LOG_EXT end.


End Class
