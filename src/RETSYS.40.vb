' Converts returned-money master records between a structure of .NET fields and fixed-width record
' strings in two layouts: a 58-character MPE layout, which is the default, and a 70-character QDBI
' layout chosen by the format string. To write a record, AsString copies each public field through
' a converter into a shared marshaling structure, and that structure's AsString then marshals it
' to bytes and one character per byte. To read a record, FromString marshals a padded string into
' the shared structure and converts each char array back into a new D_UT_RET_MASTER. Both
' directions go through the shared sHPInt and sQDBIInt instances, and every call overwrites them.
' The IMasterfileRetriever members only delegate to these two methods, and a QDBIStruct nested in
' D_UT_RET_DETAIL carries the same marshaling helpers.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class RETSYS

#Region "      D_UT_RET_MASTER and D_UT_RET_DETAIL - Apply Returned Money component.  "

#Region "         D_UT_RET_DETAIL"

    Partial Public Structure D_UT_RET_DETAIL
        Implements IMasterfileRetriever

#Region "            QDBIStruct Sequential Structure"

        Partial Private Structure QDBIStruct
            ''' <summary>Make instance with data from QDBI string.</summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' SizeOf throws if the structure has no marshalable layout, so that failure
                    ' reaches the Catch before any unmanaged memory is allocated.
                    Dim sizeOf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me) ' check for defined struct

                    ' As in the HP layout, str is copied as ANSI bytes and PtrToStructure reads
                    ' SizeOf(Me) bytes from it, so a shorter str is padded with spaces to that length
                    ' and the rest is ignored.
                    Dim QDBIMemory As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOf))) ' copy str into unmanaged memory
                    ' PtrToStructure builds a new boxed instance and fills each ByValArray char
                    ' field from consecutive ANSI bytes, in declaration order.
                    Dim QDBIObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(QDBIMemory, Me.GetType()) ' Make object from unmanaged memory

                    ' Unboxes the object into a value copy, so the result does not depend on the
                    ' boxed object.
                    Dim result As QDBIStruct = CType(QDBIObject, QDBIStruct)   ' Cast it to this type of structure.
                    ' The buffer is freed only after PtrToStructure has copied its bytes into
                    ' managed arrays, so the returned structure does not refer to it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(QDBIMemory)
                    Return result
                Catch ex As Exception
                    ' Every helper in this file reports a failure twice: first in a message box,
                    ' which blocks until it is closed, and then by throwing an
                    ' ApplicationException, so callers still get an exception.
                    MsgBox("Error in Internal FromString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    ' Only the original message and stack trace are kept, as text; the original
                    ' exception is not attached as InnerException.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>Get string from byte array.</summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' tsize is read only in the Nothing case below, where it sets the length of
                    ' the blank string to the marshaled size of the shared sQDBIInt.
                    Dim tsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' New String(Char, Integer) repeats the single space returned by Space(1)
                        ' tsize times.
                        Return New String(Space(1), tsize)
                    End If
                    Dim str As String = ""
                    ' Each byte becomes one character through Chr, so the string length equals the
                    ' byte count; for example, bytes 65 and 66 give "AB".
                    For Each b As Byte In byteArray
                        str &= Chr(CInt(b)).ToString()
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16, so it gives two bytes per character; for example,
                    ' "AB" becomes the four bytes 65, 0, 66, 0, unlike the one-byte-per-character
                    ' ANSI copy that FromString uses.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_DETAIL" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

#End Region '"            QDBIStruct Sequential Structure"  

    End Structure '"         D_UT_RET_DETAIL"
#End Region

#Region "         D_UT_RET_MASTER"

    Partial Public Structure D_UT_RET_MASTER
        Implements IMasterfileRetriever

        'These variables are used in this structure
        Private Shared sHPInt As HPStruct = Nothing     'Used to call the methods of the HPStruct instance.
        ''' <summary>
        ''' Both instances are Shared, so GetSize can measure a layout without an instance; AsString
        ''' and FromString also overwrite them on each call, so their fields hold whatever the last
        ''' call left.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing 'Used to call the methods of the QDBIStruct instance.

#Region "            D_UT_RET_MASTER Public Variables"

        ''' <summary>
        ''' Neither AsString nor FromString reads or writes Tag, ExtraData or IsDirty, so these do
        ''' not survive a string round trip, except that FromString gives a fresh Tag and an empty
        ''' dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Only the MPE layout carries UtrmSsn0; the QDBI branches ignore it on write and leave it
        ''' Nothing on read.
        ''' </summary>
        Public UtrmSsn0 As String                   'UTRM-SSN-0                            X(1).   
        Public UtrmSsn As String                    'UTRM-SSN                              X(9).   
        ''' <summary>
        ''' Two characters in MPE, but three in QDBI, where the value goes through InflateString and
        ''' DeflateString instead of the plain string converters.
        ''' </summary>
        Public UtrmDiNo As String                   'UTRM-DI-NO                            X(2).   
        Public UtrmLastName As String               'UTRM-LAST-NAME                        X(16).   
        Public UtrmFirstName As String              'UTRM-FIRST-NAME                        X(15)."  
        Public UtrmMidInit As String                'UTRM-MID-INIT                          X(2).   
        ''' <summary>
        ''' Padded to 4 characters for MPE and to 8 for QDBI.
        ''' </summary>
        Public UtrmAuditId As String                'UTRM-AUDIT-ID                          X(4).   
        ''' <summary>
        ''' Written as a 4-character COMP field in MPE and as an 8-character unsigned number in
        ''' QDBI; if the field was never set, Date's default value is passed to the converters.
        ''' </summary>
        Public UtrmAuditDate As Date                'UTRM-AUDIT-DATE                       9(8)    COMP.    
        Public UtrmAuditTime As Integer         '9(08) COMP    UTRM-AUDIT-TIME                        9(8)    COMP.   

