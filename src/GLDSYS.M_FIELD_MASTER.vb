' Converts a field-master record between its in-memory form and a fixed-width character string in
' one of two layouts, QDBI or HP, chosen by a format name. AsString copies each property into a
' scratch structure (sQDBIInt or sHPInt) and pads text to its width. It then marshals that
' structure to unmanaged memory and reads the bytes back one character per byte. FromString runs
' the same path backwards, loading the string into the scratch structure and converting each
' fixed-width field into a new M_FIELD_MASTER. ObjectToString and StringToObject expose these two
' through IMasterfileRetriever. The scratch structures are reached from Shared members, so they
' are shared by all values, and each conversion overwrites what the previous one left there.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Text

Partial Public Class GLDSYS

    Partial Public Structure M_FIELD_MASTER
        Implements IMasterfileRetriever


        ''' <summary>
        ''' The parameter is never read. It only gives the structure a constructor that can be
        ''' called, because a structure's default value leaves Tag and ExtraData as Nothing.
        ''' FromString passes Nothing here and still gets both initialized.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the byte length of the marshaled record for the chosen layout: 56 for QDBI and
        ''' 72 for any other format name. These are the sums of the ByValArray widths in QDBIStruct
        ''' and HPStruct, with each Char taking one byte. Being Shared, it reads the shared scratch
        ''' structures and needs no instance.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim retVal As Integer

            ' As in AsString and FromString, case and surrounding blanks are ignored, so a value
            ' such as "qdbi" gets the QDBI size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    retVal = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' On failure the user first sees a message box, and then the caller gets an
                    ' ApplicationException carrying the same text with the original message and
                    ' stack trace. Each catch block in this structure follows that pattern.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            Else
                Try
                    retVal = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If

            Return retVal
        End Function
        ''' <summary>
        ''' Builds the fixed-width record for the chosen layout from this value's properties and
        ''' returns it as a string whose length equals the marshaled size, for example 72 characters
        ''' for the HP layout. Only the shared scratch structure is changed; the properties
        ''' themselves are left as they are.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim str As String
            Dim DFS As String = Trim(UCase(DataFormatString))

            If DFS = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text property is padded with blanks to its field width, and a
                        ' Nothing property becomes all blanks, so every char array is set before
                        ' marshaling. PadRight only lengthens, so a longer value reaches
                        ' VBStrToHPStr at full length, with the width passed beside it.
                        If FieldId IsNot Nothing Then
                            .FieldId = VBStrToHPStr(FieldId.PadRight(4), 4)
                        Else
                            .FieldId = VBStrToHPStr(Space(4), 4)
                        End If
                        If FieldName IsNot Nothing Then
                            .FieldName = VBStrToHPStr(FieldName.PadRight(12), 12)
                        Else
                            .FieldName = VBStrToHPStr(Space(12), 12)
                        End If
                        If FieldNameShort IsNot Nothing Then
                            .FieldNameShort = VBStrToHPStr(FieldNameShort.PadRight(8), 8)
                        Else
                            .FieldNameShort = VBStrToHPStr(Space(8), 8)
                        End If
                        If FieldMnemonic IsNot Nothing Then
                            .FieldMnemonic = VBStrToHPStr(FieldMnemonic.PadRight(2), 2)
                        Else
                            .FieldMnemonic = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Numbers and dates go through the unsigned-number converters in this
                        ' branch, while the HP branch uses the COMP converters for the same
                        ' properties.
                        .FieldSize = VarToHPUnsignedNum(FieldSize, 4, 0)
                        If FieldType IsNot Nothing Then
                            .FieldType = VBStrToHPStr(FieldType.PadRight(1), 1)
                        Else
                            .FieldType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = VBStrToHPStr(Space(1), 1)
                        End If
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        If AuditId IsNot Nothing Then
                            ' AuditId is 8 characters wide in the QDBI layout but only 4 in the HP
                            ' layout below.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' With acts on the shared field itself rather than a copy, so the
                        ' assignments above change sQDBIInt in place before it is marshaled here.
                        str = sQDBIInt.AsString()
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            Else
                ' Any format name other than QDBI, including a misspelled one, uses the HP layout,
                ' which adds the 30-character Rfu field.
                Try
                    With sHPInt
                        If FieldId IsNot Nothing Then
                            .FieldId = VBStrToHPStr(FieldId.PadRight(4), 4)
                        Else
                            .FieldId = VBStrToHPStr(Space(4), 4)
                        End If
                        If FieldName IsNot Nothing Then
                            .FieldName = VBStrToHPStr(FieldName.PadRight(12), 12)
                        Else
                            .FieldName = VBStrToHPStr(Space(12), 12)
                        End If
                        If FieldNameShort IsNot Nothing Then
                            .FieldNameShort = VBStrToHPStr(FieldNameShort.PadRight(8), 8)
                        Else
                            .FieldNameShort = VBStrToHPStr(Space(8), 8)
                        End If
                        If FieldMnemonic IsNot Nothing Then
                            .FieldMnemonic = VBStrToHPStr(FieldMnemonic.PadRight(2), 2)
                        Else
                            .FieldMnemonic = VBStrToHPStr(Space(2), 2)
                        End If
                        .FieldSize = VarToCOMP(FieldSize, 4, 0)
                        If FieldType IsNot Nothing Then
                            .FieldType = VBStrToHPStr(FieldType.PadRight(1), 1)
                        Else
                            .FieldType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = VBStrToHPStr(Space(1), 1)
                        End If
                        .AuditDate = VBDateToCOMP(AuditDate)
                        If AuditId IsNot Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        ' Rfu exists only in the HP layout; the QDBI branch neither writes nor
                        ' reads it.
                        If Rfu IsNot Nothing Then
                            .Rfu = VBStrToHPStr(Rfu.PadRight(30), 30)
                        Else
                            .Rfu = VBStrToHPStr(Space(30), 30)
                        End If
                        str = sHPInt.AsString()
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If

            Return str
        End Function
        ''' <summary>
        ''' Parses a record string in the chosen layout into a new M_FIELD_MASTER and returns it. Me
        ''' supplies only the scratch structure, and the returned value gets fresh Tag and ExtraData
        ''' rather than copies of this one's. In the QDBI case Rfu is left at its default, because
        ''' that layout has no such field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_FIELD_MASTER
            Try
                Dim retVal As New M_FIELD_MASTER(Nothing)
                Dim DFS As String = Trim(UCase(DataFormatString))
                If DFS = "QDBI" Then
                    ' The parsed structure is stored back into the shared field before its fields
                    ' are read, replacing whatever the last AsString left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each fixed-width char array back into a string of its
                    ' width, for example 12 characters for FieldName, before HPStrToVBStr converts
                    ' it.
                    retVal.FieldId = HPStrToVBStr(New String(sQDBIInt.FieldId))
                    retVal.FieldName = HPStrToVBStr(New String(sQDBIInt.FieldName))
                    retVal.FieldNameShort = HPStrToVBStr(New String(sQDBIInt.FieldNameShort))
                    retVal.FieldMnemonic = HPStrToVBStr(New String(sQDBIInt.FieldMnemonic))
                    retVal.FieldSize = HPUnsignedNumToVar(New String(sQDBIInt.FieldSize), 0)
                    retVal.FieldType = HPStrToVBStr(New String(sQDBIInt.FieldType))
                    retVal.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                    retVal.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    retVal.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    retVal.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    retVal.FieldId = HPStrToVBStr(New String(sHPInt.FieldId))
                    retVal.FieldName = HPStrToVBStr(New String(sHPInt.FieldName))
                    retVal.FieldNameShort = HPStrToVBStr(New String(sHPInt.FieldNameShort))
                    retVal.FieldMnemonic = HPStrToVBStr(New String(sHPInt.FieldMnemonic))
                    retVal.FieldSize = COMPToVar(New String(sHPInt.FieldSize), 0)
                    retVal.FieldType = HPStrToVBStr(New String(sHPInt.FieldType))
                    retVal.Filler = HPStrToVBStr(New String(sHPInt.Filler))
                    retVal.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    retVal.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    retVal.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                    retVal.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
                End If

                Return retVal
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                            "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                               "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read; the string always describes Me's own properties.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. This value's own fields stay
        ''' unchanged, so callers must use the return value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return Me.FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Byte-exact image of the HP record. With sequential layout and one byte per Char, the
        ''' fields start at offsets 0, 4, 16, 24, 26, 28, 29, 30, 34, 38 and 42, for 72 bytes in
        ''' all. Reordering or resizing a field moves every later offset and changes what GetSize
        ''' returns.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> _
            Friend FieldId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=12)> _
            Friend FieldName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> _
            Friend FieldNameShort As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> _
            Friend FieldMnemonic As Char()
            ''' <summary>
            ''' FieldSize is two characters wide here, against four in QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> _
            Friend FieldSize As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> _
            Friend FieldType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> _
            Friend Filler As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> _
            Friend AuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> _
            Friend AuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> _
            Friend AuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=30)> _
            Friend Rfu As Char()

            ''' <summary>
            ''' Marshals the structure into a temporary unmanaged buffer of SizeOf bytes, copies
            ''' those bytes into a managed array, and maps them one per character, so the string
            ''' length equals the structure size. The buffer is freed in Finally, so it is released
            ''' even when StructureToPtr throws.
            ''' </summary>
            Friend Function AsString() As String
                Dim retVal As String

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The bound is size minus one because a Visual Basic array declaration gives
                    ' the upper bound, which yields exactly size elements.
                    Dim a(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    retVal = ByteArrayToString(a)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

                Return retVal
            End Function
            ''' <summary>
            ''' Reads a record string back into a new HPStruct. The string is padded with blanks to
            ''' the structure size so the ANSI buffer holds enough bytes for PtrToStructure. For
            ''' example, a 10-character input gets 62 trailing blanks, so every field after the
            ''' first ten characters reads as blanks, while characters past the 72nd are not read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Dim retVal As HPStruct

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing string is passed through unpadded. StringToHGlobalAnsi then
                    ' returns a zero pointer, PtrToStructure returns Nothing for it, and the If
                    ' below substitutes an empty HPStruct whose arrays are Nothing.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim stru As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())

                    retVal = If(stru IsNot Nothing, CType(stru, HPStruct), New HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

                Return retVal
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so a 72-byte array gives a 72-character
            ''' string. A Nothing array yields blanks the length of the HP record, 72, whichever
            ''' layout produced the call.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim retVal As String

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), size)
                        Return retVal
                    End If

                    Dim str As New StringBuilder
                    For Each b As Byte In byteArray
                        str.Append(Chr(b))
                    Next
                    retVal = str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

                Return retVal
            End Function
            ''' <summary>
            ''' Encodes with UTF-16 little-endian, two bytes per character, so a 72-character string
            ''' gives 144 bytes. Its output is therefore not the reverse of ByteArrayToString's
            ''' one-byte-per-character mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record keeps HPStruct's field order but drops Rfu and widens FieldSize to 4
            ''' characters and the audit fields to 8 each. That gives offsets 0, 4, 16, 24, 26, 30,
            ''' 31, 32, 40 and 48, and 56 bytes in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=4)> Friend FieldId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=12)> Friend FieldName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=8)> Friend FieldNameShort As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=2)> Friend FieldMnemonic As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=4)> Friend FieldSize As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=1)> Friend FieldType As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=1)> Friend Filler As Char()
            ''' <summary>
            ''' The three audit fields are 8 characters each here, twice their HP width, so the two
            ''' layouts diverge from offset 26 onward.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=8)> Friend AuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=8)> Friend AuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
                   Sizeconst:=8)> Friend AuditTime As Char()

            ''' <summary>
            ''' Follows the same marshal-and-copy path as HPStruct.AsString, giving a 56-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Dim retVal As String

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim a(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    retVal = ByteArrayToString(a)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

                Return retVal
            End Function
            ''' <summary>
            ''' Follows the same padding and parse steps as HPStruct.FromString, padding to 56
            ''' characters. A Nothing string yields a QDBIStruct whose arrays are Nothing.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Dim retVal As QDBIStruct

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim stru As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())

                    retVal = If(stru IsNot Nothing, CType(stru, QDBIStruct), New QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_FIELD_MASTER.  " &
                              "message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

                Return retVal
            End Function
        End Structure

    End Structure
End Class
