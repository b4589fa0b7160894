' Converts one record between fixed-width text and the D_REQ_APP_ROUTE structure, and exposes this
' through imasterfileretriever as StringToObject and ObjectToString. Two private layouts describe
' the record. HPStruct is 146 characters, with every field at a fixed offset. QDBIStruct is 143
' characters, with wider district, year, date and audit fields and no zero or district-copy
' fields. The public FromString picks a layout by format name, marshals the text into that layout
' through unmanaged memory, and keeps the parsed layout in sHPInt or sQDBIInt. It then copies each
' field through a QSSHPNET converter into a new D_REQ_APP_ROUTE. Every Try block here shows a
' failure in a message box and rethrows it as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Structure D_REQ_APP_ROUTE
        Implements imasterfileretriever

        '*********************************************************************************************
        'List of database fields
        '*********************************************************************************************

        '********************************************************************************************************
        'Begin fixed length string structure declaration
        '********************************************************************************************************
        Private Structure HPStruct

            ''' <summary>
            ''' The fields map the 146-character HP record purely by declaration order, so
            ''' inserting, removing or resizing one shifts every field after it. Offsets run from 0:
            ''' RqarRefDist 0-1, RqarPrNo 16-21, RqarQueue 32-43, RqarStatus 60-61, RqarDate 62-65,
            ''' RqarUser 68-83, RqarRule 94-105, RqarAuditId 142-145.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarPrRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend RqarPrRefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarRefZero() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend RqarPrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarZero() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSeries() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSuffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarDiQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarReferred() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarReferredRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarDiRefQ() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarRefQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarStatus() As Char
            ''' <summary>
            ''' This field is only 4 characters here, against 8 in QDBIStruct, and the public
            ''' FromString decodes it with COMPToVBDate rather than HPUnsignedNumToVBDate.
            ''' RqarAuditDate and RqarAuditTime below follow the same pattern.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqarDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarDiUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend RqarUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarPoAssign() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend RqarMiscFlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarRefSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarDiRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarPoAsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend RqarPoAsnNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend RqarPoAsnUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend RqarRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqarAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqarAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqarAuditId() As Char

            '********************************************************************************************************
            'Begin FromString method
            '  Allows structure to derive itself from a fixed length string.
            '********************************************************************************************************
            Friend Function FromString(ByVal str As System.String) As D_REQ_APP_ROUTE.HPStruct
                Try
                    Dim sizeOfStruct As Int32 = Marshal.SizeOf(Me)
                    ' A Nothing input is passed on without padding. Input longer than the record
                    ' is not cut, but only its first 146 bytes are read into the fields.
                    ' StringToHGlobalAnsi returns an unmanaged copy that this method must release
                    ' itself.
                    Dim intPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOfStruct)))
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes from the buffer, so a shorter
                    ' input is first padded with spaces to the full record width of 146
                    ' characters. Fields are taken by position, so a record shifted by one
                    ' character misreads every field after it.
                    Dim oTemp As Object = Marshal.PtrToStructure(intPtr, Me.GetType)
                    Dim layout As D_REQ_APP_ROUTE.HPStruct
                    ' When PtrToStructure produces no object, as can happen for a Nothing input,
                    ' the method returns a default HPStruct instead. All of its arrays are then
                    ' Nothing rather than blank.
                    If oTemp Is Nothing Then
                        layout = New D_REQ_APP_ROUTE.HPStruct
                    Else
                        layout = DirectCast(oTemp, D_REQ_APP_ROUTE.HPStruct)
                    End If
                    ' PtrToStructure has already copied the characters into managed arrays, so the
                    ' unmanaged buffer can be released without affecting the returned value.
                    Dim result As D_REQ_APP_ROUTE.HPStruct = layout
                    Marshal.FreeHGlobal(intPtr)
                    Return result

                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    ' The original exception is not attached as an inner exception. Callers get
                    ' only its message and stack trace as text. When the public FromString catches
                    ' this, it wraps it again and shows a second message box.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try

            End Function
            '********************************************************************************************************
            'End FromString method
            '********************************************************************************************************

            '********************************************************************************************************
            'Begin StringToByteArray function
            '   Returns a copy of a string as a byte array.
            '********************************************************************************************************
            Private Shared Function StringToByteArray(ByVal str As System.String) As Byte()

                ' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so "AB"
                ' becomes the four bytes 65, 0, 66, 0. That is twice the length of the
                ' one-byte-per-character record.
                Dim encoding As New System.Text.UnicodeEncoding()

                Try
                    'encode returns a byte array
                    Return encoding.GetBytes(str)
                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try

            End Function
            '********************************************************************************************************
            'End StringToByteArray function
            '********************************************************************************************************

            '********************************************************************************************************
            'Begin ByteArrayToString function
            '  Returns a copy of a byteArray as a string.
            '********************************************************************************************************
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The length used for a missing array is the HP record width, 146, taken from
                    ' sHPInt's layout.
                    Dim size As Int32 = Marshal.SizeOf(sHPInt)
                    Dim length As Char
                    ' A Nothing array becomes a blank record of 146 spaces rather than an empty
                    ' string, so callers still receive full fixed-width text.
                    If byteArray Is Nothing Then
                        length = CChar(Space(1))
                        Return New String(length, size)
                    Else
                        Dim str As New System.Text.StringBuilder()
                        ' Each byte becomes exactly one character, so a 146-byte buffer gives a
                        ' 146-character string. For example, the bytes 65, 66 give "AB". Chr maps
                        ' bytes above 127 through the current code page.
                        For Each b As Byte In byteArray
                            str.Append(Chr(b))
                        Next
                        Return str.ToString
                    End If

                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try
            End Function
            '********************************************************************************************************
            'End ByteArrayToString function
            '********************************************************************************************************

            '******************************************************************************************************
            'Begin AsString function
            '******************************************************************************************************
            Friend Function AsString() As String
                Try
                    ' The structure is written into a buffer of its marshalled size and copied
                    ' back out as raw bytes, so the text keeps every field at the same offset that
                    ' FromString reads from.
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As System.IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr lays out each char array at its declared width, producing
                        ' the same bytes that FromString would parse back.
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, size)
                    Finally
                        ' The Finally block releases the unmanaged buffer even when the write or
                        ' copy throws.
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    'Return the temp string.
                    Return ByteArrayToString(byteArray)
                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try
            End Function
            '******************************************************************************************************
            'End AsString function
            '******************************************************************************************************
        End Structure
        '********************************************************************************************************
        'End fixed length string structure declaration
        '********************************************************************************************************

        '********************************************************************************************************
        'Begin quick database interface structure declaration
        '********************************************************************************************************
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' This layout is 143 characters, with offsets from 0: RqarRefDist 0-2, RqarPrRefYear
            ''' 3-6, RqarPrRefNo 7-12, RqarQueue 19-30, RqarDate 47-54, RqarUser 55-70, RqarRule
            ''' 79-90, RqarAuditDate 119-126, RqarAuditTime 127-134, RqarAuditId 135-142. It has no
            ''' RqarRefZero, RqarZero or district-copy fields, so those values must be derived or
            ''' left empty.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend RqarRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqarPrRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend RqarPrRefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSeries() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarSuffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarReferred() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarReferredRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarRefQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarStatus() As Char
            ''' <summary>
            ''' Eight characters here, where HPStruct has 4, because the public FromString decodes
            ''' QDBI dates with HPUnsignedNumToVBDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqarDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend RqarUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarPoAssign() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend RqarMiscFlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqarRefSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqarRule() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqarPoAsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend RqarPoAsnNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend RqarPoAsnUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend RqarRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqarAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqarAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqarAuditId() As Char

            '********************************************************************************************************
            'Begin FromString method
            '  Allows structure to derive itself from a fixed length string.
            '********************************************************************************************************
            Friend Function FromString(ByVal str As System.String) As D_REQ_APP_ROUTE.QDBIStruct
                Try
                    Dim sizeOfStruct As Int32 = Marshal.SizeOf(Me)
                    ' As with HPStruct, a Nothing input goes through unpadded. Input longer than
                    ' 143 characters is not cut, but only its first 143 bytes are read.
                    Dim intPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOfStruct)))
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes, so a shorter input is first
                    ' padded with spaces to the 143 characters of this layout. A shift of one
                    ' character misreads every later field.
                    Dim oTemp As Object = Marshal.PtrToStructure(intPtr, Me.GetType)
                    Dim layout As D_REQ_APP_ROUTE.QDBIStruct
                    ' When PtrToStructure returns no object, a default QDBIStruct whose arrays are
                    ' Nothing is used.
                    If oTemp Is Nothing Then
                        layout = New D_REQ_APP_ROUTE.QDBIStruct
                    Else
                        layout = DirectCast(oTemp, D_REQ_APP_ROUTE.QDBIStruct)
                    End If
                    Dim result As D_REQ_APP_ROUTE.QDBIStruct = layout
                    ' The fields were already copied into managed arrays, so freeing the buffer
                    ' here leaves the result intact.
                    Marshal.FreeHGlobal(intPtr)
                    Return result
                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try

            End Function
            '********************************************************************************************************
            'End FromString method
            '********************************************************************************************************

            '******************************************************************************************************
            'Begin AsString function
            '******************************************************************************************************
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As System.IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes the 143-character QDBI layout into the buffer so that the copied
                        ' bytes keep QDBI offsets, not HP offsets.
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    'Return the temp string.
                    Return ByteArrayToString(byteArray)
                Catch eX As System.Exception
                    'log exception and exit
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                End Try
            End Function
            '******************************************************************************************************
            'End AsString function
            '******************************************************************************************************
        End Structure
        '********************************************************************************************************
        'End quick database interface structure declaration
        '********************************************************************************************************

        '******************************************************************************************************
        'Begin function converting from master DB string to D_REQ_APP_ROUTE structure
        '******************************************************************************************************
        Public Function FromString(ByVal str As System.String, ByVal DataFormatString As System.String) As D_REQ_APP_ROUTE
            ' Builds a fresh D_REQ_APP_ROUTE from text. Me's field values are not read. The only
            ' state changed is sQDBIInt or sHPInt, which is overwritten with the parsed layout on
            ' every call.
            Try
                Dim f As New D_REQ_APP_ROUTE
                ' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI layout.
                ' Any other value, including an empty one, falls through to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt serves only to supply the layout type. The method then reads
                        ' its fields back out of the stored result.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBI holds the district in 3 characters where the HP field has 2. It
                        ' goes through DeflateString with 2, "0" and True.
                        f.RqarRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        f.RqarPrRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RqarPrRefYear), "XX")
                        f.RqarPrRefNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPrRefNo))
                        ' QDBI has no separate RqarDiNo. It is filled from RqarRefDist through the
                        ' same DeflateString call, as are RqarDiQueue, RqarDiRefQ, RqarDiUser and
                        ' RqarDiRule below. All six therefore end up with the same value.
                        f.RqarDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        ' RqarYrNo repeats RqarPrRefYear, and RqarPrNo repeats RqarPrRefNo.
                        ' QDBIStruct has no fields of its own for them. RqarRefZero and RqarZero
                        ' are never set on this path and keep their defaults from New.
                        f.RqarYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RqarPrRefYear), "XX")
                        f.RqarPrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPrRefNo))
                        f.RqarSeries = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarSeries))
                        f.RqarSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarSeq))
                        f.RqarSuffix = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarSuffix))
                        f.RqarDiQueue = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        f.RqarQueue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarQueue))
                        f.RqarReferred = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarReferred))
                        f.RqarReferredRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarReferredRfu))
                        f.RqarDiRefQ = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        f.RqarRefQueue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarRefQueue))
                        f.RqarStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarStatus))
                        ' The 8-character QDBI date goes through HPUnsignedNumToVBDate.
                        ' RqarAuditDate below is decoded the same way.
                        f.RqarDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqarDate))
                        f.RqarDiUser = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        f.RqarUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarUser))
                        f.RqarPoAssign = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPoAssign))
                        f.RqarMiscFlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarMiscFlagRfu))
                        f.RqarRefSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarRefSeq))
                        f.RqarDiRule = QSSHPNET.DeflateString(New String(sQDBIInt.RqarRefDist), 2, "0", True)
                        f.RqarRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarRule))
                        f.RqarPoAsnFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPoAsnFlag))
                        f.RqarPoAsnNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPoAsnNo))
                        f.RqarPoAsnUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarPoAsnUser))
                        f.RqarRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarRfu))
                        f.RqarAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqarAuditDate))
                        ' The audit time is decoded with HPUnsignedNumToVar and then forced to
                        ' Integer by CInt. A value outside the Int32 range raises
                        ' OverflowException, which the Catch below reports.
                        f.RqarAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqarAuditTime), 0))
                        f.RqarAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqarAuditId))

                    Case Else
                        ' The HP layout carries every field, so each one is read from its own
                        ' position. Nothing is duplicated, unlike the QDBI branch.
                        sHPInt = sHPInt.FromString(str)
                        f.RqarRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRefDist))
                        f.RqarPrRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPrRefYear))
                        f.RqarPrRefNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPrRefNo))
                        f.RqarRefZero = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRefZero))
                        f.RqarDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarDiNo))
                        f.RqarYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarYrNo))
                        f.RqarPrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPrNo))
                        f.RqarZero = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarZero))
                        f.RqarSeries = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarSeries))
                        f.RqarSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarSeq))
                        f.RqarSuffix = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarSuffix))
                        f.RqarDiQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarDiQueue))
                        f.RqarQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarQueue))
                        f.RqarReferred = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarReferred))
                        f.RqarReferredRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarReferredRfu))
                        f.RqarDiRefQ = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarDiRefQ))
                        f.RqarRefQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRefQueue))
                        f.RqarStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarStatus))
                        ' HP dates are 4 characters and are decoded with COMPToVBDate.
                        ' RqarAuditDate uses the same converter.
                        f.RqarDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqarDate))
                        f.RqarDiUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarDiUser))
                        f.RqarUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarUser))
                        f.RqarPoAssign = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPoAssign))
                        f.RqarMiscFlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarMiscFlagRfu))
                        f.RqarRefSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRefSeq))
                        f.RqarDiRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarDiRule))
                        f.RqarRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRule))
                        f.RqarPoAsnFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPoAsnFlag))
                        f.RqarPoAsnNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPoAsnNo))
                        f.RqarPoAsnUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarPoAsnUser))
                        f.RqarRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarRfu))
                        f.RqarAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqarAuditDate))
                        ' COMPToVar decodes the 4-character HP audit time before CInt narrows it.
                        ' An out-of-range value throws and is caught below.
                        f.RqarAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.RqarAuditTime), 0))
                        f.RqarAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqarAuditId))

                End Select
                ' The value is returned by assigning to the function name. The Try either reaches
                ' this line with f complete or throws, so a half-filled record is never returned.
                FromString = f

            Catch eX As System.Exception
                'log exception and exit
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
                ' A failure inside the nested FromString arrives here already wrapped and already
                ' shown once. It is wrapped again, so the user sees two message boxes.
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" + eX.Message.ToString + "<stacktrace>" + eX.StackTrace.ToString)
            End Try
        End Function
        '******************************************************************************************************
        'End function converting from master DB string to D_REQ_APP_ROUTE structure
        '******************************************************************************************************

        Public Function ObjectToString(ByVal obj As imasterfileretriever, ByVal DataFormatString As String) As String Implements imasterfileretriever.ObjectToString
            ' Serializes this structure's own values in the requested format. The obj argument is
            ' not read.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record built from the text, boxed as imasterfileretriever. The fields of
        ''' Me are left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As imasterfileretriever Implements imasterfileretriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