#End Region 'D_UT_RET_MASTER Public Variables 

#Region "             New"

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this ignored
        ''' argument gives callers a way to get Tag and ExtraData initialized; an instance made with
        ''' New D_UT_RET_MASTER() or Nothing has both fields set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

#End Region 'New 

#Region "            IMasterfileRetriever Member Functions"

        '================================== For IMasterfileRetriever ================================================

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison trims and upper-cases first, so "QDBI", "qdbi" or " QDBI" gives the
            ' 70-byte size, and any other string gives the 58-byte MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf uses only the marshaling layout, not the instance's values, so the
                    ' default shared instance is enough; the QDBI result is 70.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            Else  ' Default is MPE
                Try
                    ' The MPE size is 1+9+2+16+16+2+4 = 50 character bytes plus the two
                    ' 4-character COMP fields, 58 in all.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Both branches only fill the shared structure field by field and leave the byte layout to
        ''' that structure's AsString; a null field is replaced by spaces of the field width, so no
        ''' char array is left Nothing before marshaling.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make the format test case-insensitive, as in GetSize; any
            ' other value, including Nothing, takes the MPE branch.
            Dim R As String = Trim(UCase(DataFormatString))
            If R = "QDBI" Then
                'Return the value as a string.
                Try
                    ' With on a shared structure field assigns straight into sQDBIInt, not into a
                    ' copy, so these values stay there after the call.
                    With sQDBIInt
                        If Not Me.UtrmSsn Is Nothing Then
                            ' PadRight only lengthens: "123" becomes "123" followed by six spaces,
                            ' while a value longer than 9 characters reaches VBStrToHPStr
                            ' unchanged.
                            .UtrmSsn = VBStrToHPStr(Me.UtrmSsn.PadRight(9), 9)
                        Else
                            .UtrmSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        If Not Me.UtrmDiNo Is Nothing Then
                            ' The division number fills the 3-character QDBI field through
                            ' InflateString with a "0" argument; for example, "7" is first padded
                            ' to "7" plus two spaces.
                            .UtrmDiNo = InflateString(Me.UtrmDiNo.PadRight(3), 3, "0", False)
                        Else
                            .UtrmDiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If Not Me.UtrmLastName Is Nothing Then
                            .UtrmLastName = VBStrToHPStr(Me.UtrmLastName.PadRight(16), 16)
                        Else
                            .UtrmLastName = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not Me.UtrmFirstName Is Nothing Then
                            .UtrmFirstName = VBStrToHPStr(Me.UtrmFirstName.PadRight(16), 16)
                        Else
                            .UtrmFirstName = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not Me.UtrmMidInit Is Nothing Then
                            .UtrmMidInit = VBStrToHPStr(Me.UtrmMidInit.PadRight(2), 2)
                        Else
                            .UtrmMidInit = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.UtrmAuditId Is Nothing Then
                            ' The audit ID is padded to 8 characters here to match the QDBI
                            ' SizeConst of 8; the MPE branch uses 4.
                            .UtrmAuditId = VBStrToHPStr(Me.UtrmAuditId.PadRight(8), 8)
                        Else
                            .UtrmAuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        ' The two numeric fields use the unsigned-number converters for the
                        ' 8-character QDBI fields, where the MPE branch uses the COMP converters.
                        .UtrmAuditDate = VBDateToHPUnsignedNum(Me.UtrmAuditDate)
                        ' The 8 passed here equals the digit count in the field's 9(08) picture.
                        .UtrmAuditTime = VarToHPUnsignedNum(Me.UtrmAuditTime, 8, 0)

                      End With
                    ' The nested QDBIStruct's own AsString turns the fields just filled into the
                    ' record string.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            Else  ' Default is MPE
                'Return the value as a string.
                Try
                    ' Follows the same pattern as the QDBI branch, with the MPE widths, which add
                    ' up to 58 together with the two COMP fields.
                    With sHPInt
                        If Not Me.UtrmSsn0 Is Nothing Then
                            ' UtrmSsn0 is written only in this layout, as one character ahead of
                            ' the 9-character UtrmSsn.
                            .UtrmSsn0 = VBStrToHPStr(Me.UtrmSsn0.PadRight(1), 1)
                        Else
                            .UtrmSsn0 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.UtrmSsn Is Nothing Then
                            .UtrmSsn = VBStrToHPStr(Me.UtrmSsn.PadRight(9), 9)
                        Else
                            .UtrmSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        If Not Me.UtrmDiNo Is Nothing Then
                            ' In MPE the division number is a plain 2-character field, with no
                            ' InflateString step.
                            .UtrmDiNo = VBStrToHPStr(Me.UtrmDiNo.PadRight(2), 2)
                        Else
                            .UtrmDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.UtrmLastName Is Nothing Then
                            .UtrmLastName = VBStrToHPStr(Me.UtrmLastName.PadRight(16), 16)
                        Else
                            .UtrmLastName = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not Me.UtrmFirstName Is Nothing Then
                            .UtrmFirstName = VBStrToHPStr(Me.UtrmFirstName.PadRight(16), 16)
                        Else
                            .UtrmFirstName = VBStrToHPStr(Space(16), 16)
                        End If
                        If Not Me.UtrmMidInit Is Nothing Then
                            .UtrmMidInit = VBStrToHPStr(Me.UtrmMidInit.PadRight(2), 2)
                        Else
                            .UtrmMidInit = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.UtrmAuditId Is Nothing Then
                            .UtrmAuditId = VBStrToHPStr(Me.UtrmAuditId.PadRight(4), 4)
                        Else
                            .UtrmAuditId = VBStrToHPStr(Space(4), 4)
                        End If

                      ' VBDateToCOMP and VarToCOMP fill the 4-character fields that HPStruct
                      ' declares for these COMP items.
                      .UtrmAuditDate = VBDateToCOMP(Me.UtrmAuditDate)
                      .UtrmAuditTime = VarToCOMP(Me.UtrmAuditTime, 8, 0)
                    End With

                    ' HPStruct.AsString marshals sHPInt to 58 bytes and returns one character per
                    ' byte.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>Make instance with data from HP string.</summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_UT_RET_MASTER
            Try
                ' The dummy-argument constructor is used so that the new record gets Tag and
                ' ExtraData; Me's own fields are never read by this method.
                Dim returnValue As New D_UT_RET_MASTER(vbNullString)
                Dim R As String = Trim(UCase(DataFormatString))
                If R = "QDBI" Then
                    ' The parsed record replaces the shared instance, so sQDBIInt afterwards holds
                    ' this record's raw fields.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' New String(Char()) rebuilds each field exactly as read, trailing spaces
                    ' included, before HPStrToVBStr converts it.
                    returnValue.UtrmSsn = HPStrToVBStr(New String(sQDBIInt.UtrmSsn))
                    ' DeflateString brings the 3-character QDBI division number down to a width of
                    ' 2, the width used in the MPE layout.
                    returnValue.UtrmDiNo = DeflateString(New String(sQDBIInt.UtrmDiNo), 2, "0", True)
                    returnValue.UtrmLastName = HPStrToVBStr(New String(sQDBIInt.UtrmLastName))
                    returnValue.UtrmFirstName = HPStrToVBStr(New String(sQDBIInt.UtrmFirstName))
                    returnValue.UtrmMidInit = HPStrToVBStr(New String(sQDBIInt.UtrmMidInit))
                    returnValue.UtrmAuditId = HPStrToVBStr(New String(sQDBIInt.UtrmAuditId))

                    returnValue.UtrmAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.UtrmAuditDate))
                    ' CInt throws an OverflowException if the decoded value is outside Integer's
                    ' range, and the Catch then reports it.
                    returnValue.UtrmAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.UtrmAuditTime), 0))

                Else  ' Default is MPE
                    ' The MPE branch decodes all nine fields, including UtrmSsn0.
                    sHPInt = sHPInt.FromString(str)

                    returnValue.UtrmSsn0 = HPStrToVBStr(New String(sHPInt.UtrmSsn0))
                    returnValue.UtrmSsn = HPStrToVBStr(New String(sHPInt.UtrmSsn))
                    returnValue.UtrmDiNo = HPStrToVBStr(New String(sHPInt.UtrmDiNo))
                    returnValue.UtrmLastName = HPStrToVBStr(New String(sHPInt.UtrmLastName))
                    returnValue.UtrmFirstName = HPStrToVBStr(New String(sHPInt.UtrmFirstName))
                    returnValue.UtrmMidInit = HPStrToVBStr(New String(sHPInt.UtrmMidInit))
                    returnValue.UtrmAuditId = HPStrToVBStr(New String(sHPInt.UtrmAuditId))

                    ' COMPToVBDate and COMPToVar read back the 4-character fields that
                    ' VBDateToCOMP and VarToCOMP write in AsString.
                    returnValue.UtrmAuditDate = COMPToVBDate(New String(sHPInt.UtrmAuditDate))
                    returnValue.UtrmAuditTime = CInt(COMPToVar(New String(sHPInt.UtrmAuditTime), 0))

                End If
                ' Only the returned value holds the decoded record; being a structure, it is
                ' copied to the caller, and Me is left unchanged.
                Return returnValue
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & _
                "RETSYS" & _
                " and structure>" & _
                "D_UT_RET_MASTER" & _
                ".  message>" & _
                ex.Message.ToString() & _
                "<stacktrace>" & _
                ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & _
                "RETSYS" & _
                " and structure>" & _
                "D_UT_RET_MASTER" & _
                ".  message>" & _
                ex.Message.ToString() & _
                "<stacktrace>" & _
                ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read: the record written is always Me, so this must be called on
        ''' the instance to be serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new boxed record typed as IMasterfileRetriever; Me is not changed, so callers
        ''' must use the return value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        'BEGIN MPE only items.

