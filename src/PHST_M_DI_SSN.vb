' Maps the fields MdsDiNo, MdsSsn0, MdsSsn, two record ids and three audit fields to and from one
' of two fixed-width string layouts, chosen by a format name. The public AsString trims and
' upper-cases the name. "QDBI" fills the shared QDBIStruct value, and any other name fills the
' shared HPStruct value. Each field is converted by the QSSHPNET helpers, and the nested
' structure's AsString then marshals the value into a string. FromString runs the reverse path,
' parsing into the same shared value and copying the converted fields into a new instance.
' ObjectToString and StringToObject route the IMasterfileRetriever calls to these two methods.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure PHST_M_DI_SSN
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Tag, ExtraData and IsDirty are written to neither layout, so they never survive a round trip
    ''' through AsString and FromString.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

    ''' <summary>
    ''' MdsDiNo takes two characters in the HP layout and three in the QDBI layout.
    ''' </summary>
    Public MdsDiNo As String
    ''' <summary>
    ''' MdsSsn0 exists only in the HP layout; reading a QDBI string leaves it at 0.
    ''' </summary>
    Public MdsSsn0 As Integer
    Public MdsSsn As Integer
    Public MdsRecordId1 As String
    Public MdsRecordId2 As String
    ''' <summary>
    ''' The three audit fields exist only in the QDBI layout; reading an HP string leaves the
    ''' strings Nothing and MdsAuditDate at the default Date.
    ''' </summary>
    Public MdsAuditId As String
    Public MdsAuditDate As Date
    Public MdsAuditTime As String

        ''' <summary>
        ''' Every AsString and FromString call overwrites one of these shared values and reads its
        ''' result back before returning. GetSize and ByteArrayToString also use them as SizeOf
        ''' targets.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the argument only selects this
        ''' constructor and is never read. An instance made with Dim alone has Tag and ExtraData set
        ''' to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
        ''' also selects the QDBI layout; any other value returns the HP size. HPStruct widths
        ''' 2+1+9+1+1 add up to 14 characters and QDBIStruct widths 3+9+1+1+8+8+8 to 38.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf works on the unfilled shared value because the size comes from the
                    ' MarshalAs widths, not from the current array contents.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dataFormat As String

            ' A Nothing or unmatched name fails the "QDBI" comparison below and selects the HP
            ' layout.
            dataFormat = Trim(UCase(DataFormatString))

            If dataFormat = "QDBI" Then
                Try
                    ' Because the With target is a shared field, the assignments below change the
                    ' shared value itself, which sQDBIInt.AsString then marshals.
                    With sQDBIInt
                        ' MdsDiNo gets width 3 here against 2 in the HP branch. The read path
                        ' passes width 2 to DeflateString.
                        If Not IsNothing(MdsDiNo) Then
                            .MdsDiNo = QSSHPNET.InflateString(MdsDiNo.PadRight(3), 3, "0", False)
                        Else
                            .MdsDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' MdsSsn is an Integer turned into a nine-character number; MdsSsn0 has no
                        ' slot in this layout.
                        .MdsSsn = QSSHPNET.VarToHPUnsignedNum(MdsSsn, 9, 0)
                        If Not IsNothing(MdsRecordId1) Then
                            .MdsRecordId1 = QSSHPNET.VBStrToHPStr(MdsRecordId1.PadRight(1), 1)
                        Else
                            .MdsRecordId1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IsNothing(MdsRecordId2) Then
                            .MdsRecordId2 = QSSHPNET.VBStrToHPStr(MdsRecordId2.PadRight(1), 1)
                        Else
                            .MdsRecordId2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Each string is padded to at least its width, and Nothing becomes that
                        ' many spaces, before the helper gets the width; "AB" reaches VBStrToHPStr
                        ' as "AB" plus six spaces.
                        If Not IsNothing(MdsAuditId) Then
                            .MdsAuditId = QSSHPNET.VBStrToHPStr(MdsAuditId.PadRight(8), 8)
                        Else
                            .MdsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' MdsAuditDate is a Date value type, so it needs no Nothing check before
                        ' being turned into the eight-character field.
                        .MdsAuditDate = QSSHPNET.VBDateToHPStr(MdsAuditDate, 8)
                        If Not IsNothing(MdsAuditTime) Then
                            .MdsAuditTime = QSSHPNET.VBStrToHPStr(MdsAuditTime.PadRight(8), 8)
                        Else
                            .MdsAuditTime = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' All seven fields of the layout are assigned above, so nothing stored by
                        ' an earlier call reaches this string.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not IsNothing(MdsDiNo) Then
                            .MdsDiNo = QSSHPNET.VBStrToHPStr(MdsDiNo.PadRight(2), 2)
                        Else
                            .MdsDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' MdsSsn0 and MdsSsn fill one and nine characters, at offset 2 and offsets
                        ' 3 to 11 of the 14-character HP string.
                        .MdsSsn0 = QSSHPNET.VarToHPUnsignedNum(MdsSsn0, 1, 0)
                        .MdsSsn = QSSHPNET.VarToHPUnsignedNum(MdsSsn, 9, 0)
                        If Not IsNothing(MdsRecordId1) Then
                            .MdsRecordId1 = QSSHPNET.VBStrToHPStr(MdsRecordId1.PadRight(1), 1)
                        Else
                            .MdsRecordId1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IsNothing(MdsRecordId2) Then
                            .MdsRecordId2 = QSSHPNET.VBStrToHPStr(MdsRecordId2.PadRight(1), 1)
                        Else
                            .MdsRecordId2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PHST_M_DI_SSN
            Dim returnValue As PHST_M_DI_SSN
            Dim dataFormat As String

            Try
                ' Fields are read into a fresh instance, so Me is not changed and the caller's Tag
                ' and ExtraData are not carried over; the constructor gives the result its own Tag
                ' and an empty ExtraData.
                returnValue = New PHST_M_DI_SSN(Nothing)

                dataFormat = Trim(UCase(DataFormatString))

                If dataFormat = "QDBI" Then
                    ' The parsed layout is stored back into the shared field before being read. A
                    ' 38-character string splits as MdsDiNo 0-2, MdsSsn 3-11, the record ids at 12
                    ' and 13, MdsAuditId 14-21, MdsAuditDate 22-29 and MdsAuditTime 30-37.
                    sQDBIInt = sQDBIInt.FromString(str)

                    With sQDBIInt
                        ' The three-character field is passed to DeflateString with width 2, the
                        ' HP width of MdsDiNo.
                        returnValue.MdsDiNo = QSSHPNET.DeflateString(.MdsDiNo, 2, "0", True)
                        returnValue.MdsSsn = QSSHPNET.HPUnsignedNumToVar(.MdsSsn, 0)
                        returnValue.MdsRecordId1 = QSSHPNET.HPStrToVBStr(.MdsRecordId1)
                        returnValue.MdsRecordId2 = QSSHPNET.HPStrToVBStr(.MdsRecordId2)
                        returnValue.MdsAuditId = QSSHPNET.HPStrToVBStr(.MdsAuditId)
                        returnValue.MdsAuditDate = QSSHPNET.HPStrToVBDate(.MdsAuditDate)
                        returnValue.MdsAuditTime = QSSHPNET.HPStrToVBStr(.MdsAuditTime)
                    End With
                Else
                    ' A 14-character HP string splits as MdsDiNo 0-1, MdsSsn0 at 2, MdsSsn 3-11
                    ' and the record ids at 12 and 13.
                    sHPInt = sHPInt.FromString(str)

                    With sHPInt
                        returnValue.MdsDiNo = QSSHPNET.HPStrToVBStr(.MdsDiNo)
                        returnValue.MdsSsn0 = QSSHPNET.HPUnsignedNumToVar(.MdsSsn0, 0)
                        returnValue.MdsSsn = QSSHPNET.HPUnsignedNumToVar(.MdsSsn, 0)
                        returnValue.MdsRecordId1 = QSSHPNET.HPStrToVBStr(.MdsRecordId1)
                        returnValue.MdsRecordId2 = QSSHPNET.HPStrToVBStr(.MdsRecordId2)
                    End With
                End If

                FromString = returnValue
            Catch ex As Exception
                ' The nested FromString shows its own box before rethrowing, so one failing string
                ' can raise two dialogs, the second wrapping the first message.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        ' The string is built from this instance's own fields through AsString with the same
        ' format name.
        Return AsString(DataFormatString)
    End Function
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        ' The returned structure is boxed into the interface type, so the caller gets a value
        ' separate from this instance.
        Return FromString(str, DataFormatString)
    End Function
        ''' <summary>
        ''' HP layout: five Char arrays marshalled in declaration order as fixed blocks of 2, 1, 9,
        ''' 1 and 1 characters.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend MdsDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MdsSsn0() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> Friend MdsSsn() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MdsRecordId1() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MdsRecordId2() As Char

            ''' <summary>
            ''' Follows the same allocate, marshal, copy and free path as QDBIStruct.AsString, sized
            ''' to the HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim a(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shorter input is first padded with spaces to the layout size, because
            ''' PtrToStructure reads that many bytes from the ANSI copy of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing is passed through unpadded; a longer string is copied whole, but
                    ' only its first 14 bytes are read into the structure.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o As Object

                    o = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    FromString = CType(o, HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is read from the shared HP value, so a Nothing array yields 14
                    ' spaces.
                    Dim a As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), a)
                        Exit Function
                    End If
                    Dim c As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes one character through Chr, so the string length equals
                        ' the byte count.
                        c = c & Chr(b).ToString
                    Next
                    ByteArrayToString = c
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding

                    ' Two bytes per character, so a 14-character string gives 28 bytes.
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout: seven Char arrays in declaration order, with the three audit fields
            ''' after the two record ids.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend MdsDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> Friend MdsSsn() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MdsRecordId1() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MdsRecordId2() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend MdsAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend MdsAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend MdsAuditTime() As Char

            ''' <summary>
            ''' Calls the shared ByteArrayToString declared in the other part of this structure,
            ''' which sizes its Nothing fallback from sQDBIInt.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim a(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shorter input is first padded with spaces to 38 characters, so PtrToStructure
            ''' does not read past the ANSI copy of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing is passed through unpadded; characters past the 38th are copied but
                    ' never read.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o As Object

                    o = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    FromString = CType(o, QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
