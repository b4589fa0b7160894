' Converts a purchase-order-type record between its managed members and a fixed-width character
' string in one of two host layouts, picked by a format selector: "QDBI" picks the 63-character
' QDBIStruct layout, and any other selector picks the 50-character HPStruct layout. On the way
' out, the public AsString passes each member through a QSSHPNET routine into the char arrays of
' the matching private struct. That struct then marshals itself to unmanaged memory and reads the
' bytes back as one string. On the way in, FromString marshals the padded string into the struct
' and turns each char array back into a member of a new M_PO_TYPE. ObjectToString and
' StringToObject expose these same two paths through IMasterfileRetriever, and both paths go
' through the sHPInt and sQDBIInt members.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "Current"

#Region "Structures"

#Region "M_PO_TYPE Structure"

    Partial Public Structure M_PO_TYPE 'GLDSYS
        Implements IMasterfileRetriever

        ' Declare Members
        Public PotDist As String
        Public PotType As String
        ''' <summary>
        ''' PotDesc is 30 characters wide in both layouts. A value that is Nothing is written as 30
        ''' spaces, and a shorter value is right-padded with spaces to 30 characters before
        ''' conversion.
        ''' </summary>
        Public PotDesc As String
        ''' <summary>
        ''' The four one-character flags, PotBlanket through PotFlag4Rfu, are one character wide in
        ''' both layouts. PadRight only ever lengthens a string, so a longer value reaches
        ''' VBStrToHPStr at full length, together with the width 1.
        ''' </summary>
        Public PotBlanket As String
        Public PotReqContract As String
        Public PotReqReceiving As String
        Public PotFlag4Rfu As String
        ''' <summary>
        ''' PotAuditDate and PotAuditTime are value types, so AsString converts them without a
        ''' Nothing check. An unset date goes out as the DateTime default, and an unset time goes
        ''' out as 0.
        ''' </summary>
        Public PotAuditDate As DateTime
        ''' <summary>
        ''' PotAuditId takes 4 characters in the HP layout and 8 in QDBI, so an ID that fits QDBI
        ''' may be handled with a different width when it is sent in HP form.
        ''' </summary>
        Public PotAuditId As String
        Public PotAuditTime As Integer

        ' Declare Private Internal Interface to Progress 4GL
        ' Progress 4GL Structure Declaration
        ' Record Key: "k_PO_TYPE" --> PotType
        Private Structure HPStruct

            ''' <summary>
            ''' HP layout, one byte per character in field order: PotDist 0-1, PotType 2-3, PotDesc
            ''' 4-33, the four flags 34-37, PotAuditDate 38-41, PotAuditId 42-45 and PotAuditTime
            ''' 46-49. That totals 50, the SizeOf value that AsString and FromString rely on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)>
            Friend PotDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)>
            Friend PotType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)>
            Friend PotDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotBlanket() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotReqContract() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotReqReceiving() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotFlag4Rfu() As Char
            ''' <summary>
            ''' The three audit fields take four characters each here, half their QDBI width. The
            ''' public methods fill and read them with the COMP routines, not the unsigned-number
            ''' ones.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend PotAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend PotAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend PotAuditTime() As Char

            ''' <summary>
            ''' Copies the struct byte for byte. StructureToPtr lays the char arrays out into a
            ''' block of SizeOf(Me) bytes, Marshal.Copy reads that block into bytearray, and
            ''' ByteArrayToString turns each byte into one character. The result therefore has
            ''' SizeOf(Me) characters, 50 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Size of each structure in bytes
                    Dim hostStructSize As Integer =
                        Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Byte array for the structure
                    Dim bytearray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' Allocate struct on hglobal
                    Dim pstruct As IntPtr = Marshal.AllocHGlobal(hostStructSize)
                    ' Create structure to prepare raw memory
                    Try
                        Marshal.StructureToPtr(Me, pstruct, True)
                        ' Copy from Hglobal to byte array
                        Marshal.Copy(pstruct, bytearray, 0, hostStructSize)
                        ' Free  Hglobal
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(pstruct)
                    End Try
                    'Pass to interal function
                    Return (ByteArrayToString(bytearray))
                Catch ex As Exception
                    ' Each failure first shows a modal message box, then throws
                    ' ApplicationException whose text holds the original message and stack trace.
                    ' The public AsString wraps this call in its own handler, so one failure here
                    ' yields two dialogs and two nested messages.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) _
            As HPStruct
                Try
                    ' Size of each structure in bytes
                    Dim hostStructSize As Integer
                    hostStructSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the struct size (50 here),
                    ' because PtrToStructure reads that many bytes from the ANSI buffer;
                    ' characters beyond that are not read.
                    Dim pstruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(hostStructSize)))
                    ' PtrToStructure fills each char array with the next SizeConst bytes of the
                    ' ANSI buffer in field order. For example, bytes 2-3 of the padded string
                    ' become PotType.
                    Dim ms As HPStruct = CType(Marshal.PtrToStructure(pstruct, Me.GetType), HPStruct)
                    ' The unmanaged buffer is freed once PtrToStructure has copied it into managed
                    ' arrays, so ms no longer depends on it.
                    Marshal.FreeHGlobal(pstruct)
                    Return ms
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, which follows the current ANSI code page
            ''' for bytes above 127, so the string length equals the byte count. A Nothing array
            ''' instead yields spaces as long as the HP struct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Create string from byte array
                    Dim lengthOfStructInHpFormat As Integer
                    ' This length is used only for the Nothing case. It is taken from sHPInt,
                    ' which has this same HPStruct layout.
                    lengthOfStructInHpFormat = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), lengthOfStructInHpFormat)
                    End If
                    Dim currentString As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        currentString.Append(Chr(b))
                    Next b
                    Return currentString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two little-endian bytes per character, so "AB"
                    ' becomes four bytes. That is not the one-byte-per-character form that
                    ' ByteArrayToString reads.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        'declare variable of the above type

        ' Declare Private Internal Interface to Progress 4GL
        ' Progress 4GL Structure Declaration
        ' Record Key: "k_PO_TYPE" --> PotType
        Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI layout: PotDist 0-2, PotType 3-4, PotDesc 5-34, the flags 35-38, PotAuditDate
            ''' 39-46, PotAuditId 47-54 and PotAuditTime 55-62. That totals 63, the size FromString
            ''' pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=3)>
            Friend PotDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)>
            Friend PotType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)>
            Friend PotDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotBlanket() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotReqContract() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotReqReceiving() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=1)>
            Friend PotFlag4Rfu() As Char
            ''' <summary>
            ''' The audit fields are eight characters each here, compared with four in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend PotAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend PotAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend PotAuditTime() As Char

            ''' <summary>
            ''' Uses the same byte-for-byte marshalling as HPStruct.AsString, giving a 63-character
            ''' string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Size of each structure in bytes
                    Dim hostStructSize As Integer =
                        Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Byte array for the structure
                    Dim bytearray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' Allocate struct on hglobal
                    Dim pstruct As IntPtr = Marshal.AllocHGlobal(hostStructSize)
                    ' Create structure to prepare raw memory
                    Try
                        Marshal.StructureToPtr(Me, pstruct, True)
                        ' Copy from Hglobal to byte array
                        Marshal.Copy(pstruct, bytearray, 0, hostStructSize)
                        ' Free  Hglobal
                    Finally
                        Marshal.FreeHGlobal(pstruct)
                    End Try
                    'Pass to interal function
                    Return (ByteArrayToString(bytearray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) _
            As QDBIStruct
                Try
                    ' Size of each structure in bytes
                    Dim hostStructSize As Integer
                    hostStructSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 63 characters, the QDBI
                    ' struct size, because PtrToStructure reads that many bytes from the
                    ' ANSI buffer.
                    Dim pstruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(hostStructSize)))
                    Dim ms As QDBIStruct = CType(Marshal.PtrToStructure(pstruct, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(pstruct)
                    Return ms
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Create string from byte array
                    Dim lengthOfStructInHpFormat As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), lengthOfStructInHpFormat)
                    End If
                    Dim currentString As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        currentString.Append(Chr(b))
                    Next b

                    Return currentString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        'declare variable of the above type


        ' Declare Public Interface to Progress 4GL
        ' Progress 4GL Structure Declaration
        ' Record Key: "k_PO_TYPE" --> PotType
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            'fill the host structure
            Dim DataFormatSelector As String = Trim(UCase(DataFormatString))
            ' The selector is upper-cased and trimmed first, so " qdbi " selects QDBI. Any other
            ' text, including an empty string, falls through to the HP layout in Case Else.
            Select Case DataFormatSelector

                Case "QDBI"
                    Try

                        ' Each member is padded to its host width and converted into the char
                        ' array of the same name in sQDBIInt. The widths passed here match
                        ' QDBIStruct's SizeConst values, which fix the slot each array fills when
                        ' marshalled.
                        With sQDBIInt
                            If PotDist IsNot Nothing Then
                                ' PotDist is three characters in QDBI but two in the HP layout. It
                                ' goes through InflateString with "0" instead of VBStrToHPStr, and
                                ' FromString reverses this with DeflateString at width 2.
                                .PotDist = QSSHPNET.InflateString(PotDist.PadRight(3), 3, "0", False).ToCharArray
                            Else 'user undefined
                                .PotDist = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            If PotType IsNot Nothing Then
                                ' Example: a PotType of "A" becomes "A " before VBStrToHPStr with
                                ' width 2, while a PotType of Nothing takes the Else branch and
                                ' becomes two spaces.
                                .PotType = QSSHPNET.VBStrToHPStr(PotType.PadRight(2), 2).ToCharArray
                            Else 'user undefined
                                .PotType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If PotDesc IsNot Nothing Then
                                .PotDesc = QSSHPNET.VBStrToHPStr(PotDesc.PadRight(30), 30).ToCharArray
                            Else 'user undefined
                                .PotDesc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            If PotBlanket IsNot Nothing Then
                                .PotBlanket = QSSHPNET.VBStrToHPStr(PotBlanket.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotBlanket = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotReqContract IsNot Nothing Then
                                .PotReqContract = QSSHPNET.VBStrToHPStr(PotReqContract.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotReqContract = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotReqReceiving IsNot Nothing Then
                                .PotReqReceiving = QSSHPNET.VBStrToHPStr(PotReqReceiving.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotReqReceiving = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotFlag4Rfu IsNot Nothing Then
                                .PotFlag4Rfu = QSSHPNET.VBStrToHPStr(PotFlag4Rfu.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotFlag4Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The date goes through VBDateToHPUnsignedNum into the 8-character
                            ' PotAuditDate slot. The HP branch uses VBDateToCOMP for its
                            ' 4-character slot instead.
                            .PotAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PotAuditDate).ToCharArray
                            If PotAuditId IsNot Nothing Then
                                .PotAuditId = QSSHPNET.VBStrToHPStr(PotAuditId.PadRight(8), 8).ToCharArray
                            Else 'user undefined
                                .PotAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The Integer time fills the 8-character slot through
                            ' VarToHPUnsignedNum, called with the arguments 8 and 0.
                            .PotAuditTime = QSSHPNET.VarToHPUnsignedNum(PotAuditTime, 8, 0).ToCharArray
                        End With
                        ' The filled sQDBIInt keeps these arrays after the call, and its own
                        ' AsString marshals them into the 63-character result.
                        Return sQDBIInt.AsString

                    Catch ex As Exception
                        ' A failure inside sQDBIInt.AsString has already shown one dialog. It is
                        ' caught again here, which shows a second dialog and throws a new
                        ' ApplicationException that carries the first one's text.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' Follows the same sequence for the 50-character HP layout, with widths 2,
                        ' 2, 30, four widths of 1, then 4 for each audit field.
                        With sHPInt
                            If PotDist IsNot Nothing Then
                                ' Unlike the QDBI branch, PotDist here is a plain two-character
                                ' string with no "0" inflation.
                                .PotDist = QSSHPNET.VBStrToHPStr(PotDist.PadRight(2), 2).ToCharArray
                            Else 'user undefined
                                .PotDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If PotType IsNot Nothing Then
                                .PotType = QSSHPNET.VBStrToHPStr(PotType.PadRight(2), 2).ToCharArray
                            Else 'user undefined
                                .PotType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If PotDesc IsNot Nothing Then
                                .PotDesc = QSSHPNET.VBStrToHPStr(PotDesc.PadRight(30), 30).ToCharArray
                            Else 'user undefined
                                .PotDesc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            If PotBlanket IsNot Nothing Then
                                .PotBlanket = QSSHPNET.VBStrToHPStr(PotBlanket.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotBlanket = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotReqContract IsNot Nothing Then
                                .PotReqContract = QSSHPNET.VBStrToHPStr(PotReqContract.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotReqContract = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotReqReceiving IsNot Nothing Then
                                .PotReqReceiving = QSSHPNET.VBStrToHPStr(PotReqReceiving.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotReqReceiving = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If PotFlag4Rfu IsNot Nothing Then
                                .PotFlag4Rfu = QSSHPNET.VBStrToHPStr(PotFlag4Rfu.PadRight(1), 1).ToCharArray
                            Else 'user undefined
                                .PotFlag4Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The COMP conversions fill the 4-character audit date and time slots.
                            ' FromString reads these slots back with COMPToVBDate and COMPToVar.
                            .PotAuditDate = QSSHPNET.VBDateToCOMP(PotAuditDate).ToCharArray
                            If PotAuditId IsNot Nothing Then
                                ' PotAuditId is passed with width 4 here, compared with 8 in the
                                ' QDBI branch.
                                .PotAuditId = QSSHPNET.VBStrToHPStr(PotAuditId.PadRight(4), 4).ToCharArray
                            Else 'user undefined
                                .PotAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            .PotAuditTime = QSSHPNET.VarToCOMP(PotAuditTime, 8, 0).ToCharArray
                        End With
                        ' The filled sHPInt keeps these arrays, and its AsString marshals them
                        ' into the 50-character string.
                        Return sHPInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses a host string into a new M_PO_TYPE. First sQDBIInt or sHPInt is overwritten with
        ''' the parsed record, then its arrays are converted member by member into ms. A string must
        ''' be read with the same selector that produced it, because the two layouts place fields at
        ''' different offsets.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) _
        As M_PO_TYPE

            Try
                ' Each branch below sets all ten members of ms, so none of the current instance's
                ' member values are carried into the result.
                Dim ms As New M_PO_TYPE
                'get compiler same data format  selector
                Dim DataFormatSelector As String = Trim(UCase(DataFormatString))
                'assign to members
                Select Case DataFormatSelector
                    ' Matching follows the same trimmed, upper-cased rule as AsString, so "qdbi"
                    ' and "QDBI" parse alike.
                    Case "QDBI"
                        'convert only the host structure
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' DeflateString with "0" turns the 3-character QDBI district back into 2
                        ' characters, undoing the InflateString call in AsString.
                        ms.PotDist = QSSHPNET.DeflateString(New String(sQDBIInt.PotDist), 2, "0", True)
                        ms.PotType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotType))
                        ms.PotDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotDesc))
                        ms.PotBlanket = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotBlanket))
                        ms.PotReqContract = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotReqContract))
                        ms.PotReqReceiving = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotReqReceiving))
                        ms.PotFlag4Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotFlag4Rfu))
                        ' The audit date and time are read with the unsigned-number converters,
                        ' the counterparts of the ones AsString uses for QDBI.
                        ms.PotAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PotAuditDate))
                        ms.PotAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PotAuditId))
                        ms.PotAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PotAuditTime), 0)

                    Case Else
                        ' Every selector other than QDBI parses the string as the 50-character HP
                        ' layout.
                        sHPInt = sHPInt.FromString(str)

                        ms.PotDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotDist))
                        ms.PotType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotType))
                        ms.PotDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotDesc))
                        ms.PotBlanket = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotBlanket))
                        ms.PotReqContract = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotReqContract))
                        ms.PotReqReceiving = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotReqReceiving))
                        ms.PotFlag4Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotFlag4Rfu))
                        ' The COMP converters read the 4-character audit slots, mirroring
                        ' VBDateToCOMP and VarToCOMP in AsString.
                        ms.PotAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PotAuditDate))
                        ms.PotAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PotAuditId))
                        ms.PotAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PotAuditTime), 0)

                End Select
                ' ms is returned by value, so the caller gets its own copy of the structure.
                Return ms
            Catch ex As Exception
                ' This handler also catches failures already reported by the inner FromString, so
                ' a bad string can show two dialogs before the ApplicationException reaches the
                ' caller.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_PO_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the instance this is called on, and the obj argument is not read. Pass the
        ''' same selector string that StringToObject will later receive.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The M_PO_TYPE returned by FromString is boxed into the interface. Unboxing it gives a
        ''' copy, since M_PO_TYPE is a structure.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

#End Region

#End Region

End Class