#End Region 'IMasterfileRetriever


#Region "            D_UT_RET_MASTER HPStruct Sequential Structure"

        ''' <summary>
        ''' Visual Basic structures default to sequential layout with ANSI characters, so these char
        ''' arrays take one byte per element with no padding between them, and their field order is
        ''' the byte order of the MPE record.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' SizeConst, not the length of the managed array, sets how many bytes each field takes
            ''' in the marshaled record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend UtrmSsn0 As Char()             'UTRM-SSN-0                            X(1).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend UtrmSsn As Char()              'UTRM-SSN                              X(9).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend UtrmDiNo As Char()             'UTRM-DI-NO                            X(2).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend UtrmLastName As Char()         'UTRM-LAST-NAME                        X(16).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend UtrmFirstName As Char()        'UTRM-FIRST-NAME                        X(15)."  
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend UtrmMidInit As Char()          'UTRM-MID-INIT                          X(2).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend UtrmAuditId As Char()          'UTRM-AUDIT-ID                          X(4).   
            ''' <summary>
            ''' The two COMP items get four characters each; their contents come from the COMP
            ''' converters in D_UT_RET_MASTER.AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend UtrmAuditDate As Char()        'UTRM-AUDIT-DATE                       9(8)    COMP.    
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend UtrmAuditTime As Char()        '9(08) COMP    UTRM-AUDIT-TIME                        9(8)    COMP.   

