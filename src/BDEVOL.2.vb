' Turns fixed-width text records into D_ACCOUNT values using one of two record layouts, and also
' declares the D_ACTUALS record. The public FromString chooses the layout from the format string:
' "QDBI" goes through QDBIStruct, and any other value goes through HPStruct. Each nested structure
' describes its record as fixed-size character arrays that marshal one byte per character. Its
' FromString pads the text, copies it into unmanaged memory and lets PtrToStructure split it into
' fields. AsString reverses this and produces a string of exactly the record's length. The
' IMasterfileRetriever members route through these conversions, and each Try block shows a message
' box and then rethrows.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared

Partial Public Class BDEVOL

    Partial Public Structure D_ACCOUNT : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' VBFixedArray(9) gives bounds 0 through 9, which is ten slots. The public FromString
        ''' fills all ten from the record fields Flag_1 to Flag_10, so both record layouts and this
        ''' array must keep the same flag count.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)> Public Flag() As String

        ''' <summary>
        ''' Describes the HP record layout. Field order and SizeConst values fix each field's byte
        ''' offset, 166 bytes in total. Reordering, resizing or inserting a field shifts every field
        ''' after it and changes what FromString reads out of an existing record.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each ByValArray is marshaled as a run of single-byte ANSI characters. A
            ''' two-character field therefore takes exactly two bytes of the record, with no
            ''' separator or terminator between fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PseudoDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PseudoYr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend PseudoCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            ''' <summary>
            ''' StateCode takes 40 bytes and ends at offset 136. SourceId and the audit fields
            ''' follow it, and the ten one-byte flags close the record at offset 166.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend StateCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend SourceId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_10() As Char

            ''' <summary>
            ''' Serializes the current field values back to fixed-width text. It marshals the
            ''' structure into a buffer of Marshal.SizeOf bytes, copies that buffer into a managed
            ''' array and maps each byte to one character. The result is always 166 characters long,
            ''' the same length FromString expects.
            ''' </summary>
            Friend Function AsString() As String

                Dim sz As Integer
                Dim Bytes() As Byte
                Dim Tmp As IntPtr
                Try

                    ' Me is boxed here, and SizeOf measures the marshaled size (166), not the
                    ' managed size of the Char array references.
                    sz = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim Bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Tmp = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        ' StructureToPtr writes every field into the buffer at its declared
                        ' offset. The inner Finally releases the buffer even when this or the copy
                        ' fails, before the outer Catch reports the error.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Tmp, True)
                        System.Runtime.InteropServices.Marshal.Copy(Tmp, Bytes, 0, sz)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Tmp)
                    End Try
                    ' The bytes become characters one for one, so a field's offset in the returned
                    ' string equals its byte offset in the record.
                    Return ByteArrayToString(Bytes)

                Catch ex As Exception
                    ' The message box is modal, so the caller is blocked until it is dismissed.
                    ' The exception thrown next carries only the original message and stack trace
                    ' as text, not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one fixed-width line into a new HPStruct. Only Me's type and size are used,
            ''' not its current contents, so the result depends on str alone. Input longer than 166
            ''' characters is not cut, but PtrToStructure reads only the first 166 bytes, so the
            ''' remaining characters are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim Tmp As IntPtr
                    Call System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character is narrowed to the ANSI code page and a null terminator is
                    ' added. PtrToStructure then fills the fields from the first byte onward, so
                    ' shorter input is padded with spaces to the full 166-character record.
                    Tmp = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me)))
                    ' PtrToStructure builds a fresh structure from the unmanaged copy. Each Char
                    ' array field gets exactly its SizeConst characters; for example, Acctclass
                    ' receives the 40 bytes at offsets 4 through 43.
                    FromString = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(Tmp, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(Tmp)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. Bytes 0 to 127 map to the same ASCII
            ''' characters, and higher bytes go through the current code page. An empty array gives
            ''' an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim objbuilder As System.Text.StringBuilder
                Dim s As Byte
                Try

                    ' Step 0. create the VBFixedString length
                    Dim structLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Step 1. set return string to spaces and length it correctly
                    If (byteArray Is Nothing) Then
                        ' From AsString this branch is never taken, because AsString always passes
                        ' an allocated array. A Nothing input yields 166 spaces, the length of a
                        ' blank HP record.
                        Return New String(CType(Space(1), Char), structLen)
                    End If

                    objbuilder = New System.Text.StringBuilder()
                    For Each s In byteArray

                        ' One character is appended per byte, so the output length equals the
                        ' array length. With a 166-byte record, the string is 166 characters.
                        objbuilder.Append(Chr(s))

                    Next s

                    Return objbuilder.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces little-endian UTF-16, two bytes per character. A
            ''' 166-character string would therefore give 332 bytes, which is not the
            ''' one-byte-per-character layout that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()

                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Describes the QDBI record layout, 195 bytes in total. It has a single district and year
        ''' (3 and 4 characters) instead of the HP layout's three pairs. Its audit date and time are
        ''' 8 characters each instead of 4. The same offset rules apply: any change to order or size
        ''' moves every later field.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Three characters here, against two in HPStruct. The public FromString passes this
            ''' field to DeflateString with a width of 2 so the result matches the HP field width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=24)> Friend PseudoCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend StateCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend SourceId() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime each take 8 bytes, which places the first flag at
            ''' offset 185. The ten flags close the record at 195.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag_10() As Char

            ''' <summary>
            ''' Works the same way as the HP AsString, but over 195 bytes. The returned string is
            ''' always exactly 195 characters.
            ''' </summary>
            Friend Function AsString() As String

                Dim sz As Integer
                Dim Bytes() As Byte
                Dim Tmp As IntPtr
                Try

                    sz = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim Bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Tmp = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Tmp, True)
                        System.Runtime.InteropServices.Marshal.Copy(Tmp, Bytes, 0, sz)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Tmp)
                    End Try
                    Return ByteArrayToString(Bytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one QDBI line. As with the HP version, only the type and size of Me matter,
            ''' and characters past position 195 are ignored by PtrToStructure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim Tmp As IntPtr
                    Call System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character is narrowed to the ANSI code page and a null terminator is
                    ' added. PtrToStructure then fills the fields from the first byte onward, so
                    ' shorter input is padded with spaces to the full 195-character record.
                    Tmp = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me)))
                    FromString = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(Tmp, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(Tmp)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts bytes to characters one for one, as in the HP helper. An empty array gives
            ''' an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim objbuilder As System.Text.StringBuilder
                Dim s As Byte
                Try

                    ' Step 0. create the VBFixedString length
                    Dim structLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' Step 1. set return string to spaces and length it correctly
                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields 195 spaces, the length of a blank QDBI record.
                        ' AsString always passes an allocated array, so from there this branch is
                        ' not taken.
                        Return New String(CType(Space(1), Char), structLen)
                    End If

                    objbuilder = New System.Text.StringBuilder()
                    For Each s In byteArray

                        objbuilder.Append(Chr(s))

                    Next s

                    Return objbuilder.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces little-endian UTF-16 bytes, two per character. This does not match the
            ''' single-byte layout the marshaling methods use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()

                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Builds a new D_ACCOUNT from one record line. Each raw field is run through a conversion
        ''' helper chosen by layout, and the value is returned. This instance is left unchanged, but
        ''' the parsed layout record is stored in sQDBIInt or sHPInt before its fields are read, so
        ''' that field keeps the last line parsed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACCOUNT
            Try

                Dim rcd As New D_ACCOUNT(vbNullString)
                ' The match ignores case and surrounding spaces, so " qdbi " selects the QDBI
                ' layout. Any other value falls to Case Else, including an empty or unknown
                ' format.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The instance FromString is called only for its type and size. The
                        ' returned record replaces sQDBIInt before any field is read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' A QDBI record has a single district and year, so that one pair fills
                        ' DiNo/YrNo, DiNo2/YrNo2 and PseudoDi/PseudoYr alike. The three pairs of
                        ' the result always match for this format.
                        rcd.DiNo = DeflateString(sQDBIInt.DiNo, 2)
                        ' The four-character QDBI year goes through QDBIYearToVBStr with "XX" as
                        ' its second argument. The same call is repeated for YrNo2 and PseudoYr.
                        rcd.YrNo = QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        rcd.Acctclass = HPStrToVBStr(sQDBIInt.Acctclass)
                        rcd.DiNo2 = DeflateString(sQDBIInt.DiNo, 2)
                        rcd.YrNo2 = QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        rcd.PseudoDi = DeflateString(sQDBIInt.DiNo, 2)
                        rcd.PseudoYr = QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        rcd.PseudoCode = HPStrToVBStr(sQDBIInt.PseudoCode)
                        rcd.Desc = HPStrToVBStr(sQDBIInt.Desc)
                        rcd.Status1 = HPStrToVBStr(sQDBIInt.Status1)
                        rcd.Status2 = HPStrToVBStr(sQDBIInt.Status2)
                        rcd.StateCode = HPStrToVBStr(sQDBIInt.StateCode)
                        rcd.SourceId = HPStrToVBStr(sQDBIInt.SourceId)
                        rcd.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' QDBI audit date and time come from 8-character fields and are decoded by
                        ' the HPUnsignedNum helpers. The HP branch instead decodes 4-character
                        ' fields with the COMP helpers.
                        rcd.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        rcd.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        ' Flag_1 to Flag_10 go to Flag(0) to Flag(9), so array index = field
                        ' number - 1.
                        rcd.Flag(0) = HPStrToVBStr(sQDBIInt.Flag_1)
                        rcd.Flag(1) = HPStrToVBStr(sQDBIInt.Flag_2)
                        rcd.Flag(2) = HPStrToVBStr(sQDBIInt.Flag_3)
                        rcd.Flag(3) = HPStrToVBStr(sQDBIInt.Flag_4)
                        rcd.Flag(4) = HPStrToVBStr(sQDBIInt.Flag_5)
                        rcd.Flag(5) = HPStrToVBStr(sQDBIInt.Flag_6)
                        rcd.Flag(6) = HPStrToVBStr(sQDBIInt.Flag_7)
                        rcd.Flag(7) = HPStrToVBStr(sQDBIInt.Flag_8)
                        rcd.Flag(8) = HPStrToVBStr(sQDBIInt.Flag_9)
                        rcd.Flag(9) = HPStrToVBStr(sQDBIInt.Flag_10)
                    ' Each HP field maps directly onto the field of the same name, including the
                    ' separate DiNo2/YrNo2 and Pseudo pairs.
                    Case Else
                        ' Replaces sHPInt with the parsed record before its fields are read, in
                        ' the same way as the QDBI branch.
                        sHPInt = sHPInt.FromString(str)
                        rcd.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        rcd.YrNo = HPStrToVBStr(sHPInt.YrNo)
                        rcd.Acctclass = HPStrToVBStr(sHPInt.Acctclass)
                        rcd.DiNo2 = HPStrToVBStr(sHPInt.DiNo2)
                        rcd.YrNo2 = HPStrToVBStr(sHPInt.YrNo2)
                        rcd.PseudoDi = HPStrToVBStr(sHPInt.PseudoDi)
                        rcd.PseudoYr = HPStrToVBStr(sHPInt.PseudoYr)
                        rcd.PseudoCode = HPStrToVBStr(sHPInt.PseudoCode)
                        rcd.Desc = HPStrToVBStr(sHPInt.Desc)
                        rcd.Status1 = HPStrToVBStr(sHPInt.Status1)
                        rcd.Status2 = HPStrToVBStr(sHPInt.Status2)
                        rcd.StateCode = HPStrToVBStr(sHPInt.StateCode)
                        rcd.SourceId = HPStrToVBStr(sHPInt.SourceId)
                        rcd.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' The HP audit date and time occupy 4 bytes each and are decoded with
                        ' COMPToVBDate and COMPToVar, with 0 passed as COMPToVar's second
                        ' argument.
                        rcd.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        rcd.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                        rcd.Flag(0) = HPStrToVBStr(sHPInt.Flag_1)
                        rcd.Flag(1) = HPStrToVBStr(sHPInt.Flag_2)
                        rcd.Flag(2) = HPStrToVBStr(sHPInt.Flag_3)
                        rcd.Flag(3) = HPStrToVBStr(sHPInt.Flag_4)
                        rcd.Flag(4) = HPStrToVBStr(sHPInt.Flag_5)
                        rcd.Flag(5) = HPStrToVBStr(sHPInt.Flag_6)
                        rcd.Flag(6) = HPStrToVBStr(sHPInt.Flag_7)
                        rcd.Flag(7) = HPStrToVBStr(sHPInt.Flag_8)
                        rcd.Flag(8) = HPStrToVBStr(sHPInt.Flag_9)
                        rcd.Flag(9) = HPStrToVBStr(sHPInt.Flag_10)
                End Select
                ' Only reached when every conversion succeeded; any failure above ends in the
                ' Catch instead.
                Return rcd

            Catch ex As Exception
                ' Errors from either branch are reported here with the same text, so the message
                ' does not say which layout was being parsed.
                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_ACCOUNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ' =========================================================
        ' Implements IMasterfileRetriever interface
        ' =========================================================
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj parameter is not used: the text always comes from this instance, formatted
            ' by AsString with the given format string.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The string becomes a new D_ACCOUNT, returned boxed as the interface. The format string
        ''' picks the layout exactly as in FromString.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Public Structure D_ACTUALS : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are set only in code that assigns them. A D_ACTUALS created
        ''' without the String constructor starts with Tag and ExtraData as Nothing and IsDirty as
        ''' False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Shared fields: one parsing buffer per layout is held for the whole type, not one per
        ''' value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this constructor
        ''' takes a string it never reads. Its purpose is to give Tag and ExtraData fresh objects.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' Three district/year groups: DiNo/YrNo with Model and Acctclass, DiNo2/YrNo2 with
        ''' Acctclass2, and DiNo3/YrNo3 with Model3.
        ''' </summary>
        Public DiNo As String
        Public YrNo As String
        Public Model As String
        Public Acctclass As String
        Public DiNo2 As String
        Public YrNo2 As String
        Public Acctclass2 As String
        Public DiNo3 As String
        Public YrNo3 As String
        Public Model3 As String
        Public Status1 As String
        Public Status2 As String
        ''' <summary>
        ''' Amount and Fte are Doubles, while the identifying fields are kept as strings.
        ''' </summary>
        Public Amount As Double
        Public Fte As Double
        Public SourceId As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate is a Date and AuditTime an Integer, unlike the other fields, which are
        ''' strings.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

    End Structure

End Class
