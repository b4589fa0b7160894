' Converts two master records, the RET-AZ and RET-CA layouts, between their typed .NET fields and
' the fixed-width character strings exchanged with the HP server. Each outer structure's AsString
' copies its fields into a shared private QDBIStruct, padding each one to its slot width. That
' struct then marshals itself to unmanaged memory and comes back out as one character per byte.
' FromString reverses the path: it copies a padded ANSI string into unmanaged memory, marshals it
' into the shared struct and converts each slot back to a typed field. ObjectToString and
' StringToObject route interface callers onto these same two paths, and each catch block shows the
' error in a message box before rethrowing it as an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class RETSYS
    ''' <summary>
    ''' Declares the fields that comprise the RET-AZ-MASTER record.
    ''' One instance of D_RET_AZ_MASTER claims in the database represents an individual
    ''' Disability Insurance Claim for an ARIZONA inmate.
    ''' </summary>
    Partial Public Structure D_RET_AZ_MASTER
        Implements IMasterfileRetriever

        ' Convert to external string based on HP server byte type
        Public Function AsString(ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.AsString
            ' Each string field is padded with PadRight to its slot width, and a Nothing field
            ' becomes that many spaces, so every character slot of the shared sQDBIInt is filled
            ' before it is marshaled.
            Try
                With sQDBIInt
                    If Not DrmSsn Is Nothing Then
                        .DrmSsn = VBStrToHPStr(DrmSsn.PadRight(9), 9)
                    Else
                        .DrmSsn = VBStrToHPStr(Space(9), 9)
                    End If
                    If Not DrmDiNo Is Nothing Then
                        ' DrmDiNo goes through InflateString with a "0" fill instead of
                        ' VBStrToHPStr; for example "2" is first padded by PadRight(3) to "2" plus
                        ' two spaces, and that three-character text is handed to InflateString at
                        ' width 3.
                        .DrmDiNo = InflateString(DrmDiNo.PadRight(3), 3, "0", False)
                    Else
                        .DrmDiNo = InflateString(Space(3), 3, "0", False)
                    End If
                    If Not DrmLastName Is Nothing Then
                        .DrmLastName = VBStrToHPStr(DrmLastName.PadRight(30), 30)
                    Else
                        .DrmLastName = VBStrToHPStr(Space(30), 30)
                    End If
                    If Not DrmFirstName Is Nothing Then
                        .DrmFirstName = VBStrToHPStr(DrmFirstName.PadRight(20), 20)
                    Else
                        .DrmFirstName = VBStrToHPStr(Space(20), 20)
                    End If
                    If Not DrmMidInit Is Nothing Then
                        .DrmMidInit = VBStrToHPStr(DrmMidInit.PadRight(20), 20)
                    Else
                        .DrmMidInit = VBStrToHPStr(Space(20), 20)
                    End If
                    If Not DrmAuditId Is Nothing Then
                        .DrmAuditId = VBStrToHPStr(DrmAuditId.PadRight(8), 8)
                    Else
                        .DrmAuditId = VBStrToHPStr(Space(8), 8)
                    End If
                    .DrmAuditDate = VBDateToHPUnsignedNum(DrmAuditDate)
                    .DrmAuditTime = VarToHPUnsignedNum(DrmAuditTime, 8, 0)
                End With
                ' The string comes from the shared struct, not from this instance, so it reflects
                ' exactly the slot values assigned just above.
                Return sQDBIInt.AsString()

            Catch ex As Exception
                ' The error is displayed before it is rethrown; the new ApplicationException
                ' carries the original message and stack trace only as text and has no
                ' InnerException, so callers catch ApplicationException rather than the original
                ' type.
                MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RET_MASTER.  message>" +
                       ex.Message.ToString +
                       "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>RETSYS and " &
                                               "structure>D_RET_MASTER.  message>" +
                                               ex.Message.ToString +
                                               "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ' Convert from external string based on HP server byte type
        Public Function FromString(str As String, ByVal DataFormatString As String) As D_RET_AZ_MASTER
            Try
                ' The parsed values go into a fresh structure; this instance's own fields are left
                ' as they were, though the shared sQDBIInt is overwritten by the next line.
                Dim RArg As D_RET_AZ_MASTER = New D_RET_AZ_MASTER()
                sQDBIInt = sQDBIInt.FromString(str)
                With RArg
                    .DrmSsn = HPStrToVBStr(New String(sQDBIInt.DrmSsn))
                    ' DrmDiNo is read back with DeflateString at width 2 and a "0" fill, whereas
                    ' AsString wrote it with InflateString at width 3.
                    .DrmDiNo = DeflateString(New String(sQDBIInt.DrmDiNo), 2, "0", True)
                    .DrmLastName = HPStrToVBStr(New String(sQDBIInt.DrmLastName))
                    .DrmFirstName = HPStrToVBStr(New String(sQDBIInt.DrmFirstName))
                    .DrmMidInit = HPStrToVBStr(New String(sQDBIInt.DrmMidInit))
                    .DrmAuditId = HPStrToVBStr(New String(sQDBIInt.DrmAuditId))
                    .DrmAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.DrmAuditDate))
                    .DrmAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.DrmAuditTime), Nothing)
                End With
                Return RArg
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RET_AZ_MASTER.  " &
                       "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and " &
                                               "structure>D_RET_AZ_MASTER.  message>" +
                                               ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The result is built from this instance's own fields through AsString, whatever obj
        ''' refers to.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_RET_AZ_MASTER, boxed as the interface and parsed from str; this instance
        ''' is not changed.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Byte layout of the AZ record. Each slot is a character array marshaled inline at its
        ''' SizeConst length, one byte per character, so the record is 9+3+30+20+20+8+8+8 = 106
        ''' bytes. The declaration order here is the byte order of the string.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DrmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DrmDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DrmLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend DrmFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend DrmMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' The struct is copied into an unmanaged block laid out exactly as the record,
                    ' then into a managed byte array of the same size. The block is freed in the
                    ' Finally so it is released even when the copy throws.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    '    '//Both managed and unmanaged buffers required.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    '    '//Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        '    '//Copy directly to byte array.
                        Marshal.Copy(ptr, bytes, 0, size)
                        '    '//Release unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is exactly 106
                    ' characters long.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RET_AZ_MASTER.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and " &
                                                   "structure>D_RET_AZ_MASTER.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    ' PadRight never shortens, so for a str longer than 106 characters only its
                    ' first 106 bytes are read and the rest is ignored. Characters are converted
                    ' through the system ANSI code page when copied.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The copy is a null-terminated ANSI string. PtrToStructure reads 106
                    ' bytes from it, so a shorter str is first padded with spaces to 106 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    '    '//Copy the unmanaged memory to the struct.
                    Dim ret As QDBIStruct = Marshal.PtrToStructure(ptr, Me.GetType())
                    Marshal.FreeHGlobal(ptr)
                    ' The parsed struct is returned by value; the outer FromString is what stores
                    ' it in the shared sQDBIInt.
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RET_AZ_MASTER.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and " &
                                                   "structure>D_RET_AZ_MASTER.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps bytes below 128 to the same ASCII characters and higher bytes through the
            ''' current ANSI code page. A Nothing array yields a blank record of spaces whose length
            ''' is the marshaled size of the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim str As String = ""
                    ' Byte order is kept, so character i of the result is byte i of the marshaled
                    ' record.
                    For Each bt As Byte In byteArray
                        str += Chr(bt).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RET_AZ_MASTER.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and " &
                                                   "structure>D_RET_AZ_MASTER.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, so a 106-character
            ''' record becomes 212 bytes; this is not the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As New Text.UnicodeEncoding
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RET_AZ_MASTER.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and " &
                                                   "structure>D_RET_AZ_MASTER.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    ''' <summary>
    ''' Declares the fields that comprise the RET-CA-MASTER record.
    ''' One instance of D_RET_MASTER claims in the database represents an individual
    ''' Disability Insurance Claim for an Arizona inmate.
    ''' </summary>
    Public Structure RET_CA_MASTER_STRS
        Implements IMasterfileRetriever
        'DISTRIBUTION TEAM
        Public Tag As Object                                        'holds the original data as a singleton used to determine if an item has changed.
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not record slots: AsString never writes them and
        ''' FromString never fills them from the string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)           'Holds the extra data if any that can be used by the client.
        'DISTRIBUTION TEAM
        Public IsDirty As Boolean


        ''' <summary>
        ''' Decision Identifier: Names the decision that follows the SSA recording.
        '''     10-Casework Control Record
        '''     20-Adjudication Record
        '''     30-Entitlement Record
        '''     40-Beneficiary Record
        '''     50-Repayment Record
        ''' </summary>
        Public DiNo As String

        ''' <summary>
        ''' Written as a 9-digit numeric slot; Integer reaches 2,147,483,647, so every 9-digit value
        ''' fits.
        ''' </summary>
        Public Ssn As Integer

        Public BirthDate As Date
        ''' <summary>
        ''' Last Name
        ''' </summary>
        Public LastName As String

        ''' <summary>
        ''' First Name
        ''' </summary>
        Public FirstName As String

        ''' <summary>
        ''' Middle Initial
        ''' </summary>
        Public MidInit As String

        ''' <summary>
        ''' Audit Id: user id of person entering or changing this data.
        ''' </summary>
        Public AuditId As String

        ''' <summary>
        ''' Audit Date: date of most recent entry or change.
        ''' </summary>
        Public AuditDate As Date

        ''' <summary>
        ''' Audit Time: time of most recent entry or change.
        ''' </summary>
        Public AuditTime As Integer

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless Sub New, so this
        ''' one-argument overload is how Tag and ExtraData are created. A default-constructed
        ''' instance leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled length of the CA record, 3+9+8+50+50+1+8+8+8 = 145 bytes. The
        ''' value is taken from the type layout of the shared sQDBIInt, so it does not depend on
        ''' DataFormatString or on any field values.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Try
                Return Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  message>" +
                       ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and " _
                                               & "structure>RET_CA_MASTER_STRS.  message>" _
                                               & ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Convert to external string based on HP server byte type
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' As in the AZ record, strings are padded to slot width and Nothing is written as
            ' blanks. For example, MidInit "J" stays "J" after PadRight(1) and fills its
            ' single-character slot, while a Nothing LastName becomes 50 spaces.
            Try
                With sQDBIInt
                    If Not DiNo Is Nothing Then
                        .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                    Else
                        .DiNo = InflateString(Space(3), 3, "0", False)
                    End If
                    ' Ssn and AuditTime are value types, so they are always written from their
                    ' current values, at widths 9 and 8 respectively.
                    .Ssn = VarToHPUnsignedNum(Ssn, 9, Nothing)

                    ' An unset BirthDate still holds Date's default of 1 January 0001, and that is
                    ' what gets formatted here.
                    .BirthDate = VBDateToHPUnsignedNum(BirthDate)

                    If Not LastName Is Nothing Then
                        .LastName = VBStrToHPStr(LastName.PadRight(50), 50)
                    Else
                        .LastName = VBStrToHPStr(Space(50), 50)
                    End If
                    If Not FirstName Is Nothing Then
                        .FirstName = VBStrToHPStr(FirstName.PadRight(50), 50)
                    Else
                        .FirstName = VBStrToHPStr(Space(50), 50)
                    End If
                    If Not MidInit Is Nothing Then
                        .MidInit = VBStrToHPStr(MidInit.PadRight(1), 1)
                    Else
                        .MidInit = VBStrToHPStr(Space(1), 1)
                    End If
                    If Not AuditId Is Nothing Then
                        .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                    Else
                        .AuditId = VBStrToHPStr(Space(8), 8)
                    End If
                    .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                    .AuditTime = VarToHPUnsignedNum(AuditTime, 8, Nothing)
                End With
                ' Only record fields reach the string; the shared struct now holds this instance's
                ' values until the next conversion overwrites it.
                Return sQDBIInt.AsString

            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  message>" +
                       ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and " _
                                               & "structure>RET_CA_MASTER_STRS.  message>" _
                                               & ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ' Convert from external string based on HP server byte type
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As RET_CA_MASTER_STRS
            Try
                ' The one-argument constructor gives the result a fresh Tag and an empty
                ' ExtraData; IsDirty starts as False.
                Dim RArg As RET_CA_MASTER_STRS = New RET_CA_MASTER_STRS(Nothing)
                ' The input string replaces the whole shared staging struct, and every field below
                ' is read from it.
                sQDBIInt = sQDBIInt.FromString(str)
                With RArg
                    .DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    ' The numeric text of the 9-character Ssn slot is converted back and stored in
                    ' the Integer field.
                    .Ssn = HPUnsignedNumToVar(New String(sQDBIInt.Ssn), Nothing)

                    .BirthDate = HPUnsignedNumToVBDate(New String(sQDBIInt.BirthDate))

                    .LastName = HPStrToVBStr(New String(sQDBIInt.LastName))
                    .FirstName = HPStrToVBStr(New String(sQDBIInt.FirstName))
                    .MidInit = HPStrToVBStr(New String(sQDBIInt.MidInit))
                    .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    .AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), Nothing)
                End With
                Return RArg
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  message>" +
                       ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and " _
                                               & "structure>RET_CA_MASTER_STRS.  message>" _
                                               & ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The result is built from this instance's own fields through AsString, whatever obj
        ''' refers to.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new RET_CA_MASTER_STRS, boxed as the interface and parsed from str; this
        ''' instance keeps its Tag, ExtraData and IsDirty.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Byte layout of the CA record, one byte per character in declaration order: 145 bytes in
        ''' all, with the three date and time slots at 8 characters each.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BirthDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' The struct is marshaled into unmanaged memory and copied into a byte array
                    ' of the same 145-byte size; the Finally frees the unmanaged block on every
                    ' path.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    '    '//Both managed and unmanaged buffers required.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    '    '//Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        '    '//Copy directly to byte array.
                        Marshal.Copy(ptr, bytes, 0, size)
                        '    '//Release unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and " &
                                                   "structure>RET_CA_MASTER_STRS.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    ' A str longer than 145 characters is not cut by PadRight, but PtrToStructure
                    ' reads only the first 145 bytes, so the extra characters are ignored.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads 145 bytes from this null-terminated ANSI copy, so a
                    ' shorter str is first padded with spaces to 145 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    '    '//Copy the unmanaged memory to the struct.
                    Dim ret As QDBIStruct = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' The parsed struct is returned by value; the outer FromString is what stores
                    ' it in the shared sQDBIInt.
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and " &
                                                   "structure>RET_CA_MASTER_STRS.  message>" +
                                                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte is appended as one character in order, so the result is 145 characters
            ''' long. A Nothing array instead yields 145 spaces, because the size comes from the
            ''' shared struct's layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim strBuilder As New StringBuilder
                    For Each bt As Byte In byteArray
                        strBuilder.Append(Chr(bt))
                    Next
                    Return strBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and " _
                                                   & "structure>RET_CA_MASTER_STRS.  message>" _
                                                   & ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 145-character record becomes
            ''' 290 bytes rather than the single-byte form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As New Text.UnicodeEncoding
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RET_CA_MASTER_STRS.  " &
                           "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and " _
                                                   & "structure>RET_CA_MASTER_STRS.  message>" _
                                                   & ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' One staging struct is shared by every RET_CA_MASTER_STRS instance. AsString overwrites
        ''' each of its slots before marshaling, FromString replaces it whole with the parsed
        ''' record, and GetSize and ByteArrayToString read only its layout size. A conversion
        ''' therefore relies on no other conversion running against it at the same time.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

    End Structure

End Class
