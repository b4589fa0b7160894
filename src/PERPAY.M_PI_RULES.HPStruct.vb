' Converts a person rules record between a .NET structure and a fixed-width text record in one of
' two layouts, HPStruct or QDBIStruct. Each structure marshals its Char array fields as ANSI text,
' one byte per character, so the field order and SizeConst values alone set each column's offset
' and width: HPStruct spans 68 bytes and QDBIStruct 81. The extra 13 bytes come from a
' three-character MprDiNo and eight-character audit fields. AsString marshals the structure out to
' unmanaged memory and rebuilds a string byte by byte through ByteArrayToString. FromString runs
' the reverse path through StringToHGlobalAnsi and PtrToStructure, and every failure shows a
' message box before being rethrown as an ApplicationException.
Imports TELTANOR.Data.ModelDefinition
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY

    Partial Public Structure M_PI_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' This is the shorter of the two layouts. Fields are laid out in declaration order, so
        ''' inserting, removing or resizing any field moves every later column and changes the
        ''' 68-byte width that AsString emits and FromString expects.
        ''' </summary>
        Private Structure HPStruct
            'Person Rules Table 

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprDiNo() As Char
            ''' <summary>
            ''' Each SizeConst fixes a column width, so offsets are running sums: MprDiNo holds 2
            ''' characters, which puts MprTbaMask at offsets 2 to 11 and MprCutoffDay at 12 and 13.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend MprTbaMask() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprCutoffDay() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprLabModel() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MprPayType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend MprPaySched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend MprStaDedProfile() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprRetAc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprRetPc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprRetCc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprLoadOption() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_4() As Char
            ''' <summary>
            ''' Rfu takes offsets 42 to 55 and counts toward the record width like any other field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Friend Rfu() As Char
            ''' <summary>
            ''' The three audit fields are four characters each in this layout, at offsets 56, 60
            ''' and 64, which ends the record at 68 bytes; QDBIStruct widens each of them to eight.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MprAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MprAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MprAuditTime() As Char


            ''' <summary>
            ''' Returns the record as a string of exactly SizeOf(Me) characters, 68 here, with each
            ''' field's contents at its fixed offset.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim I, tSize As Integer
                    Dim tByteArray() As Byte
                    Dim ptr As System.IntPtr

                    ' Marshal.SizeOf measures the unmanaged layout that the MarshalAs attributes
                    ' define, not the managed size of the array references, so both the byte
                    ' buffer and the allocation are sized from it.
                    tSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ReDim tByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block is released in the Finally below, so it is freed even
                    ' when StructureToPtr or Copy throws.
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tSize)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes at its field offset,
                        ' and Copy then moves all tSize bytes into the managed array.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, tByteArray, 0, tSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps bytes to characters one to one, so the returned
                    ' length equals tSize.
                    Return (ByteArrayToString(tByteArray))
                Catch ex As Exception
                    ' The dialog is modal and blocks until it is dismissed. The error is then
                    ' rethrown as an ApplicationException whose text carries the original message
                    ' and stack trace, and no InnerException is set.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me only supplies the size and type,
            ''' and it is left unchanged. A shorter str is first padded with spaces to the full
            ''' record width, because PtrToStructure reads SizeOf(Me) bytes from the copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim hps As HPStruct
                    Dim tSize As Integer
                    Dim ptr As IntPtr
                    Dim obj As Object

                    tSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' A str longer than the record is passed whole, because PadRight never
                    ' shortens, and PtrToStructure reads only the first SizeOf(Me) bytes of it, so
                    ' the extra characters are ignored. A string produced by AsString already has
                    ' SizeOf(Me) characters and is left unpadded.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))


                    ' PtrToStructure builds a new value with fresh Char arrays sized by each
                    ' SizeConst, so the returned structure does not share arrays with Me.
                    obj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    hps = DirectCast(obj, HPStruct)

                    ' The buffer can be freed only here, after the structure has been copied out,
                    ' because PtrToStructure reads directly from ptr.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)


                    Return (hps)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so byte values above 127 take their
            ''' character from the current ANSI code page. A Nothing array yields a string of spaces
            ''' as long as the marshaled size of sHPInt, not an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), System.Runtime.InteropServices.Marshal.SizeOf(sHPInt))
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Microsoft.VisualBasic.Chr(b))
                    Next
                    Return (sb.ToString)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as little-endian UTF-16 through UnicodeEncoding, with two bytes per
            ''' character and no byte order mark. Its output is therefore twice as long as the text,
            ''' unlike the one-byte-per-character record that AsString builds. A Nothing str makes
            ''' GetBytes throw, which the Catch turns into the dialog and an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim e As New System.Text.UnicodeEncoding
                    Return e.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' This is the wider layout of the same fields in the same order. MprDiNo grows to 3
        ''' characters, so every later field sits one place further on than in HPStruct, and the
        ''' three audit fields grow to 8 each.
        ''' </summary>
        Private Structure QDBIStruct
            'Person Rules Table 

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend MprDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend MprTbaMask() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprCutoffDay() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprLabModel() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MprPayType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend MprPaySched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend MprStaDedProfile() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprRetAc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprRetPc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprRetCc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MprLoadOption() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MprTermSeq_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Friend Rfu() As Char
            ''' <summary>
            ''' The audit fields sit at offsets 57, 65 and 73 and close the 81-byte record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MprAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MprAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MprAuditTime() As Char


            ''' <summary>
            ''' Follows the same marshalling steps as HPStruct.AsString but yields 81 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim I, tSize As Integer
                    Dim tByteArray() As Byte
                    Dim ptr As System.IntPtr

                    tSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ReDim tByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, tByteArray, 0, tSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(tByteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same rules as HPStruct.FromString, except that the record is 81 bytes wide.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim qdbi As QDBIStruct
                    Dim tSize As Integer
                    Dim ptr As IntPtr
                    Dim obj As Object

                    tSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' The two layouts are not interchangeable. For example, a 68-character
                    ' HPStruct string passed here is padded with 13 spaces, so every column after
                    ' MprDiNo is read one place away from where HPStruct wrote it.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))


                    obj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    qdbi = DirectCast(obj, QDBIStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)


                    Return (qdbi)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Matches HPStruct's version, except that a Nothing array yields spaces as long as the
            ''' marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt))
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Microsoft.VisualBasic.Chr(b))
                    Next
                    Return (sb.ToString)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct.StringToByteArray, with two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim e As New System.Text.UnicodeEncoding
                    Return e.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
