' Converts asset account records between fixed-length text and the D_ASSET_ACCT fields, in either
' of two byte layouts chosen by a format name: HP, the default, or QDBI. The public FromString
' trims and upper-cases the format name and parses the text into a shared layout instance through
' that layout's nested FromString. It then converts each character-array field into a typed field
' through QSSHPNET helpers. The nested AsString methods go the other way, one character per
' marshalled byte. D_BC_LOCATION reports the record size for each format and sets up its object
' fields. Every failure shows a message box and is rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class FASSET
    Partial Structure D_ASSET_ACCT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'as string
        Private Structure HPStruct
            ', Position 3
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FaaaRefDi() As Char
            ', Position 5
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FaaaIdNo() As Char
            ', Position 15
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FaaaAuditDate() As Char
            ', Position 19
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FaaaAuditTime() As Char
            ', Position 23
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FaaaAuditId() As Char
            ', Position 27
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend FaaaAcctclass() As Char
            ', Position 67
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlFund() As Char
            ', Position 75
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlSubfund() As Char
            ', Position 83
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlObject() As Char
            ', Position 91
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGasb34() As Char
            ', Position 99
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend FaaaPercent() As Char
            ', Position 103
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend FaaaRfu() As Char
            ', Position 153

            Friend Function AsString(
                    ) As String
                ' Serializes the structure as the HP record: it marshals the fields into unmanaged
                ' memory, copies the raw bytes out and turns them into a string of the same
                ' length.
                Try
                    ' For this layout Marshal.SizeOf gives 2+10+4+4+4+40+8+8+8+8+4+50 = 150, since
                    ' each ByValArray Char is marshalled as one ANSI byte. The returned string is
                    ' therefore 150 characters long.
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' The array is sized from the same SizeOf call, so Marshal.Copy below fills it
                    ' exactly with no leftover or missing bytes.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' allocate some unmanaged space...
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(lSize)
                    ' copy it...
                    Try
                        ' Fields are written in declaration order with no gaps, so each field's
                        ' characters sit at a fixed offset in the record.
                        Marshal.StructureToPtr(Me, pStr, True)
                        ' put into our array...
                        Marshal.Copy(pStr, arr, 0, lSize)
                        ' free the memory...
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when
                        ' StructureToPtr or Copy throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(pStr)
                    End Try

                    'return the string...
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every Catch in this file shows the error to the user first and only then
                    ' rethrows. The call therefore blocks until the box is closed, even where no
                    ' user is present.
                    MsgBox("Error in Internal AsString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the original message and stack trace as text,
                    ' not the original exception object. Callers therefore see
                    ' ApplicationException whatever the real error type was.
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ', FromString Method
            'here on parses the string into the structure already
            '  declared and populated... so we get an empty structure and then
            '  use the structure to parse the string into the member vars
            Friend Function FromString(
                    ByVal str As String
                    ) As HPStruct
                ' Reads a record string back into a new HPStruct. Me is used only for its size and
                ' type, so callers assign the returned value, as the public FromString does.
                Try
                    ' PtrToStructure reads a full record's worth of bytes from the buffer. So a
                    ' shorter str is first padded with spaces to a whole record (150 characters in
                    ' this layout), because the read length comes from the structure and not from
                    ' the string.
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' allocate some unmanaged space...
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                    ' copy it from unmanaged to managed memory...
                    FromString = CType(Marshal.PtrToStructure(pStr, Me.GetType), HPStruct)
                    ' free the unmanaged memory...
                    Marshal.FreeHGlobal(pStr)
                Catch ex As Exception
                    ' As in AsString, the user sees the failure before it is rethrown.
                    MsgBox("Error in Internal FromString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' A string longer than the record is not cut, but only its first lSize bytes
                    ' are read. The extra characters are ignored.
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, so a 150-byte HP record becomes a
            ''' 150-character string with every field at the same offset.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is needed only for the Nothing case below. It comes from the shared
                    ' sHPInt instance, whose field values do not affect the marshalled size.
                    Dim lSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of full length, 150 spaces for HP,
                        ' rather than an empty string.
                        Return New String(Space(1), lSize)
                    End If
                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    Dim byteValue As Byte
                    ' Bytes are taken in order with no trimming, so trailing spaces and zero bytes
                    ' from unset fields stay in the string.
                    For Each byteValue In byteArray
                        builder.Append(Chr(byteValue))
                    Next byteValue
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, so a 150-character record becomes 300
            ''' bytes. This is not the one-byte-per-character form that ByteArrayToString reverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The QDBI record holds the same fields in the same order as HPStruct, with wider audit
        ''' and percent fields and no FaaaRfu field.
        ''' </summary>
        Private Structure QDBIStruct
            ', Position 3
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend FaaaRefDi() As Char
            ', Position 6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FaaaIdNo() As Char
            ', Position 16
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaAuditDate() As Char
            ', Position 24
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaAuditTime() As Char
            ', Position 32
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaAuditId() As Char
            ', Position 40
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend FaaaAcctclass() As Char
            ', Position 90
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlFund() As Char
            ', Position 98
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlSubfund() As Char
            ', Position 106
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGlObject() As Char
            ', Position 114
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaGasb34() As Char
            ', Position 122
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FaaaPercent() As Char
            ', Position 130

            Friend Function AsString(
                    ) As String
                Try
                    ' For this layout SizeOf gives 3+10+8+8+8+50+8+8+8+8+8 = 127, so the returned
                    ' string is 127 characters long.
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' allocate some unmanaged space...
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(lSize)
                    ' copy it...
                    Try
                        Marshal.StructureToPtr(Me, pStr, True)
                        ' put into our array...
                        Marshal.Copy(pStr, arr, 0, lSize)
                        ' free the memory...
                    Finally
                        ' Frees the unmanaged buffer on both success and failure, as in the HP
                        ' layout.
                        Marshal.FreeHGlobal(pStr)
                    End Try

                    'return the string...
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ', FromString Method
            'here on parses the string into the structure already
            '  declared and populated... so we get an empty structure and then
            '  use the structure to parse the string into the member vars
            Friend Function FromString(
                    ByVal str As String
                    ) As QDBIStruct
                ' Returns a new QDBIStruct and leaves Me as it was, so callers must keep the
                ' return value.
                Try
                    ' As in the HP layout, a shorter str is padded with spaces to 127 characters
                    ' here. The read length comes from the structure.
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' allocate some unmanaged space...
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                    ' copy it from unmanaged to managed memory...
                    FromString = CType(Marshal.PtrToStructure(pStr, Me.GetType), QDBIStruct)
                    ' free the unmanaged memory...
                    Marshal.FreeHGlobal(pStr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is taken from the shared sQDBIInt, so a Nothing array gives 127
                    ' spaces.
                    Dim lSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), lSize)
                    End If
                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    Dim byteValue As Byte
                    For Each byteValue In byteArray
                        ' Chr turns each byte back into one character, so offsets match the QDBI
                        ' field layout.
                        builder.Append(Chr(byteValue))
                    Next byteValue
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Two bytes per character here as well, unlike the record layout's one byte
                    ' per character.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                            "Class>FASSET" & _
                            " and structure>D_ASSET_ACCT.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ', FromString Method
        'here we declare a new structure and fill its properties
        '  from the parsed string
        Public Function FromString(
                ByVal str As String,
                ByVal DataFormatString As String
                ) As D_ASSET_ACCT
            Try
                ' The new instance gets only the fields assigned below. In the QDBI branch FaaaRfu
                ' keeps whatever value the constructor gives it.
                Dim tInst As New D_ASSET_ACCT(Nothing)
                ' Only "QDBI", in any case and with surrounding spaces, picks the QDBI layout. Any
                ' other value, including Nothing or an empty string, falls to the HP branch.
                If UCase(Trim(DataFormatString)) = "QDBI" Then
                    ' The parsed record is stored in the shared sQDBIInt, so it stays there after
                    ' the call and is the same storage for all callers.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Only FaaaRefDi goes through DeflateString here. The HP branch reads it with
                    ' HPStrToVBStr like the other text fields.
                    tInst.FaaaRefDi = QSSHPNET.DeflateString(sQDBIInt.FaaaRefDi, 2, "0", True)
                    tInst.FaaaIdNo = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaIdNo)
                    ' The QDBI audit date and time use the HPUnsignedNum helpers, while the HP
                    ' branch uses the COMP helpers on its 4-character fields.
                    tInst.FaaaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FaaaAuditDate)
                    tInst.FaaaAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.FaaaAuditTime, 0)
                    tInst.FaaaAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaAuditId)
                    tInst.FaaaAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaAcctclass)
                    tInst.FaaaGlFund = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaGlFund)
                    tInst.FaaaGlSubfund = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaGlSubfund)
                    tInst.FaaaGlObject = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaGlObject)
                    tInst.FaaaGasb34 = QSSHPNET.HPStrToVBStr(sQDBIInt.FaaaGasb34)
                    ' CType to Double throws InvalidCastException if the helper returns something
                    ' not numeric. That error is caught below and rethrown as
                    ' ApplicationException.
                    tInst.FaaaPercent = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FaaaPercent, 4), Double)
                Else
                    ' Like the QDBI branch, this overwrites the shared sHPInt with the newly
                    ' parsed record.
                    sHPInt = sHPInt.FromString(str)
                    tInst.FaaaRefDi = QSSHPNET.HPStrToVBStr(sHPInt.FaaaRefDi)
                    tInst.FaaaIdNo = QSSHPNET.HPStrToVBStr(sHPInt.FaaaIdNo)
                    tInst.FaaaAuditDate = QSSHPNET.COMPToVBDate(sHPInt.FaaaAuditDate)
                    tInst.FaaaAuditTime = QSSHPNET.COMPToVar(sHPInt.FaaaAuditTime, 0)
                    tInst.FaaaAuditId = QSSHPNET.HPStrToVBStr(sHPInt.FaaaAuditId)
                    tInst.FaaaAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.FaaaAcctclass)
                    tInst.FaaaGlFund = QSSHPNET.HPStrToVBStr(sHPInt.FaaaGlFund)
                    tInst.FaaaGlSubfund = QSSHPNET.HPStrToVBStr(sHPInt.FaaaGlSubfund)
                    tInst.FaaaGlObject = QSSHPNET.HPStrToVBStr(sHPInt.FaaaGlObject)
                    tInst.FaaaGasb34 = QSSHPNET.HPStrToVBStr(sHPInt.FaaaGasb34)
                    ' The HP percent field is 4 characters, against 8 in QDBI, and is decoded with
                    ' COMP3ToVar instead of QDBISignedNumToVar.
                    tInst.FaaaPercent = CType(QSSHPNET.COMP3ToVar(sHPInt.FaaaPercent, 3, 4), Double)
                    ' FaaaRfu exists only in the HP layout, so only this branch sets it.
                    tInst.FaaaRfu = QSSHPNET.HPStrToVBStr(sHPInt.FaaaRfu)
                End If
                Return tInst
            Catch ex As Exception
                ' The public entry point reports and wraps its own failures, including the
                ' already-wrapped ApplicationException from the nested FromString calls.
                MsgBox("Error in Public FromString.  " & _
                        "Class>FASSET" & _
                        " and structure>D_ASSET_ACCT.  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " & _
                        "Class>FASSET" & _
                        " and structure>D_ASSET_ACCT.  " & _
                        "message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The string always comes from this instance's AsString in
        ''' the given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns a newly built D_ASSET_ACCT without changing this instance's fields, though
            ' the shared layout instances are overwritten.
            Return (Me.FromString(str, DataFormatString))
        End Function
    End Structure
    Partial Structure D_BC_LOCATION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        'Note: ExtraData and ExtraSequencedData are not shared with MPE.
        Dim Tag As Object
        ''' <summary>
        ''' ExtraData is Nothing unless the String constructor ran, since the default value of a
        ''' structure leaves reference fields unset. Callers must check it before adding entries.
        ''' </summary>
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim BcLocn As String
        '* Location ID (Primary Key Sequence 1)
        Dim DiNo As String
        '* Department Code
        Dim SiNo As String
        '* Sub-Department Code
        Dim Department As String
        '* Department
        Dim Building As String
        '* Building
        Dim Floor As String
        '* Floor
        Dim Room As String
        '* Room
        Dim Descriptor As String
        '* Description
        Dim AuditDate As Date
        '                           audit date
        Dim AuditTime As Integer
        '                           audit time
        Dim AuditId As Integer
        '                           audit id

        'as string
        Private Shared sHPInt As HPStruct = New HPStruct()
        ''' <summary>
        ''' Shared layout instances whose marshalled size gives the record length for each format.
        ''' The values in their fields do not change that size.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ', Size Property for HP defaulted, Q-DBI returns QDBIStruct size
        '  this MUST reflect the DataFormatString!!!!
        '  SIMILARLY  must reflect the string in the HPStruct
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in D_ASSET_ACCT.FromString, the name is trimmed and upper-cased first, so "qdbi" or
            ' " QDBI" also returns the QDBI size; anything else gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                'Q-DBI format
                Try
                    ' Marshal.SizeOf of the QDBI layout instance is the length a QDBI record
                    ' string must have.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' As elsewhere, the error is shown to the user before being rethrown.
                    MsgBox("Error in GetSizeQDBI.  " & _
                            "Class>FASSET" & _
                            " and structure>D_BC_LOCATION.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                            "Class>FASSET" & _
                            " and structure>D_BC_LOCATION.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'defaults to HP
                Try
                    ' Any format name other than QDBI gets the HP record length.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " & _
                            "Class>FASSET" & _
                            " and structure>D_BC_LOCATION.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' The wrapped message names MPE for this default branch.
                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                            "Class>FASSET" & _
                            " and structure>D_BC_LOCATION.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' The dummy argument is ignored. A parameterized constructor is needed because a
        ''' structure's implicit parameterless one leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ' Every instance built this way starts with its own empty dictionary, so instances
            ' share no extra data.
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure
End Class
