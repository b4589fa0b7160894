' Converts records between typed .NET fields and fixed-width character text in two layouts, QDBI
' and HP, chosen by a format name. AsString converts each Dpc field with QSSHPNET helpers into a
' char-array slot of a shared private workspace structure, marshals that structure to unmanaged
' memory, and maps each byte back to one character. FromString runs the reverse path: the text is
' padded, marshaled into the workspace, and each slot is converted into a new D_PI_CHANGE_LOG. The
' QDBIStruct of D_PC_SCHEDULE gets the same text-to-structure and byte helpers. Every failure
' shows a message box and is rethrown as an ApplicationException.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure D_PC_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever


        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' A shorter str is first padded with spaces to this layout's size in characters,
            ''' because the ANSI buffer is sized to str, not to the structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' A str longer than the layout is copied whole into the buffer, but PtrToStructure
                ' reads only the first Marshal.SizeOf(Me) bytes, so the extra characters are
                ' ignored. The result is a new structure; Me is used only for its type and size.
                Try
                    ' Get the size needed for the structure.
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Allocate some memory to hold the data.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Copy the unmanaged memory into the structure.
                    Dim tmp As Object = Marshal.PtrToStructure(buffer, Me.GetType)

                    ' Free the memory we allocated.
                    Marshal.FreeHGlobal(buffer)

                    ' Return the struct.
                    Return CType(tmp, QDBIStruct)
                Catch e As Exception
                    ' Each catch in this file shows the message and stack trace in a box, then
                    ' throws an ApplicationException with the same text. The caught exception is
                    ' not attached as InnerException, so callers get only that text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


            ''' <summary>
            ''' Each byte becomes one character through Chr, so a 5-byte array gives a 5-character
            ''' string; bytes 128 to 255 map through the system ANSI code page. A Nothing array
            ''' yields spaces, as many as the marshaled size of the QDBI workspace.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim binaryDataLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), binaryDataLength)
                    Dim s As New StringBuilder

                    ' iterate through the received bytes, appending a character for each.
                    For Each b As Byte In byteArray
                        s.Append(Chr(CInt(b)))
                    Next b

                    ' return the combined text.
                    Return s.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" gives 4 bytes; it
            ''' is therefore not the inverse of ByteArrayToString, which reads one byte per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


        End Structure

    End Structure

    Partial Public Structure D_PI_CHANGE_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ' for internal use on this file
        Private Structure HPStruct
            ''' <summary>
            ''' Declaration order and SizeConst fix the HP record: 2+8+2+1+9+4+30+4+4+4 characters,
            ''' one byte each when marshaled. Reordering or resizing a field shifts every later
            ''' field and changes GetSize.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpcRecId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpcDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpcSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpcReasonCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DpcDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpcAuditTime() As Char

            ''' <summary>
            ''' Marshals the filled workspace into unmanaged memory of exactly the layout size,
            ''' copies that into a byte array of the same size, and turns it into one character per
            ''' byte. The result therefore has the layout length (68). The Finally frees the block
            ''' even if the copy fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim hPointer As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, hPointer, True)
                        Marshal.Copy(hPointer, byteArray, 0, size)

                    Finally
                        Marshal.FreeHGlobal(hPointer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is space-padded to the layout size. StringToHGlobalAnsi allocates
            ''' only str's length plus a terminator, and PtrToStructure reads the full layout size.
            ''' Characters outside the ANSI code page are converted before the fields are filled.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Nothing is passed on unpadded. A record longer than the layout is accepted, and
                ' only its first 68 bytes are read.
                Try
                    ' Get the size needed for the structure.
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Allocate some memory to hold the data.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Copy the unmanaged memory into the structure.
                    Dim tmp As Object = Marshal.PtrToStructure(buffer, Me.GetType)

                    ' Free the memory we allocated.
                    Marshal.FreeHGlobal(buffer)

                    ' Return the struct.
                    Return CType(tmp, HPStruct)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


            ''' <summary>
            ''' Same mapping as the QDBI helper. Here a Nothing array yields spaces matching the HP
            ''' workspace's marshaled size (68).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim binaryDataLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), binaryDataLength)
                    Dim s As New StringBuilder

                    ' iterate through the received bytes, appending a character for each.
                    For Each b As Byte In byteArray
                        s.Append(Chr(CInt(b)))
                    Next b

                    ' return the combined text.
                    Return s.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Dim members of a structure are Public. Tag, ExtraData and IsDirty live only in memory,
        ''' because neither layout has a slot for them.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Generic.Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim DpcDiNo As String
        Dim DpcRecId As Integer
        Dim DpcDiSsn As String
        ''' <summary>
        ''' AsString in QDBI writes neither DpcDiSsn nor DpcSsn0, and FromString from QDBI leaves
        ''' DpcSsn0 at 0. Only the HP layout carries the single-digit DpcSsn0.
        ''' </summary>
        Dim DpcSsn0 As Integer
        ''' <summary>
        ''' Integer is wide enough here. The 9-character field holds at most 999,999,999, below
        ''' Integer.MaxValue (2,147,483,647), and the 8-character DpcRecId and DpcAuditTime fit
        ''' likewise.
        ''' </summary>
        Dim DpcSsn As Integer
        Dim DpcReasonCode As String
        Dim DpcDescription As String
        Dim DpcAuditDate As Date
        Dim DpcAuditId As String
        Dim DpcAuditTime As Integer

        ' for internal use on this file
        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout is 3+8+9+4+30+8+8+8 characters. Against HP, DpcDiNo is one wider,
            ''' DpcDiSsn and DpcSsn0 have no slot, and the audit date, id and time are 8 wide
            ''' instead of 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DpcDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpcRecId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpcSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpcReasonCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DpcDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DpcAuditTime() As Char

        End Structure

        ''' <summary>
        ''' The argument is never read. A structure cannot declare a parameterless constructor, and
        ''' a default instance leaves Tag and ExtraData as Nothing, so this overload exists to
        ''' create them.
        ''' </summary>
        Public Sub New(ByVal dummy As String) ' constructor
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ' primary use is for helping the caller generically have access to the default layout size
        ' to set their own default size.
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString and FromString, this check trims and uppercases the name. "QDBI" in
            ' any case, "qdbi" included, returns the QDBI size (78); Nothing or any other value
            ' returns the HP size (68).
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf depends only on the field attributes, so it works on the shared
                    ' workspace before any AsString call has filled its arrays.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes the Dpc fields into one fixed-width record. The chosen layout's shared
        ''' workspace is filled field by field, and its own AsString then turns it into characters.
        ''' Every slot of the layout is assigned first, so nothing left from an earlier call reaches
        ''' the output.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The format name is trimmed and uppercased, so " qdbi " selects QDBI; Nothing, empty
            ' or any other name selects HP.
            Dim sTmp As String = Trim(UCase(DataFormatString))
            If sTmp = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string is padded to its field width before conversion, and a
                        ' Nothing string becomes spaces of that width. For example, DpcDiNo "7"
                        ' becomes "7  " here and "7 " in the HP branch.
                        If DpcDiNo IsNot Nothing Then
                            .DpcDiNo = CType(QSSHPNET.InflateString(DpcDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .DpcDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' The width argument of each numeric conversion equals the SizeConst of
                        ' its slot: 8 for DpcRecId and 9 for DpcSsn.
                        .DpcRecId = CType(QSSHPNET.VarToHPUnsignedNum(DpcRecId, 8, 0), Char())
                        .DpcSsn = CType(QSSHPNET.VarToHPUnsignedNum(DpcSsn, 9, 0), Char())
                        If DpcReasonCode IsNot Nothing Then
                            .DpcReasonCode = CType(QSSHPNET.VBStrToHPStr(DpcReasonCode.PadRight(4), 4), Char())
                        Else
                            .DpcReasonCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If DpcDescription IsNot Nothing Then
                            .DpcDescription = CType(QSSHPNET.VBStrToHPStr(DpcDescription.PadRight(30), 30), Char())
                        Else
                            .DpcDescription = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' QDBI stores date and time through the unsigned-number conversions, while
                        ' HP uses the COMP conversions, so the same Date gives different
                        ' characters in each layout.
                        .DpcAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DpcAuditDate), Char())
                        If DpcAuditId IsNot Nothing Then
                            ' The audit id is padded to 8 here and to 4 in HP, matching each
                            ' layout's slot width.
                            .DpcAuditId = CType(QSSHPNET.VBStrToHPStr(DpcAuditId.PadRight(8), 8), Char())
                        Else
                            .DpcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .DpcAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DpcAuditTime, 8, 0), Char())
                        ' The QDBI workspace's own AsString produces the marshaled record text
                        ' from the slots just filled.
                        Return sQDBIInt.AsString
                    End With
                Catch e As Exception
                    ' A failure inside the workspace's AsString has already shown its own box and
                    ' thrown. This catch then shows a second box and wraps that text again.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            Else
                Try
                    With sHPInt
                        If DpcDiNo IsNot Nothing Then
                            .DpcDiNo = CType(QSSHPNET.VBStrToHPStr(DpcDiNo.PadRight(2), 2), Char())
                        Else
                            .DpcDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .DpcRecId = CType(QSSHPNET.VarToHPUnsignedNum(DpcRecId, 8, 0), Char())
                        If DpcDiSsn IsNot Nothing Then
                            .DpcDiSsn = CType(QSSHPNET.VBStrToHPStr(DpcDiSsn.PadRight(2), 2), Char())
                        Else
                            .DpcDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' DpcSsn0 takes a width of 1, so it is written as a single character.
                        .DpcSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(DpcSsn0, 1, 0), Char())
                        .DpcSsn = CType(QSSHPNET.VarToHPUnsignedNum(DpcSsn, 9, 0), Char())
                        If DpcReasonCode IsNot Nothing Then
                            .DpcReasonCode = CType(QSSHPNET.VBStrToHPStr(DpcReasonCode.PadRight(4), 4), Char())
                        Else
                            .DpcReasonCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If DpcDescription IsNot Nothing Then
                            .DpcDescription = CType(QSSHPNET.VBStrToHPStr(DpcDescription.PadRight(30), 30), Char())
                        Else
                            .DpcDescription = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        .DpcAuditDate = CType(QSSHPNET.VBDateToCOMP(DpcAuditDate), Char())
                        If DpcAuditId IsNot Nothing Then
                            .DpcAuditId = CType(QSSHPNET.VBStrToHPStr(DpcAuditId.PadRight(4), 4), Char())
                        Else
                            .DpcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .DpcAuditTime = CType(QSSHPNET.VarToCOMP(DpcAuditTime, 8, 0), Char())
                        ' HPStruct.AsString marshals the 68-character HP record.
                        Return sHPInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw (New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End If
        End Function


        ''' <summary>
        ''' Builds and returns a new value rather than changing Me, so the caller must use the
        ''' result. The record is first parsed into the layout's shared workspace, then each slot is
        ''' converted back into its typed field. Fields the layout lacks keep their defaults, and
        ''' Tag and ExtraData come fresh from the constructor.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PI_CHANGE_LOG
            Try
                ' vbNullString is only the dummy argument. Calling this constructor instead of
                ' using a default value is what creates Tag and ExtraData.
                Dim ReturnThis As New D_PI_CHANGE_LOG(vbNullString)
                Dim sTmp As String = Trim(UCase(DataFormatString))
                If sTmp = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ReturnThis.DpcDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DpcDiNo), 2, "0", True)
                    ' CInt throws OverflowException if a converted value exceeds Integer range;
                    ' the catch below wraps that like any other failure.
                    ReturnThis.DpcRecId = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DpcRecId), 0))
                    ReturnThis.DpcDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DpcDiNo), 2, "0", True)
                    ReturnThis.DpcSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DpcSsn), 0))
                    ReturnThis.DpcReasonCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpcReasonCode))
                    ReturnThis.DpcDescription = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpcDescription))
                    ReturnThis.DpcAuditDate = CType(QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DpcAuditDate)), Date)
                    ReturnThis.DpcAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpcAuditId))
                    ReturnThis.DpcAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DpcAuditTime), 0))
                Else
                    ' The same format test as in AsString picks the layout, so a record must be
                    ' read under the name it was written with. A 78-character QDBI record read as
                    ' HP fills the 68-character layout from its first 68 characters.
                    sHPInt = sHPInt.FromString(str)
                    ReturnThis.DpcDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpcDiNo))
                    ReturnThis.DpcRecId = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpcRecId), 0))
                    ReturnThis.DpcDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpcDiSsn))
                    ReturnThis.DpcSsn0 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpcSsn0), 0))
                    ReturnThis.DpcSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpcSsn), 0))
                    ReturnThis.DpcReasonCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpcReasonCode))
                    ReturnThis.DpcDescription = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpcDescription))
                    ' Date and time are read with the COMP conversions, mirroring the HP branch of
                    ' AsString.
                    ReturnThis.DpcAuditDate = CType(QSSHPNET.COMPToVBDate(New String(sHPInt.DpcAuditDate)), Date)
                    ReturnThis.DpcAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpcAuditId))
                    ReturnThis.DpcAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.DpcAuditTime), 0))
                End If
                Return ReturnThis
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw (New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Both workspaces are shared by every instance and every call. AsString and FromString
        ''' fill and use them within a single call, and GetSize reads only their marshaled sizes.
        ''' </summary>
        Private Shared sQDBIInt As D_PI_CHANGE_LOG.QDBIStruct = CType(Nothing, D_PI_CHANGE_LOG.QDBIStruct) ' for use by Property methods as workspace so all variables not on the stack
        Private Shared sHPInt As D_PI_CHANGE_LOG.HPStruct = CType(Nothing, D_PI_CHANGE_LOG.HPStruct) ' for use by Property methods as workspace so all variables not on the stack


        ' Alternate name methods.  The following allows you to call the AsString and FromString
        ' functions with any name you want. Most helpful if using as an interface...
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used, and the record always comes from Me.
            Return AsString(DataFormatString)
        End Function


        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns the new structure boxed as IMasterfileRetriever; like FromString, it leaves
            ' Me unchanged.
            Return FromString(str, DataFormatString)
        End Function


    End Structure

End Class
