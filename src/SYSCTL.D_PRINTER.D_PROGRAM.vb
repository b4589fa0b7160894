Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

    Partial Public Structure D_PRINTER
        Implements TELTANORNetBase.IMasterFileRetriever

#Region "  Private Structures "
        '*************************************************************************
        '*************************************************************************
        '***
        '***    DON'T PUT ANYTHING IN THIS REGION.  THIS IS FOR STRUCTURE
        '***    DEFINITIONS ONLY.   ANYTHING IN THIS REGION MIGHT GET DELETED!
        '***
        '*************************************************************************
        '*************************************************************************
        Partial Private Structure HPStruct
            '*************************************************************************
            '*************************************************************************
            '***
            '***    DON'T PUT ANYTHING IN THIS REGION!!!   ANYTHING IN THIS
            '***    REGION MIGHT GET DELETED!
            '***
            '*************************************************************************
            '*************************************************************************
#Region " Routines "
            ''' <summary>
            ''' Fills a new HPStruct from a record string. The string is copied to unmanaged memory
            ''' as ANSI, one byte per character plus a trailing null. PtrToStructure then reads
            ''' Marshal.SizeOf(Me) bytes from that copy, so a shorter str is first padded with
            ''' spaces to that many characters. The answer holds its own copy of the data, which is
            ''' why the block can be freed right after it is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SYSCTL.D_PRINTER.HPStruct
                Try
                    Dim size As Integer 'size of the unmanaged datatype in byte
                    Dim thPtr As IntPtr 'Pointer to the unmanaged data

                    '************************************************************************
                    '* Get the size of the unmanaged datatype
                    size = Marshal.SizeOf(Me)

                    '************************************************************************
                    '* Allocate from the unmanaged memory the size which is required to
                    '* hold the the Member data. Also fully clear all the data in the 
                    '* block of memory
                    '(Not needed here - StringToHGlobalAnsi does this).

                    '************************************************************************
                    '* Convert String to IntPtr 
                    thPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    '************************************************************************
                    '* Pointer converted to structure (what we return) 
                    Dim answer As SYSCTL.D_PRINTER.HPStruct = CType(Marshal.PtrToStructure(thPtr, Me.GetType()), SYSCTL.D_PRINTER.HPStruct)

                    '************************************************************************
                    '* Free unmanaged memory (dont want memory leaks!!)
                    Marshal.FreeHGlobal(thPtr)

                    Return answer
                Catch ex As Exception
                    ' The dialog is modal, so the exception below is not thrown until the user
                    ' closes it. The new exception carries the original message and stack trace
                    ' only as text; the original is not attached as InnerException.
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ' Converts a byte array to a string.
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Maps each byte to one character, so the string is exactly as long as the array;
                ' for a marshalled record that is the record size. A Nothing array gives a blank
                ' string as long as the marshalled size of sHPInt instead.
                Try
                    Dim size As Integer 'size of the unmanaged datatype in byte

                    '************************************************************************
                    '* Get the size of the unmanaged datatype
                    size = Marshal.SizeOf(SYSCTL.D_PRINTER.sHPInt)
                    ' New String(Space(1), size) uses the single character of Space(1), so this is
                    ' size spaces, e.g. size 4 gives four spaces.
                    If (byteArray Is Nothing) Then
                        Return (New String(Space(1), size))
                    End If

                    '************************************************************************
                    '* Loadup a stringbuilder with our data.  We cant just use the byteArray
                    '* becuase chars are reversed when dealing with numbers?!
                    Dim sb As New System.Text.StringBuilder()
                    ' Chr maps values 0 to 127 to the same ASCII characters and values 128 to 255
                    ' through the current ANSI code page. Zero bytes are kept as Chr(0), so
                    ' embedded or trailing nulls still count toward the length.
                    For Each dataByte As Byte In byteArray
                        sb.Append(Chr(dataByte))
                    Next dataByte

                    '************************************************************************
                    '* Create the string from the stringbuilder
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ' Converts a string to a byte array.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding.GetBytes gives UTF-16 little-endian with no byte order mark,
                    ' two bytes per character. E.g. "AB" gives 41 00 42 00. That is twice the
                    ' one-byte-per-character width of the ANSI record layouts here.
                    Dim encoding As New System.Text.UnicodeEncoding                 'FOR CHINESE SUPPORT
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region
        End Structure

        ''' <summary>
        ''' Sequential with Pack 1 keeps the fields in declared order with no padding. CharSet.Ansi
        ''' makes each Char of a ByValArray marshal as one byte. The offset comments are therefore
        ''' byte offsets: 16+30+8+8+8+60+30+1+1+18 = 180 bytes for the whole record. Changing any
        ''' SizeConst moves every later offset and the total.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure QDBIStruct
            '0
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend DprPrinterId() As Char
            '16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DprPrinterClass() As Char
            '46
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DprAuditId() As Char
            '54
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DprAuditDate() As Char
            '62
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DprAuditTime() As Char
            '70
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend DprDesc() As Char
            '130
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DprDefaultFormatFile() As Char
            '160
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DprDisabledFlag() As Char
            '161
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DprGlobalFlag() As Char
            '162
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Pic() As Char
            '180
#Region " Routines "

            ''' <summary>
            ''' Returns the record as a fixed-length string of Marshal.SizeOf(Me) characters, 180
            ''' for this layout, one character per marshalled byte. StructureToPtr is called with
            ''' fDeleteOld True on a freshly allocated block. This layout holds only inline
            ''' character arrays, so there are no pointer fields whose old contents it would try to
            ''' free.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer 'size of the unmanaged datatype in byte
                    Dim thPtr As IntPtr 'Pointer to the unmanaged data
                    Dim byteArray() As Byte 'the Byte Array to be returned

                    '************************************************************************
                    '* Get the size of the unmanaged datatype
                    '* Then allocate an IntPTR
                    size = Marshal.SizeOf(Me)
                    ' The array is sized to exactly the byte count Marshal.Copy reads below, so
                    ' the string built from it has the record length.
                    ReDim byteArray(0 To Marshal.SizeOf(Me) - 1)

                    '************************************************************************
                    '* Allocate from the unmanaged memory the size which is required to
                    '* hold the the Member data. Also fully clear all the data in the 
                    '* block of memory
                    thPtr = Marshal.AllocHGlobal(size)

                    '************************************************************************
                    '* Represent the structure data in unmanaged memory block pointed 
                    '* to by the IntPtr Dont worry about the second parameter in the 
                    '* Marshal.StructureToPtr method, I really dont know why since i set
                    '* it to True and Microsoft Samples set it to False in their helper 
                    '* examples
                    Try
                        Marshal.StructureToPtr(Me, thPtr, True)

                        '************************************************************************
                        '* Copy the data in unmanaged memory block pointed to by the IntPtr 
                        '* to the managed array 
                        Marshal.Copy(thPtr, byteArray, 0, size)

                        '************************************************************************
                        '* Free unmanaged memory (dont want memory leaks!!)
                    Finally
                        Marshal.FreeHGlobal(thPtr)
                    End Try

                    '************************************************************************
                    '* Convert the byteArray to string (what we return)
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function
            ''' <summary>
            ''' Same contract as HPStruct.FromString. A shorter str is padded with spaces to 180
            ''' characters, one per byte of this layout, because that many bytes are read from its
            ''' ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SYSCTL.D_PRINTER.QDBIStruct
                Try
                    Dim size As Integer 'size of the unmanaged datatype in byte
                    Dim thPtr As IntPtr 'Pointer to the unmanaged data

                    '************************************************************************
                    '* Get the size of the unmanaged datatype
                    size = Marshal.SizeOf(Me)

                    '************************************************************************
                    '* Allocate from the unmanaged memory the size which is required to
                    '* hold the the Member data. Also fully clear all the data in the 
                    '* block of memory
                    '(Not needed here - StringToHGlobalAnsi does this).

                    '************************************************************************
                    '* Convert String to IntPtr 
                    thPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    '************************************************************************
                    '* Pointer converted to structure (what we return) 
                    Dim answer As SYSCTL.D_PRINTER.QDBIStruct = CType(Marshal.PtrToStructure(thPtr, Me.GetType()), SYSCTL.D_PRINTER.QDBIStruct)

                    '************************************************************************
                    '* Free unmanaged memory (dont want memory leaks!!)
                    Marshal.FreeHGlobal(thPtr)

                    Return answer
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ' Converts a byte array to a string.
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Uses the same byte-to-character mapping as in HPStruct. For a Nothing array the
                ' blank result is as long as the marshalled size of sQDBIInt.
                Try
                    Dim size As Integer 'size of the unmanaged datatype in byte

                    '************************************************************************
                    '* Get the size of the unmanaged datatype
                    size = Marshal.SizeOf(SYSCTL.D_PRINTER.sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return (New String(Space(1), size))
                    End If

                    '************************************************************************
                    '* Loadup a stringbuilder with our data.  We cant just use the byteArray
                    '* becuase chars are reversed when dealing with numbers?!
                    Dim sb As New System.Text.StringBuilder()
                    For Each dataByte As Byte In byteArray
                        sb.Append(Chr(dataByte))
                    Next dataByte

                    '************************************************************************
                    '* Create the string from the stringbuilder
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ' Converts a string to a byte array.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces the same two-bytes-per-character UTF-16 output as in HPStruct.
                    Dim encoding As New System.Text.UnicodeEncoding                 'FOR CHINESE SUPPORT
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PRINTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region
        End Structure

#End Region

    End Structure

    Partial Public Structure D_PROGRAM
        Implements TELTANORNetBase.IMasterFileRetriever

#Region " Datafields "
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of either record layout. AsString and FromString
        ''' never write them to the record, and every FromString result starts with a new Tag object
        ''' and an empty dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public McpgSystemId As String
        Public McpgSysId As String
        Public McpgProg As String
        Public McpgDesc As String
        Public McpgJcwName As String
        Public McpgAutoSetFlag As String
        Public McpgFlagRfu As String
        Public McpgAuditId As String
        Public McpgAuditDate As Date
        Public McpgAuditTime As Integer

        ''' <summary>
        ''' There is one shared scratch instance per layout, used by every D_PROGRAM value. AsString
        ''' fills it field by field and FromString replaces it. Its contents are therefore those of
        ''' the last record converted, and two conversions running at once would work on the same
        ''' instance. GetSize measures these same instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this one takes a parameter that
        ''' is never read. Every field starts at its default. Only Tag
        ''' and ExtraData are then given new objects, so a value made with New D_PROGRAM() keeps
        ''' both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' The text is trimmed and upper-cased before it is compared with "QDBI", as in AsString
        ''' and FromString, so "qdbi" or " QDBI" also returns the QDBI size. Nothing gives the MPE
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' The format name is trimmed and upper-cased, so " qdbi " selects QDBI. Any other value,
        ''' Nothing included, writes the MPE layout. Text fields are padded with PadRight and left
        ''' blank when Nothing. PadRight never shortens, so a value longer than its field reaches
        ''' VBStrToHPStr at its full length.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim answer As String
            Select Case Trim(UCase(DataFormatString))
                    '*******************************************************************
                    '*******************************************************************
                    '***
                    '***    QDBI FORMAT
                    '*******************************************************************
                    '*******************************************************************
                Case "QDBI"
                    Try
                        With sQDBIInt
                            '------------------------------------------------------
                            '---System Id
                            'Length 2
                            If Me.McpgSystemId Is Nothing Then
                                ' A Nothing field becomes all spaces of the field width, the same
                                ' result an empty string gives after PadRight.
                                .McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                ' E.g. "A" becomes "A " for this two-character field, and "PAY"
                                ' would become "PAY" plus five spaces in the eight-character
                                ' program name.
                                .McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgSystemId.PadRight(2), 2)
                            End If

                            '------------------------------------------------------
                            '---Program Name
                            'Length 8
                            If Me.McpgProg Is Nothing Then
                                .McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgProg.PadRight(8), 8)
                            End If

                            '------------------------------------------------------
                            '---Program Description
                            'Length 30
                            If Me.McpgDesc Is Nothing Then
                                .McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgDesc.PadRight(30), 30)
                            End If

                            '------------------------------------------------------
                            '---Jcw Name
                            'Length 16
                            If Me.McpgJcwName Is Nothing Then
                                .McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                            Else
                                .McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgJcwName.PadRight(16), 16)
                            End If

                            '------------------------------------------------------
                            '---Auto-Set Flag
                            'Length 1
                            If Me.McpgAutoSetFlag Is Nothing Then
                                .McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgAutoSetFlag.PadRight(1), 1)
                            End If

                            '------------------------------------------------------
                            '---Flag R.F.U.
                            'Length 1
                            If Me.McpgFlagRfu Is Nothing Then
                                .McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgFlagRfu.PadRight(1), 1)
                            End If

                            '------------------------------------------------------
                            '---Audit Id
                            'Length 8
                            If Me.McpgAuditId Is Nothing Then
                                ' QDBI keeps an eight-character audit id. The MPE layout below
                                ' keeps four.
                                .McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgAuditId.PadRight(8), 8)
                            End If

                            '------------------------------------------------------
                            '---Audit Date
                            'Length 8
                            .McpgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.McpgAuditDate)

                            '------------------------------------------------------
                            '---Audit Time
                            'Length 8
                            .McpgAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.McpgAuditTime, 8, 0)

                        End With
                        ' The text comes from the shared instance filled just above, so nothing
                        ' may change sQDBIInt between the With block and this call.
                        answer = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than QDBI lands here. This layout also writes McpgSysId,
                ' which QDBI leaves out. It uses a four-character audit id, and it encodes the
                ' audit date with VBDateToCOMP and the time with VarToCOMP instead of the
                ' unsigned-number routines.
                Case Else
                    Try
                        With sHPInt
                            '------------------------------------------------------
                            '---System Id
                            'Length 2
                            If Me.McpgSystemId Is Nothing Then
                                ' Only this layout stores McpgSystemId and McpgSysId as two
                                ' separate two-character fields.
                                .McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgSystemId.PadRight(2), 2)
                            End If


                            '------------------------------------------------------
                            '---Alternate System Id
                            'Length 2
                            If Me.McpgSysId Is Nothing Then
                                .McpgSysId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .McpgSysId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgSysId.PadRight(2), 2)
                            End If

                            '------------------------------------------------------
                            '---Program Name
                            'Length 8
                            If Me.McpgProg Is Nothing Then
                                .McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgProg.PadRight(8), 8)
                            End If

                            '------------------------------------------------------
                            '---Program Description
                            'Length 30
                            If Me.McpgDesc Is Nothing Then
                                .McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgDesc.PadRight(30), 30)
                            End If

                            '------------------------------------------------------
                            '---Jcw Name
                            'Length 16
                            If Me.McpgJcwName Is Nothing Then
                                .McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16)
                            Else
                                .McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgJcwName.PadRight(16), 16)
                            End If

                            '------------------------------------------------------
                            '---Auto-Set Flag
                            'Length 1
                            If Me.McpgAutoSetFlag Is Nothing Then
                                .McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgAutoSetFlag.PadRight(1), 1)
                            End If

                            '------------------------------------------------------
                            '---Flag R.F.U.
                            'Length 1
                            If Me.McpgFlagRfu Is Nothing Then
                                .McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgFlagRfu.PadRight(1), 1)
                            End If

                            '------------------------------------------------------
                            '---Audit Id
                            'Length 4
                            If Me.McpgAuditId Is Nothing Then
                                ' The audit id is four characters here against eight in QDBI.
                                ' PadRight only adds spaces, so it never cuts a longer id down to
                                ' four.
                                .McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.McpgAuditId.PadRight(4), 4)
                            End If

                            '------------------------------------------------------
                            '---Audit Date
                            'Length 4
                            .McpgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.McpgAuditDate)

                            '------------------------------------------------------
                            '---Audit Time
                            'Length 8
                            .McpgAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Me.McpgAuditTime, 8, 0)

                        End With
                        answer = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return answer

        End Function
        ''' <summary>
        ''' Builds a new D_PROGRAM from a record string and returns it. Me is neither read nor
        ''' changed, so callers must use the result. The format name is matched as in AsString:
        ''' trimmed and upper-cased, with anything other than QDBI read as MPE.
        ''' </summary>
        Public Function FromString(str As String, ByVal DataFormatString As String) As SYSCTL.D_PROGRAM
            Try
                ' The argument is ignored. It is passed only so Tag and ExtraData start as new
                ' objects, while IsDirty stays False.
                Dim answer As New SYSCTL.D_PROGRAM(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        '********************************************************************************
                        '********************************************************************************
                        '********************************************************************************
                        '***
                        '*** QDBI FORMAT
                        '***
                        '********************************************************************************
                        '********************************************************************************
                        '********************************************************************************
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In both layouts the audit time is converted with CInt. CInt rounds a
                        ' fractional value to the nearest integer, ties to even, and throws
                        ' OverflowException outside the Integer range. That exception reaches the
                        ' caller as an ApplicationException after the message box.
                        With sQDBIInt
                            '------------------------------------------------------
                            '---System Id
                            'Length 2
                            answer.McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgSystemId))
                            ' AsString writes no alternate system id in the QDBI layout, so here
                            ' it is decoded from the system id field as well. After a QDBI round
                            ' trip McpgSysId holds the same decoded value as McpgSystemId, and any
                            ' separate value it had is gone.
                            answer.McpgSysId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgSystemId))

                            '------------------------------------------------------
                            '---Program Name
                            'Length 8
                            answer.McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgProg))

                            '------------------------------------------------------
                            '---Program Description
                            'Length 30
                            answer.McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgDesc))

                            '------------------------------------------------------
                            '---Jcw Name
                            'Length 16
                            answer.McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgJcwName))

                            '------------------------------------------------------
                            '---Auto-Set Flag
                            'Length 1
                            answer.McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgAutoSetFlag))

                            '------------------------------------------------------
                            '---Flag R.F.U.
                            'Length 1
                            answer.McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgFlagRfu))

                            '------------------------------------------------------
                            '---Audit Id
                            'Length 8
                            answer.McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgAuditId))

                            '------------------------------------------------------
                            '---Audit Date
                            'Length 8
                            answer.McpgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(.McpgAuditDate))

                            '------------------------------------------------------
                            '---Audit Time
                            'Length 8
                            answer.McpgAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.McpgAuditTime), 0))

                        End With
                    ' Anything other than QDBI, Nothing included, is read as the MPE layout. Here
                    ' McpgSysId comes from its own field.
                    Case Else
                        '********************************************************************************
                        '********************************************************************************
                        '********************************************************************************
                        '***
                        '*** MPE FORMAT
                        '***
                        '********************************************************************************
                        '********************************************************************************
                        '********************************************************************************
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            '------------------------------------------------------
                            '---System Id
                            'Length 2
                            answer.McpgSystemId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgSystemId))


                            '------------------------------------------------------
                            '---Alternate System Id
                            'Length 2
                            answer.McpgSysId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgSysId))

                            '------------------------------------------------------
                            '---Program Name
                            'Length 8
                            answer.McpgProg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgProg))

                            '------------------------------------------------------
                            '---Program Description
                            'Length 30
                            answer.McpgDesc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgDesc))

                            '------------------------------------------------------
                            '---Jcw Name
                            'Length 16
                            answer.McpgJcwName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgJcwName))

                            '------------------------------------------------------
                            '---Auto-Set Flag
                            'Length 1
                            answer.McpgAutoSetFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgAutoSetFlag))

                            '------------------------------------------------------
                            '---Flag R.F.U.
                            'Length 1
                            answer.McpgFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgFlagRfu))

                            '------------------------------------------------------
                            '---Audit Id
                            'Length 4
                            answer.McpgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.McpgAuditId))

                            '------------------------------------------------------
                            '---Audit Date
                            'Length 4
                            answer.McpgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(.McpgAuditDate))

                            '------------------------------------------------------
                            '---Audit Time
                            'Length 8
                            answer.McpgAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(.McpgAuditTime), 0))

                        End With
                End Select
                Return answer
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,, Nothing)
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_PROGRAM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored. The value serialized is always Me.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterFileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterFileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the new D_PROGRAM boxed as the interface. str and the format name are handled as
        ''' in FromString, and Me is left unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterFileRetriever Implements TELTANORNetBase.IMasterFileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
