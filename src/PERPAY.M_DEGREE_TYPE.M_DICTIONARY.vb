' Converts degree master-file records between public .NET fields and fixed-width character records
' in one of two layouts, chosen by a format string. "QDBI" (trimmed, any case) selects the
' 67-character QDBI layout; any other value selects the 54-character MPE layout.
' M_DEGREE_TYPE.AsString pads or blanks each field, converts it with QSSHPNET helpers into a
' staging HPStruct or QDBIStruct, and that struct marshals itself to unmanaged memory and back out
' as one character per byte. FromString runs the reverse path into a fresh M_DEGREE_TYPE.
' M_DICTIONARY reports the marshalled size of its staging struct for either format.
#Region "Imports statements"

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

#End Region

Partial Public Class PERPAY

#Region "PerStructures.vb"

    'This is in sync with M_DEGREE.pas version 7.15 dated 5/31/95


    Partial Public Structure M_DEGREE_TYPE
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Held as text. AsString writes 3 characters of it for QDBI and 2 for MPE, so the same
        ''' value has a different width in each record.
        ''' </summary>
        Public Dist As String
        ''' <summary>
        ''' Code is 2 characters in both layouts. For example, "B" is padded to "B " before
        ''' conversion.
        ''' </summary>
        Public Code As String
        ''' <summary>
        ''' Name is padded to 30 characters in both layouts.
        ''' </summary>
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' Written as 8 characters for QDBI but only 4 for MPE.
        ''' </summary>
        Public AuditId As String
        ''' <summary>
        ''' Converted with VBDateToHPUnsignedNum into an 8-character QDBI field, or with
        ''' VBDateToCOMP into a 4-character MPE field. FromString uses the matching reverse helper
        ''' for each.
        ''' </summary>
        Public AuditDate As Date
        ''' <summary>
        ''' Converted with precision 8 and scale 0, through the unsigned-number helper for QDBI or
        ''' the COMP helper for MPE.
        ''' </summary>
        Public AuditTime As Integer


        ''' <summary>
        ''' Serializes this value's public fields into one fixed-width record string in the layout
        ''' named by DataFormatString. The fields are first staged in the shared sQDBIInt or sHPInt
        ''' value, and that staged value produces the string. Because the staging value is shared by
        ''' every M_DEGREE_TYPE value, it is filled and read back within this one call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            'The following is in sync with M_CTRL version 7.15 dated 5/31/95 ++++++++++++
            '            M_DEGREE.Dist[1:3],
            '            M_DEGREE.Code[1:2],
            '            M_DEGREE.Name[1:30],
            '            M_DEGREE.NameAbbr[1:8],
            '            M_DEGREE.AUDIT_ID ,
            '            M_DEGREE.AUDIT_DATE,
            '            M_DEGREE.AUDIT_TIME
            'The above is in sync with M_CTRL version 7.15 dated 5/31/95 ++++++++++++++

            Dim DFS As String = Trim(UCase(DataFormatString))

            ' The format string was trimmed and upper-cased, so "qdbi " also matches. Nothing, an
            ' empty string or any other value falls through to the MPE layout.
            If DFS = "QDBI" Then
                Try
                    ' Each string field follows the same pattern: pad to the layout width, or use
                    ' that many spaces when it is Nothing, then convert the result to a Char
                    ' array. A Nothing field therefore becomes a blank field and never fails.
                    With sQDBIInt
                        If Dist IsNot Nothing Then
                            ' Only Dist goes through InflateString, with width 3 and fill "0",
                            ' where the other fields use VBStrToHPStr. FromString undoes this with
                            ' DeflateString to width 2.
                            .Dist = CType(QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' The QDBI layout gives AuditId 8 characters. The MPE branch below
                            ' gives it 4.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    ' The staged struct marshals itself to exactly SizeOf bytes, so the result
                    ' here is 67 characters long.
                    AsString = sQDBIInt.AsString()
                Catch e As Exception
                    ' Each failure is shown in a message box and then rethrown as an
                    ' ApplicationException. The new exception carries the original message and
                    ' stack trace as text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                'Default to MPE
                Try
                    ' The MPE branch mirrors the QDBI branch, but Dist is padded to 2 with
                    ' VBStrToHPStr instead of being inflated, and AuditId gets 4 characters. The
                    ' date and time use the COMP helpers.
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    ' The MPE record comes out 54 characters long: 2+2+30+8+4+4+4.
                    AsString = sHPInt.AsString()
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If


        End Function

        ''' <summary>
        ''' Parses a record string in the named layout into a new M_DEGREE_TYPE and returns it. The
        ''' instance it is called on is left unchanged, apart from the shared staging value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_DEGREE_TYPE

            '            M_DEGREE.Dist[1:3],
            '            M_DEGREE.Code[1:2],
            '            M_DEGREE.Name[1:30],
            '            M_DEGREE.NameAbbr[1:8],
            '            M_DEGREE.AUDIT_ID ,
            '            M_DEGREE.AUDIT_DATE,
            '            M_DEGREE.AUDIT_TIME

            Try
                ' The returned value starts from the one-argument constructor. Every field is then
                ' overwritten from the staging struct.
                Dim TempStruct As New M_DEGREE_TYPE(Nothing)

                Dim DFS As String = Trim(UCase(DataFormatString))

                ' The format string is matched the same way as in AsString, so one format string
                ' selects the same layout in both directions.
                If DFS = "QDBI" Then
                    ' The string is marshalled into the shared QDBI staging value before its
                    ' arrays are read back.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' The 3-character QDBI Dist is passed to DeflateString with width 2. This
                        ' reverses the InflateString call that AsString makes.
                        TempStruct.Dist = QSSHPNET.DeflateString(New String(.Dist), 2, "0", True)
                        TempStruct.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                        TempStruct.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                        TempStruct.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                        TempStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' The 8-character date and time fields are read with the unsigned-number
                        ' helpers that match the ones AsString used.
                        TempStruct.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                        TempStruct.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0))
                    End With
                Else
                    'Default to MPE
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        ' In the MPE layout, Dist is read back as plain text with HPStrToVBStr,
                        ' just like the other string fields.
                        TempStruct.Dist = QSSHPNET.HPStrToVBStr(New String(.Dist))
                        TempStruct.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                        TempStruct.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                        TempStruct.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                        TempStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' The 4-character date and time fields are read with the COMP helpers that
                        ' match the ones AsString used.
                        TempStruct.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                        TempStruct.AuditTime = CInt(QSSHPNET.COMPToVar(New String(.AuditTime), 0))
                    End With
                End If

                FromString = TempStruct
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored. The result is always this value's own record in the
        ''' requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record as the interface type. This value itself is not modified.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The marshalling image of the MPE record. Each array is marshalled as exactly SizeConst
        ''' one-byte characters, in field order, 54 bytes in all.
        ''' </summary>
        Private Structure HPStruct 'for HP 3000 MPE

            'HP 3000 image
            '                          TYP  TYP-SUB   OCCUR  LVL
            '           M_FV.Dist         X      2        1    3
            '           M_FV.Code         X      2        1    3
            '           M_FV.Name         X     30        1    3
            '           M_FV.NameAbbr     X      8        1    3
            '           M_FV.AUDIT_FILL   X      1        1    3
            '           M_FV.AUDIT_ID     X      4        1    3
            '           M_FV.AUDIT_DATE   I      2        1    3
            '           M_FV.AUDIT_TIME   I      4        1    3

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            ''' <summary>
            ''' AuditDate and AuditTime are each held as 4 raw characters of COMP data, not as
            ''' readable text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this struct into a block of unmanaged memory, copies that block into a byte
            ''' array, and maps each byte to one character. The returned string is always SizeOf(Me)
            ''' characters long.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' The array is sized to the marshalled size, not to the managed size of the
                    ' struct.
                    Dim returnArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim intoBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(numBytes)

                    Try
                        ' The character arrays are written in field order, with each character
                        ' taking one byte in the unmanaged image.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, intoBuffer, True)

                        System.Runtime.InteropServices.Marshal.Copy(intoBuffer, returnArray, 0, numBytes)

                    Finally
                        ' The unmanaged buffer is freed in a Finally block, so it is released even
                        ' if the marshalling or the copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(intoBuffer)
                    End Try

                    Return ByteArrayToString(returnArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Marshals str into unmanaged ANSI memory and reads an HPStruct back from it. Only the
            ''' first SizeOf(Me) bytes are read, so any characters past 54 are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' PtrToStructure reads SizeOf(Me) bytes from this buffer, so a shorter str is
                    ' first padded with spaces to a full record of characters.
                    Dim fromBuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numBytes)))

                    ' PtrToStructure fills each array with its SizeConst characters, taken in
                    ' field order from the buffer.
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(fromBuffer, Me.GetType())

                    Dim resObj As HPStruct = CType(obj, HPStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(fromBuffer)

                    Return resObj
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so a 54-byte image gives a 54-character
            ''' string. Chr maps bytes above 127 through the current ANSI code page. When given
            ''' Nothing, it returns a string of spaces as long as the staging struct's marshalled
            ''' size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is measured before the Nothing check because it sets the length of
                    ' the all-space result.
                    Dim sizeOfObj As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), sizeOfObj)
                    End If

                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    Dim byteCtr As Byte

                    For Each byteCtr In byteArray
                        builder.Append(Chr(byteCtr))
                    Next

                    Return builder.ToString

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character. Its output is therefore twice the
            ''' length of the one-byte-per-character image that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    'Convert the string to an array of bytes
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The marshalling image of the QDBI record: 3+2+30+8+8+8+8 = 67 one-byte characters. Dist
        ''' is one character wider than in the MPE image, and the audit fields are 8 characters
        ''' each.
        ''' </summary>
        Private Structure QDBIStruct

            'Ingres image
            '                          TYP  TYP-SUB   OCCUR  LVL
            '           M_FV.Dist         X      3        1    3
            '           M_FV.Code         X      2        1    3
            '           M_FV.Name         X     30        1    3
            '           M_FV.NameAbbr     X      8        1    3
            '           M_FV.AUDIT_FILL   X      1        1    3
            '           M_FV.AUDIT_ID     X      8        1    3
            '           M_FV.AUDIT_DATE   X      8        1    3
            '           M_FV.AUDIT_TIME   X      8        1    3


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 8 characters each here. The date and time are
            ''' written with the unsigned-number helpers rather than COMP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char


            ''' <summary>
            ''' This works the same way as HPStruct.AsString, so the result is 67 characters long.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim returnArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim intoBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(numBytes)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, intoBuffer, True)

                        System.Runtime.InteropServices.Marshal.Copy(intoBuffer, returnArray, 0, numBytes)

                    Finally
                        ' The buffer is freed here even when the copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(intoBuffer)
                    End Try

                    Return ByteArrayToString(returnArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' This works the same way as HPStruct.FromString. Here a shorter str is padded to the
            ''' 67-character QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' numBytes is 67 here. A shorter string is padded to that length before
                    ' marshalling, and a longer one contributes only its first 67 characters.
                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim fromBuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numBytes)))

                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(fromBuffer, Me.GetType())

                    Dim resObj As QDBIStruct = CType(obj, QDBIStruct)

                    ' The ANSI buffer from StringToHGlobalAnsi is freed with FreeHGlobal after the
                    ' struct has been read out of it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(fromBuffer)

                    Return resObj
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This matches HPStruct.ByteArrayToString. When given Nothing, the all-space result is
            ''' as long as the QDBI staging struct's marshalled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sizeOfObj As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), sizeOfObj)
                    End If

                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
                    Dim byteCtr As Byte

                    For Each byteCtr In byteArray
                        builder.Append(Chr(byteCtr))
                    Next

                    Return builder.ToString

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This matches HPStruct.StringToByteArray: UTF-16, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    'Convert the string to an array of bytes
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_DICTIONARY


        Implements IMasterfileRetriever

        'Added MdcSubItemStart and MdcSubItemNumChars
        Public Tag As Object
        ''' <summary>
        ''' ExtraData and Tag are left as Nothing by the parameterless constructor. Only New(dummy)
        ''' creates them.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MdcFieldName As String
        Public MdcName As String
        Public MdcDataSet As String
        Public MdcDataSetType As String
        Public MdcItemName As String
        Public MdcItemType As String
        Public MdcEditType As String
        Public MdcItemLen As Integer
        Public MdcSubItemStart As Integer
        Public MdcSubItemNumChars As Integer
        Public MdcNumDecPlaces As Integer
        Public MdcRetrievalTime As String
        Public Filler As String
        Public MdcAuditId As String
        Public MdcAuditDate As Date
        Public MdcAuditTime As Integer

        ''' <summary>
        ''' These staging values are shared across all M_DICTIONARY values. GetSize uses them only
        ''' to measure their marshalled size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' The dummy argument is never read. It exists only to select this overload, which runs the
        ''' parameterless initialization and then creates a fresh Tag and an empty ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            'this enables us to set values to nothing

            MyClass.New()

            ' Each value built this way gets its own Tag and ExtraData instances.
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)

        End Sub


        ''' <summary>
        ''' Like the format checks in M_DEGREE_TYPE, this comparison is trimmed and upper-cased.
        ''' "qdbi" or " QDBI" therefore returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' GetSize needs no instance. It returns the marshalled byte count of the staging
            ' struct for the chosen layout, which is the length of a record in that layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DICTIONARY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DICTIONARY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    'Default to MPE
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_DICTIONARY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_DICTIONARY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If


        End Function

    End Structure

#End Region

End Class
