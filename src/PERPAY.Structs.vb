' Converts TXCASTRS records between fixed-width text and typed fields, using one of two layouts
' picked by a format string: "QDBI", or the HP layout for any other value. FromString hands the
' raw text to a private layout structure. That structure's FromString copies the text into
' unmanaged memory and marshals it into fixed-size Char arrays, and each array then goes through a
' converter into the matching public field. The two private structures define the layouts in
' declaration order (106 characters for HP, 154 for QDBI), and their AsString methods marshal the
' other way, back to text. TXCIT36 follows the same pattern with its own shared layout instances
' and a constructor that creates its tag, extra-data dictionary and ten-slot arrays.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure TXCASTRS
        Implements IMasterfileRetriever
#Region " Structure Definition "
#End Region
        ''' <summary>
        ''' Builds a new TXCASTRS from one raw record and leaves the current value unchanged. The
        ''' record is first parsed into the matching layout field, so that field holds the last
        ''' record parsed in that format. Each Char array then becomes a String and is decoded by a
        ''' converter chosen per field and per format. Any failure shows a message box and then
        ''' throws an ApplicationException whose text carries the original message and stack trace.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXCASTRS
            Try
                ' Uses the one-argument constructor because a Visual Basic structure cannot
                ' declare a parameterless one. The argument is only a placeholder.
                Dim rv As New TXCASTRS(Nothing)
                ' The format is upper-cased and trimmed, so "qdbi " also selects the QDBI layout.
                ' Anything else, including an empty format, falls through to the HP branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses the record with the QDBI layout, where the three leading fields
                        ' take 8 characters each. The comment therefore sits at characters 24 to
                        ' 53.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout dates are 8 unsigned numeric characters, while the HP
                        ' branch reads a 4-character COMP value for each date.
                        rv.TxcastrsEffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxcastrsEffDate))
                        rv.TxcastrsAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxcastrsAuditDate))
                        rv.TxcastrsAuditId = HPStrToVBStr(New String(sQDBIInt.TxcastrsAuditId))
                        rv.TxcastrsComment = HPStrToVBStr(New String(sQDBIInt.TxcastrsComment))
                        ' Rate fields pass 6 to the converter and the two max fields pass 2, so
                        ' the scale handed over differs by field. Changing one of these numbers
                        ' changes how that field is decoded.
                        rv.TxcastrsEeRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsEeRate), 6)
                        rv.TxcastrsErRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsErRate), 6)
                        rv.TxcastrsRwRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsRwRate), 6)
                        rv.TxcastrsVersionFlag = HPStrToVBStr(New String(sQDBIInt.TxcastrsVersionFlag))
                        rv.TxcastrsEoRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsEoRate), 6)
                        rv.TxcastrsNewEeRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewEeRate), 6)
                        rv.TxcastrsNewErRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewErRate), 6)
                        rv.TxcastrsNewRwRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewRwRate), 6)
                        rv.TxcastrsNewEoRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewEoRate), 6)
                        ' The max fields use the signed QDBI converter, while every rate in this
                        ' branch uses the unsigned one.
                        rv.TxcastrsNewEeMax = QDBISignedNumToVar(New String(sQDBIInt.TxcastrsNewEeMax), 2)
                        rv.TxcastrsNewErMax = QDBISignedNumToVar(New String(sQDBIInt.TxcastrsNewErMax), 2)
                        rv.TxcastrsDbsEeRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsDbsEeRate), 6)
                        rv.TxcastrsDbsErRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsDbsErRate), 6)
                        rv.TxcastrsNewDbsEeRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewDbsEeRate), 6)
                        rv.TxcastrsNewDbsErRate = HPUnsignedNumToVar(New String(sQDBIInt.TxcastrsNewDbsErRate), 6)
                    Case Else
                        ' Parses the record with the HP layout, where the leading fields are 4
                        ' characters each. The comment therefore sits at characters 12 to 41.
                        sHPInt = sHPInt.FromString(str)
                        rv.TxcastrsEffDate = COMPToVBDate(New String(sHPInt.TxcastrsEffDate))
                        rv.TxcastrsAuditDate = COMPToVBDate(New String(sHPInt.TxcastrsAuditDate))
                        rv.TxcastrsAuditId = HPStrToVBStr(New String(sHPInt.TxcastrsAuditId))
                        rv.TxcastrsComment = HPStrToVBStr(New String(sHPInt.TxcastrsComment))
                        rv.TxcastrsEeRate = COMPToVar(New String(sHPInt.TxcastrsEeRate), 6)
                        rv.TxcastrsErRate = COMPToVar(New String(sHPInt.TxcastrsErRate), 6)
                        rv.TxcastrsRwRate = COMPToVar(New String(sHPInt.TxcastrsRwRate), 6)
                        rv.TxcastrsVersionFlag = HPStrToVBStr(New String(sHPInt.TxcastrsVersionFlag))
                        rv.TxcastrsEoRate = COMPToVar(New String(sHPInt.TxcastrsEoRate), 6)
                        rv.TxcastrsNewEeRate = COMPToVar(New String(sHPInt.TxcastrsNewEeRate), 6)
                        rv.TxcastrsNewErRate = COMPToVar(New String(sHPInt.TxcastrsNewErRate), 6)
                        rv.TxcastrsNewRwRate = COMPToVar(New String(sHPInt.TxcastrsNewRwRate), 6)
                        rv.TxcastrsNewEoRate = COMPToVar(New String(sHPInt.TxcastrsNewEoRate), 6)
                        ' The two max fields are 6-character packed values, decoded with 9 and 2
                        ' as extra arguments; all other HP numbers go through COMPToVar.
                        rv.TxcastrsNewEeMax = COMP3ToVar(New String(sHPInt.TxcastrsNewEeMax), 9, 2)
                        rv.TxcastrsNewErMax = COMP3ToVar(New String(sHPInt.TxcastrsNewErMax), 9, 2)
                        rv.TxcastrsDbsEeRate = COMPToVar(New String(sHPInt.TxcastrsDbsEeRate), 6)
                        rv.TxcastrsDbsErRate = COMPToVar(New String(sHPInt.TxcastrsDbsErRate), 6)
                        rv.TxcastrsNewDbsEeRate = COMPToVar(New String(sHPInt.TxcastrsNewDbsEeRate), 6)
                        rv.TxcastrsNewDbsErRate = COMPToVar(New String(sHPInt.TxcastrsNewDbsErRate), 6)
                End Select
                Return rv
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this value in the given format by delegating to AsString. The result is the
        ''' text form used by the IMasterfileRetriever contract.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new value parsed from str, boxed as the interface. The instance it is called
        ''' on is not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region " Private Structures "
        ''' <summary>
        ''' Describes the HP record layout: nineteen Char arrays whose SizeConst values add up to
        ''' 106 single-byte characters. Their order sets each field's offset, so inserting or
        ''' reordering a field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Each array must hold exactly SizeConst characters when it is marshaled back to text;
            ''' a length mismatch makes StructureToPtr throw.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsEffDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsAuditId() As Char
            ''' <summary>
            ''' The 30-character comment is the widest field and is the same width in both layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend TxcastrsComment() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsRwRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsVersionFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsEoRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewRwRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewEoRate() As Char
            ''' <summary>
            ''' The two max fields are 6 characters wide. With every field before them 4 characters
            ''' except the 30-character comment, they sit at offsets 78 and 84.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewEeMax() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewErMax() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsDbsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsDbsErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewDbsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsNewDbsErRate() As Char
            ''' <summary>
            ''' Serializes the layout to text. It marshals the structure into freshly allocated
            ''' unmanaged memory, copies those bytes into a managed array, and frees the memory in
            ''' the Finally block, even when the copy fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' One byte per character, because the Char arrays marshal as single-byte
                    ' characters.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim unmanagedPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structSize)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, unmanagedPointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(unmanagedPointer, byteArray, 0, structSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(unmanagedPointer)
                    End Try

                    ' Yields one character per byte, so the result is 106 characters long.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses text into a new HPStruct, with this instance serving only as the type and
            ''' size template. A Nothing string is passed on unpadded. A string longer than 106
            ''' characters is not cut, but only its first 106 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim intPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure reads SizeOf bytes, 106 here, from the copied buffer, so a
                    ' shorter string was padded with spaces to a full record above. It copies the
                    ' fields into new arrays, which is why the buffer can be freed on the next
                    ' line.
                    Dim rv As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(intPtr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(intPtr)
                    Return rv
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ' utility function - places contents of a byte array into a string, one character at a time
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is taken from the shared HP template and is only used when no bytes
                    ' are given.
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' With no bytes the result is a blank record of 106 spaces.
                        Return New String(CChar(Space(1)), structSize)
                    End If
                    Dim rv As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte back to a character through the ANSI code page,
                        ' mirroring the StringToHGlobalAnsi call in FromString.
                        rv += Chr(b).ToString
                    Next
                    Return rv
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 uses two bytes per character, so a 106-character record would give
                    ' 212 bytes, unlike the one-byte ANSI path used by AsString and FromString.
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Describes the QDBI record layout. It has the same fields in the same order as HPStruct,
        ''' but wider ones: 8-character dates and id, 6-character rates and 12-character max fields,
        ''' adding up to 154 characters.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Both dates and the audit id are 8 characters wide, which puts the comment at offset
            ''' 24.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcastrsEffDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcastrsAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcastrsAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend TxcastrsComment() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsRwRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcastrsVersionFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsEoRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewRwRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewEoRate() As Char
            ''' <summary>
            ''' The two max fields sit at offsets 106 and 118, after 54 characters of leading text
            ''' and nine 4- or 6-character fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcastrsNewEeMax() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcastrsNewErMax() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsDbsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsDbsErRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewDbsEeRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcastrsNewDbsErRate() As Char
            ''' <summary>
            ''' Works like HPStruct.AsString, but the copy is 154 bytes long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim unmanagedPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structSize)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, unmanagedPointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(unmanagedPointer, byteArray, 0, structSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(unmanagedPointer)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works like HPStruct.FromString with a 154-byte record. A longer string keeps its
            ''' extra characters, but only the first 154 bytes are marshaled.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim intPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' This reads 154 bytes from the buffer, so a shorter record was padded with
                    ' spaces to 154 characters.
                    Dim rv As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(intPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(intPtr)
                    Return rv
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ' utility function - places contents of a byte array into a string, one character at a time
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size comes from the shared QDBI template, so a Nothing byte array gives
                    ' 154 spaces.
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structSize)
                    End If
                    Dim rv As String = ""
                    For Each b As Byte In byteArray
                        ' Builds the text one byte at a time through Chr, matching the ANSI copy
                        ' that FromString reads from.
                        rv += Chr(b).ToString
                    Next
                    Return rv
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces two bytes per character, so its output is twice the length of the
                    ' record text.
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCASTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure
    Partial Public Structure TXCIT36
        Implements IMasterfileRetriever
#Region " Structure Definition "
        ''' <summary>
        ''' Caller-defined data that travels with the record. The constructor sets it to a new
        ''' Object.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' A dictionary for values outside the record layout. It is created by the constructor and
        ''' stays Nothing if the structure is declared without New.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region
        ''' <summary>
        ''' A single layout instance shared by every TXCIT36 value. It serves as the size template
        ''' and as the target that the parse functions call FromString on.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' The dummy argument is ignored and exists only because a structure cannot have a
        ''' parameterless constructor. Calling it is what creates the dictionary and arrays; a
        ''' default-initialised TXCIT36 has them all as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New String(9) {} gives ten elements, indexed 0 to 9, each Nothing until it is
            ' assigned.
            Txcit36W4Cc = New String(9) {}
            Txcit36W4Name = New String(9) {}
            ' Tax percentages are held as Object, so each of the ten slots can take whatever
            ' numeric value a converter returns.
            Txcit36TaxPct = New Object(9) {}
            Txcit36TaxRule = New String(9) {}
        End Sub

    End Structure

End Class
