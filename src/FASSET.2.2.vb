Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class FASSET
    ''' <summary>
    ''' CATEGORY Structure and Friendly functions for interacting with the CATEGORY Masterfile.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure CATEGORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Does nothing, just lets you make a new instance.
        ''' </summary>
        ''' <param name="dummy">"dummy" or whatever.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' dummy is never read. A structure's default value leaves Tag and ExtraData as
            ' Nothing, so this constructor is the way to get both created; FromString builds its
            ' result through it.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' IsDirty, Tag and ExtraData are never written to or read from a record by either layout.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public No As String
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' The three audit fields take part only in the QDBI layout; the other layout neither
        ''' writes nor fills them.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As Integer
        ''' <summary>
        ''' Determines the size of this structure in sequential allocation
        ''' </summary>
        ''' <param name="DataFormatString">"QDBI" for Audit fields included, "MPE" for just the Record Length, or anything else for just the data fields without audit information.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The token is trimmed and upper-cased first, as AsString and FromString do, so
            ' "qdbi" or " QDBI" get the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' "MPE" and every other token fall through to here. The HP record is 2+2+30+8
                    ' = 42 bytes.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' These are shared scratch buffers. Every CATEGORY value fills the same two instances, so
        ''' each call overwrites what the previous call left in them.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' Public Friendly version of ToString in this structure that can handle some different formats.
        ''' </summary>
        ''' <param name="DataFormatString">"QDBI" for Audit fields included, "MPE" for just the Record Length, or anything else for just the data fields without audit information.</param>
        ''' <returns>String representing this structure in memory.</returns>
        ''' <remarks></remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make " qdbi " select the QDBI layout as well.
            Dim tmp As String = Trim(UCase(DataFormatString))
            If tmp = "QDBI" Then
                Try
                    With sQDBIInt
                        'Create space filled variables to begin
                        If DiNo IsNot Nothing Then
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        ' PadRight only lengthens, so a value longer than the width reaches
                        ' VBStrToHPStr at its full length.
                        If No IsNot Nothing Then
                            .No = VBStrToHPStr(No.PadRight(3), 2)
                        Else
                            .No = VBStrToHPStr(Space(3), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If

                        ' Audit values are taken from this instance as they stand; a Date or
                        ' number never set goes out as its default value.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        .AuditId = VarToHPUnsignedNum(AuditId, 8, 0)
                    End With
                    ' The result is built from the shared buffer just filled, so no other call may
                    ' touch sQDBIInt between the With block and this line.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any token other than QDBI, including "MPE" and an empty string, produces the
                    ' 42 byte HP record without audit fields.
                    With sHPInt
                        'Create space filled variables to begin
                        If DiNo IsNot Nothing Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = VBStrToHPStr(No.PadRight(2), 2)
                        Else
                            .No = VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If

                    End With
                    ' Same rule as above: the shared sHPInt must stay unchanged between filling it
                    ' and reading it back.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Public Friendly version of FromString in this structure that can handle some different formats.
        ''' </summary>
        ''' <param name="str">The string to translate.</param>
        ''' <param name="DataFormatString">"QDBI" for Audit fields included, "MPE" for just the Record Length, or anything else for just the data fields without audit information.</param>
        ''' <returns>An instance of this structure.</returns>
        ''' <remarks></remarks>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CATEGORY
            Try
                ' FromString returns a new value and leaves Me unchanged; the result has IsDirty
                ' False and a fresh Tag and ExtraData.
                Dim s As New CATEGORY(Nothing)
                Dim tmp As String = Trim(UCase(DataFormatString))
                If tmp = "QDBI" Then
                    ' Parsing replaces the shared buffer, so a later AsString starts from this
                    ' parsed content until it overwrites each field.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        s.DiNo = DeflateString(New String(.DiNo), 2, "0", True)
                        s.No = HPStrToVBStr(New String(.No))
                        s.Name = HPStrToVBStr(New String(.Name))
                        s.NameAbbr = HPStrToVBStr(New String(.NameAbbr))

                        s.AuditDate = HPUnsignedNumToVBDate(New String(.AuditDate))
                        s.AuditTime = HPUnsignedNumToVar(New String(.AuditTime), 0)
                        s.AuditId = HPUnsignedNumToVar(New String(.AuditId), 0)
                    End With
                Else
                    ' In this layout the audit fields of the result keep their defaults: the
                    ' default Date value and 0 for AuditTime and AuditId.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        s.DiNo = HPStrToVBStr(New String(.DiNo))
                        s.No = HPStrToVBStr(New String(.No))
                        s.Name = HPStrToVBStr(New String(.Name))
                        s.NameAbbr = HPStrToVBStr(New String(.NameAbbr))
                    End With
                End If
                FromString = s
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read; the record is always built from this instance.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The CATEGORY returned is a structure, so the interface reference holds a boxed copy, not
        ''' this instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP Image structure
        ''' </summary>
        ''' <remarks></remarks>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Reference DI No. (2-structure-1)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            ''' <summary>
            ''' CATEGORY Code (2-structure-1)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char
            ''' <summary>
            ''' Description (30-structure-1)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            ''' <summary>
            ''' Description Abbreviation (8-Structure-1)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char

            ''' <summary>
            ''' Friendly version of ToString which returns a binary string.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' Size here is 42 bytes: DiNo at offset 0, No at 2, Name at 4, NameAbbr at 34.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrForMarshal As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nSize)

                    ' Field declaration order fixes these offsets, so any change to it changes the
                    ' record read back from existing data.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrForMarshal, True)
                        Runtime.InteropServices.Marshal.Copy(ptrForMarshal, byteArray, 0, nSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrForMarshal)
                    End Try

                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Friendly version of FromString.  Takes a binary string.
            ''' </summary>
            ''' <param name="str">Binary String representation.</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As CATEGORY.HPStruct
                Try
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 42 characters, because
                    ' PtrToStructure reads a full record from the start of the copied buffer.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    Dim returnValue As CATEGORY.HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), CATEGORY.HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a Byte array to a String of the correct size
            ''' </summary>
            ''' <param name="byteArray">Byte array to convert</param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A missing array yields 42 spaces, the size of the HP record.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), nSize)
                        Exit Function
                    Else
                        Dim bld As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            bld.Append(Chr(b))
                        Next
                        ByteArrayToString = bld.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a String to a Byte Array
            ''' </summary>
            ''' <param name="str">String to convert.</param>
            ''' <returns>Byte()</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Two bytes per character, so a 42 character record would give 84 bytes.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