#Region "               Shared Methods"
            ''' <summary>
            ''' Marshals this structure to unmanaged memory, copies it back as bytes and maps each
            ''' byte to a character, so the string has exactly SizeOf characters, which is 58 for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Visual Basic array bounds are inclusive, so an upper bound of SizeOf - 1
                    ' gives exactly tsize elements.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tsize)
                    ' The inner Finally frees the unmanaged block even when marshaling or copying
                    ' throws, before the outer Catch reports the error.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)

                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, tsize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the string is a byte-for-byte image of
                    ' the marshaled record.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>Make instance with data from HP string.</summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sizeOf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me) ' check for defined struct

                    ' The string is copied as ANSI bytes, one per character plus a terminating
                    ' null. PtrToStructure then reads SizeOf bytes, so a shorter str is padded with
                    ' spaces to 58 characters for this layout, and characters past that are ignored.
                    Dim HPMemory As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOf))) ' copy str into unmanaged memory
                    ' Fields are filled in declaration order: the first character goes to
                    ' UtrmSsn0, the next 9 to UtrmSsn, and so on through UtrmAuditTime.
                    Dim HPObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(HPMemory, Me.GetType()) ' Make object from unmanaged memory

                    Dim result As HPStruct = CType(HPObject, HPStruct)   ' Cast it to this type of structure.
                    ' Freed after PtrToStructure has copied the bytes into the new instance's
                    ' arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(HPMemory)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>Get string from byte array.</summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' sHPInt is used only for its marshaled size, 58, so a Nothing array gives 58
                    ' spaces.
                    Dim tsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), tsize)
                    End If
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte back through the current ANSI code page, which
                        ' matches the ANSI copy that FromString makes on the way in.
                        str &= Chr(CInt(b)).ToString()
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 encoding gives two bytes per character, twice the one byte per
                    ' character of the marshaled record.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & _
                    "RETSYS" & _
                    " and structure>" & _
                    "D_UT_RET_MASTER" & _
                    ".  message>" & _
                    ex.Message.ToString() & _
                    "<stacktrace>" & _
                    ex.StackTrace.ToString())
                End Try
            End Function

#End Region 'Shared Methods

        End Structure  'D_UT_RET_MASTER HPStruct Sequential Structure

#End Region 'D_UT_RET_MASTER HPStruct Sequential Structure

#Region "            D_UT_RET_MASTER QDBIStruct Sequential Structure"

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI layout: 9+3+16+16+2+8 = 54 character bytes plus two 8-character numeric fields,
            ''' 70 in all, with no UtrmSsn0 field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend UtrmSsn As Char()              'UTRM-SSN                            X(9).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend UtrmDiNo As Char()             'UTRM-DI-NO                            X(3).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend UtrmLastName As Char()         'UTRM-LAST-NAME                        X(16).   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend UtrmFirstName As Char()        'UTRM-FIRST-NAME                        X(15)."  
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend UtrmMidInit As Char()          'UTRM-MID-INIT                          X(2).   
            ''' <summary>
            ''' Eight characters here, against four in the MPE layout, which is why AsString pads
            ''' the audit ID to 8 for QDBI.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend UtrmAuditId As Char()          'UTRM-AUDIT-ID                          X(4).   
            ''' <summary>
            ''' Date and time take 8 characters each in this layout and are written with the
            ''' unsigned-number converters instead of COMP.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend UtrmAuditDate As Char()        'UTRM-AUDIT-DATE                       9(8)    COMP.    
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend UtrmAuditTime As Char()        '9(08) COMP    UTRM-AUDIT-TIME                        9(8)    COMP.   

        End Structure '"            D_UT_RET_MASTER QDBIStruct Sequential Structure

#End Region 'D_UT_RET_MASTER QDBIStruct Sequential Structure

    End Structure 'D_UT_RET_MASTER

#End Region 'D_UT_RET_MASTER

#End Region 'D_UT_RET_MASTER and D_UT_RET_DETAIL

End Class 'RETSYS
