' Converts a RET_EDITS record to and from a fixed-width character string in one of two layouts,
' chosen by a format name. "QDBI" selects the sQDBIInt layout, and any other name selects the
' HPStruct layout defined here. AsString copies each field, space-padded to its width, into the
' chosen layout and asks that layout for its string. FromString does the reverse: it parses the
' string into the layout and decodes each slot into a new record. Both directions assign sQDBIInt
' or sHPInt, so those fields keep whatever layout was last written or read. HPStruct produces its
' string by marshaling itself to unmanaged memory and reading the bytes back, one character per
' byte.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.DBAccess
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports System.Data.OleDb
Imports System.Text

Partial Public Class PERPAY


    Partial Public Structure RET_EDITS : Implements IMasterfileRetriever

        ''' <summary>
        ''' Each string field is written at a fixed width. Rs, Ac, Pc, Cc and Filler take 2
        ''' characters and each Sd element takes 4. AuditId takes 8 in the QDBI layout and 4 in the
        ''' HP layout. Shorter values are padded with spaces, and Nothing is written as all spaces.
        ''' </summary>
        Public Rs As String
        Public Ac As String
        Public Pc As String
        Public Cc As String
        ''' <summary>
        ''' VBFixedArray(6) sets an upper bound of 6, so Sd holds seven elements, Sd(0) through
        ''' Sd(6). These map in order onto the layout slots Sd_1 through Sd_7.
        ''' </summary>
        <VBFixedArray(6), ArraySize(6)> Public Sd() As String
        Public Filler As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so they are encoded without a Nothing check.
        ''' AuditDate goes through VBDateToHPUnsignedNum or VBDateToCOMP, and AuditTime through
        ''' VarToHPUnsignedNum or VarToCOMP, depending on the layout.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

#Region " AsString, FromString and ObjectToString Functions"

        ''' <summary>
        ''' Fills sQDBIInt or sHPInt from this record's fields and returns that structure's own
        ''' string form. The selected structure field is overwritten on every call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim strDataFormat As String

            ' The format name is trimmed and upper-cased before comparison, so " qdbi " matches
            ' "QDBI". Every other value, including an empty one, takes the HP branch.
            strDataFormat = RTrim(LTrim(UCase(DataFormatString)))

            If strDataFormat = "QDBI" Then

                Try

                    With sQDBIInt
                        ' Each field is handled by a pair of lines. When the value is present, it
                        ' is padded up to the slot width before conversion. When it is Nothing,
                        ' the same width of spaces is converted instead, so every slot receives a
                        ' value either way.
                        If Me.Rs IsNot Nothing Then .Rs = CType(VBStrToHPStr(Me.Rs.PadRight(2), 2), Char())
                        If Me.Rs Is Nothing Then .Rs = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Ac IsNot Nothing Then .Ac = CType(VBStrToHPStr(Me.Ac.PadRight(2), 2), Char())
                        If Me.Ac Is Nothing Then .Ac = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Pc IsNot Nothing Then .Pc = CType(VBStrToHPStr(Me.Pc.PadRight(2), 2), Char())
                        If Me.Pc Is Nothing Then .Pc = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Cc IsNot Nothing Then .Cc = CType(VBStrToHPStr(Me.Cc.PadRight(2), 2), Char())
                        If Me.Cc Is Nothing Then .Cc = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' Sd itself must already be allocated with at least seven elements.
                        ' Indexing a missing array or element throws, and that exception lands in
                        ' the Catch below.
                        If Me.Sd(0) IsNot Nothing Then .Sd_1 = CType(VBStrToHPStr(Me.Sd(0).PadRight(4), 4), Char())
                        If Me.Sd(0) Is Nothing Then .Sd_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(1) IsNot Nothing Then .Sd_2 = CType(VBStrToHPStr(Me.Sd(1).PadRight(4), 4), Char())
                        If Me.Sd(1) Is Nothing Then .Sd_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(2) IsNot Nothing Then .Sd_3 = CType(VBStrToHPStr(Me.Sd(2).PadRight(4), 4), Char())
                        If Me.Sd(2) Is Nothing Then .Sd_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(3) IsNot Nothing Then .Sd_4 = CType(VBStrToHPStr(Me.Sd(3).PadRight(4), 4), Char())
                        If Me.Sd(3) Is Nothing Then .Sd_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(4) IsNot Nothing Then .Sd_5 = CType(VBStrToHPStr(Me.Sd(4).PadRight(4), 4), Char())
                        If Me.Sd(4) Is Nothing Then .Sd_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(5) IsNot Nothing Then .Sd_6 = CType(VBStrToHPStr(Me.Sd(5).PadRight(4), 4), Char())
                        If Me.Sd(5) Is Nothing Then .Sd_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(6) IsNot Nothing Then .Sd_7 = CType(VBStrToHPStr(Me.Sd(6).PadRight(4), 4), Char())
                        If Me.Sd(6) Is Nothing Then .Sd_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Filler IsNot Nothing Then .Filler = CType(VBStrToHPStr(Me.Filler.PadRight(2), 2), Char())
                        If Me.Filler Is Nothing Then .Filler = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.AuditId IsNot Nothing Then .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                        If Me.AuditId Is Nothing Then .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
                        .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
                        ' The string comes from the layout structure's own AsString, not from
                        ' concatenating the fields here.
                        AsString = sQDBIInt.AsString()
                    End With

                Catch ex As Exception

                    ' The message box is shown first, then the error is rethrown as an
                    ' ApplicationException. That exception carries the original message and stack
                    ' trace as text, so the caller still sees a failure.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else

                Try

                    ' These widths match the SizeConst values declared on HPStruct: 2 for Rs, Ac,
                    ' Pc, Cc and Filler, and 4 for each Sd slot and AuditId. Together they fill
                    ' its 50-byte layout.
                    With sHPInt
                        If Me.Rs IsNot Nothing Then .Rs = CType(VBStrToHPStr(Me.Rs.PadRight(2), 2), Char())
                        If Me.Rs Is Nothing Then .Rs = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Ac IsNot Nothing Then .Ac = CType(VBStrToHPStr(Me.Ac.PadRight(2), 2), Char())
                        If Me.Ac Is Nothing Then .Ac = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Pc IsNot Nothing Then .Pc = CType(VBStrToHPStr(Me.Pc.PadRight(2), 2), Char())
                        If Me.Pc Is Nothing Then .Pc = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Cc IsNot Nothing Then .Cc = CType(VBStrToHPStr(Me.Cc.PadRight(2), 2), Char())
                        If Me.Cc Is Nothing Then .Cc = CType(VBStrToHPStr(Space(2), 2), Char())
                        If Me.Sd(0) IsNot Nothing Then .Sd_1 = CType(VBStrToHPStr(Me.Sd(0).PadRight(4), 4), Char())
                        If Me.Sd(0) Is Nothing Then .Sd_1 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(1) IsNot Nothing Then .Sd_2 = CType(VBStrToHPStr(Me.Sd(1).PadRight(4), 4), Char())
                        If Me.Sd(1) Is Nothing Then .Sd_2 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(2) IsNot Nothing Then .Sd_3 = CType(VBStrToHPStr(Me.Sd(2).PadRight(4), 4), Char())
                        If Me.Sd(2) Is Nothing Then .Sd_3 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(3) IsNot Nothing Then .Sd_4 = CType(VBStrToHPStr(Me.Sd(3).PadRight(4), 4), Char())
                        If Me.Sd(3) Is Nothing Then .Sd_4 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(4) IsNot Nothing Then .Sd_5 = CType(VBStrToHPStr(Me.Sd(4).PadRight(4), 4), Char())
                        If Me.Sd(4) Is Nothing Then .Sd_5 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(5) IsNot Nothing Then .Sd_6 = CType(VBStrToHPStr(Me.Sd(5).PadRight(4), 4), Char())
                        If Me.Sd(5) Is Nothing Then .Sd_6 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Sd(6) IsNot Nothing Then .Sd_7 = CType(VBStrToHPStr(Me.Sd(6).PadRight(4), 4), Char())
                        If Me.Sd(6) Is Nothing Then .Sd_7 = CType(VBStrToHPStr(Space(4), 4), Char())
                        If Me.Filler IsNot Nothing Then .Filler = CType(VBStrToHPStr(Me.Filler.PadRight(2), 2), Char())
                        If Me.Filler Is Nothing Then .Filler = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' The HP layout gives AuditId only 4 characters, whereas the QDBI branch
                        ' pads it to 8.
                        If Me.AuditId IsNot Nothing Then .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                        If Me.AuditId Is Nothing Then .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        ' HPStruct reserves 4 characters each for AuditDate and AuditTime, so the
                        ' COMP encodings fill those two slots.
                        .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
                        .AuditTime = CType(VarToCOMP(Me.AuditTime, 8, 0), Char())
                        AsString = sHPInt.AsString()
                    End With

                Catch ex As Exception

                    MsgBox("Error in public AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function


        ''' <summary>
        ''' Builds and returns a new record decoded from str. The fields of Me are not read. Only
        ''' sQDBIInt or sHPInt is overwritten as a side effect.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As RET_EDITS

            Try

                ' The indexed assignments to rec.Sd below require its Sd array to exist with at
                ' least seven elements.
                Dim rec As New RET_EDITS(Nothing)

                Dim strDataFormat As String

                strDataFormat = RTrim(LTrim(UCase(DataFormatString)))

                If strDataFormat = "QDBI" Then

                    ' The layout structure parses the raw string first. Each of its character
                    ' slots is then turned back into a String and decoded into the matching record
                    ' field.
                    sQDBIInt = sQDBIInt.FromString(str)

                    rec.Rs = HPStrToVBStr(New String(sQDBIInt.Rs))
                    rec.Ac = HPStrToVBStr(New String(sQDBIInt.Ac))
                    rec.Pc = HPStrToVBStr(New String(sQDBIInt.Pc))
                    rec.Cc = HPStrToVBStr(New String(sQDBIInt.Cc))
                    rec.Sd(0) = HPStrToVBStr(New String(sQDBIInt.Sd_1))
                    rec.Sd(1) = HPStrToVBStr(New String(sQDBIInt.Sd_2))
                    rec.Sd(2) = HPStrToVBStr(New String(sQDBIInt.Sd_3))
                    rec.Sd(3) = HPStrToVBStr(New String(sQDBIInt.Sd_4))
                    rec.Sd(4) = HPStrToVBStr(New String(sQDBIInt.Sd_5))
                    rec.Sd(5) = HPStrToVBStr(New String(sQDBIInt.Sd_6))
                    rec.Sd(6) = HPStrToVBStr(New String(sQDBIInt.Sd_7))
                    rec.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                    rec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' The date and time decoders mirror the encoders used in AsString for the same
                    ' layout. A string written in one layout has to be read back with the same
                    ' format name.
                    rec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    rec.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)

                Else

                    ' For a Nothing str, HPStruct.FromString returns a default HPStruct whose
                    ' arrays are Nothing. New String on a Nothing Char array gives an empty string
                    ' before HPStrToVBStr is applied.
                    sHPInt = sHPInt.FromString(str)

                    rec.Rs = HPStrToVBStr(New String(sHPInt.Rs))
                    rec.Ac = HPStrToVBStr(New String(sHPInt.Ac))
                    rec.Pc = HPStrToVBStr(New String(sHPInt.Pc))
                    rec.Cc = HPStrToVBStr(New String(sHPInt.Cc))
                    rec.Sd(0) = HPStrToVBStr(New String(sHPInt.Sd_1))
                    rec.Sd(1) = HPStrToVBStr(New String(sHPInt.Sd_2))
                    rec.Sd(2) = HPStrToVBStr(New String(sHPInt.Sd_3))
                    rec.Sd(3) = HPStrToVBStr(New String(sHPInt.Sd_4))
                    rec.Sd(4) = HPStrToVBStr(New String(sHPInt.Sd_5))
                    rec.Sd(5) = HPStrToVBStr(New String(sHPInt.Sd_6))
                    rec.Sd(6) = HPStrToVBStr(New String(sHPInt.Sd_7))
                    rec.Filler = HPStrToVBStr(New String(sHPInt.Filler))
                    rec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    rec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    rec.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)

                End If

                FromString = rec

            Catch ex As Exception

                MsgBox("Error in Public FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function


        ''' <summary>
        ''' The obj argument is not used; the record serialized is always Me. To serialize another
        ''' record, call this method on that record.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function


        ''' <summary>
        ''' Me is left unchanged. The parsed record is returned boxed as an IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region ' AsString, FromString and ObjectToString Functions

#Region " Private Structures"

        ''' <summary>
        ''' Sequential layout with the default ANSI character set marshals each Char as one byte.
        ''' The total is 4×2 + 7×4 + 2 + 3×4 = 50 bytes, so the structure's string form is 50
        ''' characters long.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct

            ''' <summary>
            ''' Byte offsets follow declaration order: Rs 0, Ac 2, Pc 4, Cc 6, and Sd_1 through Sd_7
            ''' from 8 in steps of 4. After those come Filler at 36, AuditId at 38, AuditDate at 42
            ''' and AuditTime at 46.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Rs() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Ac() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Pc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Cc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Sd_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>Returns this structure as a String</summary>
            Friend Function AsString() As String

                ' ReDim below uses SizeOf minus one as the upper bound, so the array holds exactly
                ' size bytes, 50 for this layout.
                Dim byteArray() As Byte      'Byte array that will contain the string data
                Dim size As Integer          'Size of data structure type in bytes
                Dim ptr As IntPtr            'Pointer to global memory 

                Try

                    'Get the size (in bytes) of this datatype as compiled
                    size = Marshal.SizeOf(Me)

                    'Resize the array to the same size to copy the structure into the array
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)

                    'Allocate some global heap memory so we can manipulate the structure
                    ptr = Marshal.AllocHGlobal(size)

                    'Copy the whole structure to the global heap
                    Try
                        ' The marshaler copies each Char array into its fixed slot in the
                        ' unmanaged block, which is then copied byte for byte into byteArray.
                        Marshal.StructureToPtr(Me, ptr, True)

                        'Now copy into our byte array
                        Marshal.Copy(ptr, byteArray, 0, size)

                        'Now free the memory allocated
                    Finally
                        ' Freeing happens in Finally, so the unmanaged block is released even if
                        ' the structure copy or the byte copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'Return our converted structure
                    AsString = ByteArrayToString(byteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Returns a new HPStruct parsed from str and leaves Me untouched. Callers assign the
            ''' result, as in sHPInt = sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim strctTemp As HPStruct

                ' A shorter str is first padded with spaces to the structure's size, because
                ' PtrToStructure reads that many bytes from the copied buffer. StringToHGlobalAnsi
                ' and the Chr calls in ByteArrayToString both use the system ANSI code page, so a
                ' string from AsString converts back to the same bytes on the same machine.
                Try

                    Dim size As Integer          ' Size of data structure type in bytes
                    Dim ptr As IntPtr            ' Pointer to global memory 
                    ' PtrToStructure returns the structure boxed as an Object, hence the
                    ' Object-typed buffer and the cast below.
                    Dim myBuffer As Object      ' To hold the equivalent structure converted from the byte array

                    'Get the size of this datatype as compiled
                    size = Marshal.SizeOf(Me)

                    'Allocate some global heap memory so we can manipulate the structure
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    'Convert the pointer data held in ptr into our local variable
                    myBuffer = Marshal.PtrToStructure(ptr, Me.GetType())

                    'Cast the object back into a local structure variable
                    If myBuffer Is Nothing Then
                        ' A Nothing str becomes IntPtr.Zero in StringToHGlobalAnsi, and
                        ' PtrToStructure then returns Nothing. This branch handles that case by
                        ' returning a default structure whose arrays are all Nothing.
                        Dim cls As New HPStruct
                        strctTemp = cls
                    Else
                        ' For a non-Nothing str, only the first 50 bytes are read. Any characters
                        ' past the layout size are ignored.
                        strctTemp = DirectCast(myBuffer, HPStruct)
                    End If

                    'Free the allocated global heap memory
                    Marshal.FreeHGlobal(ptr)

                    'Return the structure variable
                    FromString = strctTemp

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character, so a 50-byte array gives a 50-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    'Returns a string right padded with spaces of the correct length for the structure
                    Dim intLength As Integer
                    ' sHPInt holds an HPStruct, so this size is the same 50 bytes that AsString
                    ' measures.
                    intLength = Marshal.SizeOf(sHPInt)

                    ' A Nothing array yields intLength spaces, here 50, which is a blank record of
                    ' the right length.
                    If byteArray Is Nothing Then
                        'Return an empty structure
                        ByteArrayToString = New String(CChar(Space(1)), intLength)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps through the system ANSI code page. Byte 65 becomes "A", and
                            ' bytes of 128 and above depend on that code page.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding emits two bytes per character, low byte first. For example, "AB"
            ''' becomes the four bytes 65, 0, 66, 0.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region ' Private Structures

    End Structure

End Class
