' Converts one pay batch site record between a fixed-width text line and the fields of
' D_PAY_BATCH_SITE, using either of two byte layouts. Two private nested structures, QDBIStruct
' and HPStruct, describe those layouts as marshalled Char arrays. Each nested structure turns
' itself into text by copying its unmanaged bytes out, and is rebuilt from text by copying ANSI
' bytes back in. The public FromString picks a layout from DataFormatString and parses the line
' into the matching shared layout member, sQDBIInt or sHPInt. It then converts each column into a
' new D_PAY_BATCH_SITE, and ObjectToString and StringToObject expose this through
' IMasterfileRetriever.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Reflection.Emit
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QDBINET.QDBIRecordLib
Imports System.Text

Partial Public Class PERPAY


#Region "D_PAY_BATCH_SITE"
    Partial Structure D_PAY_BATCH_SITE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Constants and Key Structure"


#End Region

#Region "Variable Declarations"

#End Region

#Region "Structures"
        Private Partial Structure QDBIStruct

            ''' <summary>
            ''' Columns sit in declaration order with no gaps, and each ANSI Char array takes
            ''' SizeConst bytes. A field's offset is therefore the sum of the widths above it:
            ''' PbsSite starts at 3+4+4 = 11, and PbsDateOpen starts at 19. Changing any SizeConst
            ''' or reordering fields shifts every later column.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend PbsRefDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsRefYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsNo As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsSite As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PbsStatus As Char() 'Char 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PbsBalanceFlag As Char() 'Char 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsType As Char() 'Char 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsDateOpen As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsDateClosed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsDateReleased As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsDateProcessed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsDateRfu1 As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsTimeOpen As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsTimeClosed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsTimeReleased As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsTimeProcessed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsTimeRfu1 As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsIdOpen As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsIdClosed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsIdReleased As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsIdProcessed As Char() 'Char 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PbsIdRfu1 As Char() 'Char 8


            ''' <summary>
            ''' Serializes the layout back to record text. The structure is marshalled into a
            ''' scratch unmanaged buffer of Marshal.SizeOf bytes, that buffer is copied into a
            ''' managed byte array, and the bytes are turned into characters one for one.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim NumBytes As Integer = Marshal.SizeOf(Me)
                    Dim PtrBuffer As IntPtr
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    PtrBuffer = Marshal.AllocHGlobal(NumBytes)
                    Try
                        Marshal.StructureToPtr(Me, PtrBuffer, True)
                        Marshal.Copy(PtrBuffer, ByteArray, 0, NumBytes)
                    Finally
                        ' The Finally releases the scratch buffer even when StructureToPtr or Copy
                        ' throws, so the unmanaged memory does not outlive the call.
                        Marshal.FreeHGlobal(PtrBuffer)
                    End Try
                    ' Building the string byte by byte, rather than through an Encoding, gives a
                    ' result whose length equals NumBytes, so character positions match byte
                    ' offsets in the record.
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            ''' <summary>
            ''' Returns a new QDBIStruct parsed from the line. The current instance only supplies
            ''' the marshalled size and the type; its own field values are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim MyNumBytes As Integer = Marshal.SizeOf(Me)
                    Dim MyBuffer As IntPtr
                    ' StringToHGlobalAnsi writes the string in the system ANSI code page, so
                    ' column positions match the SizeConst widths. A shorter string is first padded
                    ' with spaces to a full record, which is 139 characters for this layout.
                    MyBuffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyNumBytes)))
                    ' PtrToStructure reads exactly Marshal.SizeOf bytes from the buffer. In a line
                    ' longer than the record, the extra characters are ignored rather than
                    ' rejected.
                    Dim MyFSStruct As QDBIStruct = CType(Marshal.PtrToStructure(MyBuffer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(MyBuffer)
                    Return MyFSStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'FromString


            ''' <summary>
            ''' Turns marshalled bytes into record text with one character per byte. A Nothing array
            ''' gives a blank record of spaces as long as the QDBI layout instead of throwing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try


                    ' sQDBIInt is reached through the type name from a Shared method, so it is a
                    ' shared member of D_PAY_BATCH_SITE. Only its marshalled size is used here.
                    Dim QDBIStructSize As Integer = Marshal.SizeOf(D_PAY_BATCH_SITE.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](CType(Space(1), Char), QDBIStructSize)
                    End If
                    Dim builder As New StringBuilder

                    'Parse the bytes in the array and convert each to a character to be appended to the string
                    For Each b As Byte In byteArray
                        ' Chr maps codes 0 to 127 directly and higher bytes through the current
                        ' ANSI code page. This mirrors the ANSI encoding FromString uses to read
                        ' the text back; for example, byte 32 becomes a space.
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString
        End Structure 'QDBIStruct
        ''' <summary>
        ''' HP form of the same record, 92 bytes wide. It holds three groups of district, year and
        ''' number or site at offsets 0, 8 and 20, then status at 28, and dates from 32. Dates,
        ''' times and ids here are 4 bytes each instead of 8.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Here PbsRefDist is 2 wide against 3 in QDBIStruct, and PbsRefYear is 2 wide against
            ''' 4, so text in one layout cannot be parsed with the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefDist2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefYear2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsNo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsSite As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefDist3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsRefYear3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsSite3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PbsStatus As Char() 'Char 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PbsBalanceFlag As Char() 'Char 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PbsType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsDateOpen As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsDateClosed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsDateReleased As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsDateProcessed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsDateRfu1 As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsTimeOpen As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsTimeClosed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsTimeReleased As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsTimeProcessed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsTimeRfu1 As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsIdOpen As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsIdClosed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsIdReleased As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsIdProcessed As Char() 'Char 4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PbsIdRfu1 As Char() 'Char 4


            ''' <summary>
            ''' Follows the same marshal, copy and convert path as QDBIStruct.AsString. On success
            ''' the result is 92 characters, the width of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim NumBytes As Integer = Marshal.SizeOf(Me)
                    Dim PtrBuffer As IntPtr
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    PtrBuffer = Marshal.AllocHGlobal(NumBytes)
                    Try
                        Marshal.StructureToPtr(Me, PtrBuffer, True)
                        Marshal.Copy(PtrBuffer, ByteArray, 0, NumBytes)
                    Finally
                        Marshal.FreeHGlobal(PtrBuffer)
                    End Try
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim MyNumBytes As Integer = Marshal.SizeOf(Me)
                    Dim MyBuffer As IntPtr
                    ' Padding goes to 92 characters here, so a short HP line still fills every
                    ' column; columns past the end of the input read as spaces.
                    MyBuffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyNumBytes)))
                    Dim MyFSStruct As HPStruct = CType(Marshal.PtrToStructure(MyBuffer, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(MyBuffer)
                    Return MyFSStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'FromString


            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try


                    ' The fallback for a Nothing array uses the HP layout size, so it returns 92
                    ' spaces rather than the 139 of the QDBI fallback.
                    Dim HPStructSize As Integer = Marshal.SizeOf(D_PAY_BATCH_SITE.sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](CType(Space(1), Char), HPStructSize)
                    End If
                    Dim builder As New StringBuilder

                    'Parse the bytes in the array and convert each to a character to be appended to the string
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString


            ''' <summary>
            ''' Encodes as UTF-16 little-endian through UnicodeEncoding, two bytes per character. A
            ''' 92-character record therefore gives 184 bytes, unlike the one-byte-per-character
            ''' ANSI path that FromString uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'HPStruct

#End Region

#Region "Instance Methods"
        ''' <summary>
        ''' Builds a D_PAY_BATCH_SITE from one record line. The format string is trimmed and
        ''' upper-cased, so " qdbi " selects the QDBI layout, while any other value, such as "HP",
        ''' falls to the HP layout. Results go into a separate instance, which is returned; this
        ''' instance's own fields are left as they were.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_BATCH_SITE
            Try
                Dim ms As New D_PAY_BATCH_SITE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in the shared sQDBIInt before the columns
                        ' are copied out. After this call it holds the last QDBI line parsed by
                        ' any instance.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character QDBI district column goes through DeflateString with the
                        ' arguments 2, "0" and True. The HP branch, by contrast, copies its
                        ' 2-character district as plain text.
                        ms.PbsRefDist = DeflateString(sQDBIInt.PbsRefDist, 2, "0", True)
                        ' The 4-character QDBI year column is converted by QDBIYearToVBStr with
                        ' "XX" as its second argument. The HP branch copies a 2-character year as
                        ' text instead.
                        ms.PbsRefYear = QDBIYearToVBStr(sQDBIInt.PbsRefYear, "XX")
                        ms.PbsNo = HPStrToVBStr(sQDBIInt.PbsNo)
                        ' The QDBI layout holds only one district, year, number and site. The
                        ' second and third copies on the result are filled from those same
                        ' columns, so a change to the first conversion must be repeated on each
                        ' copy.
                        ms.PbsRefDist2 = DeflateString(sQDBIInt.PbsRefDist, 2, "0", True)
                        ms.PbsRefYear2 = QDBIYearToVBStr(sQDBIInt.PbsRefYear, "XX")
                        ms.PbsNo2 = HPStrToVBStr(sQDBIInt.PbsNo)
                        ms.PbsSite = HPStrToVBStr(sQDBIInt.PbsSite)
                        ms.PbsRefDist3 = DeflateString(sQDBIInt.PbsRefDist, 2, "0", True)
                        ms.PbsRefYear3 = QDBIYearToVBStr(sQDBIInt.PbsRefYear, "XX")
                        ms.PbsSite3 = HPStrToVBStr(sQDBIInt.PbsSite)
                        ms.PbsStatus = HPStrToVBStr(sQDBIInt.PbsStatus)
                        ms.PbsBalanceFlag = HPStrToVBStr(sQDBIInt.PbsBalanceFlag)
                        ms.PbsType = HPStrToVBStr(sQDBIInt.PbsType)
                        ' QDBI dates are 8-character columns decoded by HPUnsignedNumToVBDate. HP
                        ' dates are 4-byte columns decoded by COMPToVBDate, so each branch must
                        ' keep its own converter.
                        ms.PbsDateOpen = HPUnsignedNumToVBDate(sQDBIInt.PbsDateOpen)
                        ms.PbsDateClosed = HPUnsignedNumToVBDate(sQDBIInt.PbsDateClosed)
                        ms.PbsDateReleased = HPUnsignedNumToVBDate(sQDBIInt.PbsDateReleased)
                        ms.PbsDateProcessed = HPUnsignedNumToVBDate(sQDBIInt.PbsDateProcessed)
                        ms.PbsDateRfu1 = HPUnsignedNumToVBDate(sQDBIInt.PbsDateRfu1)
                        ' Times are decoded with 0 passed as the second argument, then converted
                        ' to Integer with CType. A decoded value outside the Integer range makes
                        ' CType throw, and that exception reaches the Catch below.
                        ms.PbsTimeOpen = CType(HPUnsignedNumToVar(sQDBIInt.PbsTimeOpen, 0), Integer)
                        ms.PbsTimeClosed = CType(HPUnsignedNumToVar(sQDBIInt.PbsTimeClosed, 0), Integer)
                        ms.PbsTimeReleased = CType(HPUnsignedNumToVar(sQDBIInt.PbsTimeReleased, 0), Integer)
                        ms.PbsTimeProcessed = CType(HPUnsignedNumToVar(sQDBIInt.PbsTimeProcessed, 0), Integer)
                        ms.PbsTimeRfu1 = CType(HPUnsignedNumToVar(sQDBIInt.PbsTimeRfu1, 0), Integer)
                        ms.PbsIdOpen = HPStrToVBStr(sQDBIInt.PbsIdOpen)
                        ms.PbsIdClosed = HPStrToVBStr(sQDBIInt.PbsIdClosed)
                        ms.PbsIdReleased = HPStrToVBStr(sQDBIInt.PbsIdReleased)
                        ms.PbsIdProcessed = HPStrToVBStr(sQDBIInt.PbsIdProcessed)
                        ms.PbsIdRfu1 = HPStrToVBStr(sQDBIInt.PbsIdRfu1)
                    Case Else
                        ' Any format other than QDBI parses with HPStruct into the shared sHPInt.
                        ' From here on, each duplicated district, year, number and site group is
                        ' copied from its own column rather than from the first group.
                        sHPInt = sHPInt.FromString(str)
                        ms.PbsRefDist = HPStrToVBStr(sHPInt.PbsRefDist)
                        ms.PbsRefYear = HPStrToVBStr(sHPInt.PbsRefYear)
                        ms.PbsNo = HPStrToVBStr(sHPInt.PbsNo)
                        ms.PbsRefDist2 = HPStrToVBStr(sHPInt.PbsRefDist2)
                        ms.PbsRefYear2 = HPStrToVBStr(sHPInt.PbsRefYear2)
                        ms.PbsNo2 = HPStrToVBStr(sHPInt.PbsNo2)
                        ms.PbsSite = HPStrToVBStr(sHPInt.PbsSite)
                        ms.PbsRefDist3 = HPStrToVBStr(sHPInt.PbsRefDist3)
                        ms.PbsRefYear3 = HPStrToVBStr(sHPInt.PbsRefYear3)
                        ms.PbsSite3 = HPStrToVBStr(sHPInt.PbsSite3)
                        ms.PbsStatus = HPStrToVBStr(sHPInt.PbsStatus)
                        ms.PbsBalanceFlag = HPStrToVBStr(sHPInt.PbsBalanceFlag)
                        ms.PbsType = HPStrToVBStr(sHPInt.PbsType)
                        ' HP dates come from 4-byte columns through COMPToVBDate, in contrast to
                        ' the 8-character QDBI date columns.
                        ms.PbsDateOpen = COMPToVBDate(sHPInt.PbsDateOpen)
                        ms.PbsDateClosed = COMPToVBDate(sHPInt.PbsDateClosed)
                        ms.PbsDateReleased = COMPToVBDate(sHPInt.PbsDateReleased)
                        ms.PbsDateProcessed = COMPToVBDate(sHPInt.PbsDateProcessed)
                        ms.PbsDateRfu1 = COMPToVBDate(sHPInt.PbsDateRfu1)
                        ' HP times use COMPToVar with the same 0 argument and the same Integer
                        ' conversion as the QDBI branch, so the same range limit applies.
                        ms.PbsTimeOpen = CType(COMPToVar(sHPInt.PbsTimeOpen, 0), Integer)
                        ms.PbsTimeClosed = CType(COMPToVar(sHPInt.PbsTimeClosed, 0), Integer)
                        ms.PbsTimeReleased = CType(COMPToVar(sHPInt.PbsTimeReleased, 0), Integer)
                        ms.PbsTimeProcessed = CType(COMPToVar(sHPInt.PbsTimeProcessed, 0), Integer)
                        ms.PbsTimeRfu1 = CType(COMPToVar(sHPInt.PbsTimeRfu1, 0), Integer)
                        ms.PbsIdOpen = HPStrToVBStr(sHPInt.PbsIdOpen)
                        ms.PbsIdClosed = HPStrToVBStr(sHPInt.PbsIdClosed)
                        ms.PbsIdReleased = HPStrToVBStr(sHPInt.PbsIdReleased)
                        ms.PbsIdProcessed = HPStrToVBStr(sHPInt.PbsIdProcessed)
                        ms.PbsIdRfu1 = HPStrToVBStr(sHPInt.PbsIdRfu1)
                End Select
                ' Only the new instance is returned. Besides that instance, the only values the
                ' call leaves behind are in the shared layout member it parsed into.
                Return ms
            Catch ex As Exception
                ' A failure in parsing or in any column conversion first shows a message box and
                ' then surfaces as an ApplicationException. The original exception is not attached
                ' as InnerException; only its message and stack trace are carried as text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function 'FromString
    
        ''' <summary>
        ''' Serializes through the AsString overload that takes DataFormatString. The obj argument
        ''' is not read, so the text always describes this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Parses through the public FromString and returns the new structure boxed as
        ''' IMasterfileRetriever. Because boxing a structure copies it, the caller's object is
        ''' separate from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

#End Region

    End Structure 'D_PAY_BATCH_SITE
#End Region

End Class
