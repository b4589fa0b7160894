' Converts a FIELD_LINK_MASK record between its public fields and a fixed-width character record
' in one of two layouts, chosen by a format string: "QDBI" selects a wider layout that carries
' audit fields, and any other value selects the shorter HP layout. AsString pads each field,
' converts it with QSSHPNET helpers and copies it into a shared private layout structure. That
' structure is then marshaled to unmanaged memory and read back as one character per byte.
' FromString takes the reverse path and returns a new value. Both layout buffers are shared, so
' each conversion overwrites the same buffer. LIABILITY declares the fields, constructor and
' shared layout buffers of a second record.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure FIELD_LINK_MASK
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes an argument
        ''' it never reads, only so Tag and ExtraData start as live objects instead of Nothing;
        ''' FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte size of the chosen layout, which callers can use as a record
        ''' length; a null or unrecognised format string falls to the HP branch.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The value is trimmed and upper-cased first, as in AsString and FromString. Any other
            ' value gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The QDBI layout declares 3+4+2+8+8+8+8+8 = 49 characters across its eight
                    ' fields.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Every error path here first shows a message box, then throws an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as InnerException, so callers
                    ' only see it as text.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout declares 2+2+2+8+8 = 22 characters across its five fields.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Builds the record text for this value in the requested layout by filling the shared
        ''' layout buffer field by field and serializing it; every field of the chosen layout is
        ''' assigned, so nothing left over from an earlier call leaks into the output.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Normalised once so that, for example, " qdbi " selects the QDBI branch, matching
            ' GetSize and FromString.
            Dim lFormat As String = Trim(UCase(DataFormatString))

            If lFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A Nothing field is written as spaces of the field width rather than
                        ' failing on PadRight; PadRight only widens short values and never cuts
                        ' long ones.
                        If FlmDiNo IsNot Nothing Then
                            ' The QDBI district number is three characters wide against two in the
                            ' HP layout, so InflateString widens it using "0"; FromString narrows
                            ' it back to two with DeflateString.
                            .FlmDiNo = QSSHPNET.InflateString(FlmDiNo.PadRight(3), 3, "0", False)
                        Else
                            .FlmDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If FlmYrNo IsNot Nothing Then
                            ' The year is stored four wide in QDBI and two wide in HP, converted
                            ' here with the "XXXX" pattern and read back with "XX".
                            .FlmYrNo = QSSHPNET.VBStrToQDBIYear(FlmYrNo.PadRight(4), "XXXX")
                        Else
                            .FlmYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If FlmFieldNo IsNot Nothing Then
                            .FlmFieldNo = QSSHPNET.VBStrToHPStr(FlmFieldNo.PadRight(2), 2)
                        Else
                            .FlmFieldNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If FlmLink IsNot Nothing Then
                            .FlmLink = QSSHPNET.VBStrToHPStr(FlmLink.PadRight(8), 8)
                        Else
                            .FlmLink = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If FlmValue IsNot Nothing Then
                            .FlmValue = QSSHPNET.VBStrToHPStr(FlmValue.PadRight(8), 8)
                        Else
                            .FlmValue = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The audit date and time are written without a null check and appear only
                        ' in the QDBI layout; the HP branch has no place for them.
                        .FlmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FlmAuditDate)
                        If FlmAuditId IsNot Nothing Then
                            .FlmAuditId = QSSHPNET.VBStrToHPStr(FlmAuditId.PadRight(8), 8)
                        Else
                            .FlmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Audit time is rendered as an unsigned number of width 8 with 0 decimals,
                        ' filling the 8-character FlmAuditTime slot.
                        .FlmAuditTime = QSSHPNET.VarToHPUnsignedNum(FlmAuditTime, 8, 0)
                    End With

                    ' Serialization happens only after all fields are set, since it reads the
                    ' whole shared buffer at once.
                    AsString = sQDBIInt.AsString()

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch writes only the five fields its layout declares; audit values
                    ' on this instance are not written out.
                    With sHPInt
                        If FlmDiNo IsNot Nothing Then
                            .FlmDiNo = QSSHPNET.VBStrToHPStr(FlmDiNo.PadRight(2), 2)
                        Else
                            .FlmDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If FlmYrNo IsNot Nothing Then
                            .FlmYrNo = QSSHPNET.VBStrToHPStr(FlmYrNo.PadRight(2), 2)
                        Else
                            .FlmYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If FlmFieldNo IsNot Nothing Then
                            .FlmFieldNo = QSSHPNET.VBStrToHPStr(FlmFieldNo.PadRight(2), 2)
                        Else
                            .FlmFieldNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If FlmLink IsNot Nothing Then
                            .FlmLink = QSSHPNET.VBStrToHPStr(FlmLink.PadRight(8), 8)
                        Else
                            .FlmLink = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If FlmValue IsNot Nothing Then
                            .FlmValue = QSSHPNET.VBStrToHPStr(FlmValue.PadRight(8), 8)
                        Else
                            .FlmValue = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With

                    AsString = sHPInt.AsString()

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into a new FIELD_LINK_MASK and returns it; the fields of
        ''' the instance it is called on stay unchanged, but the shared layout buffer is
        ''' overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As FIELD_LINK_MASK

            Try
                ' Starting from the constructor gives the result live Tag and ExtraData objects;
                ' fields not set below keep their default values.
                Dim lResult As New FIELD_LINK_MASK(Nothing)
                Dim lFormat As String = Trim(UCase(DataFormatString))

                If lFormat = "QDBI" Then
                    ' Parsing replaces the shared buffer, which is then read field by field
                    ' through New String on each char array.
                    sQDBIInt = sQDBIInt.FromString(str)
                    lResult.FlmDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.FlmDiNo), 2, "0", True)
                    lResult.FlmYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FlmYrNo), "XX")
                    lResult.FlmFieldNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlmFieldNo))
                    lResult.FlmLink = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlmLink))
                    lResult.FlmValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlmValue))
                    lResult.FlmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FlmAuditDate))
                    lResult.FlmAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlmAuditId))
                    ' CInt converts the numeric result of HPUnsignedNumToVar with VB rounding; a
                    ' value beyond Integer range raises an overflow that the Catch below turns
                    ' into an ApplicationException.
                    lResult.FlmAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FlmAuditTime), 0))
                Else
                    ' An HP record carries no audit fields, so for this layout the result keeps
                    ' the audit values of a freshly constructed structure.
                    sHPInt = sHPInt.FromString(str)
                    lResult.FlmDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlmDiNo))
                    lResult.FlmYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlmYrNo))
                    lResult.FlmFieldNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlmFieldNo))
                    lResult.FlmLink = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlmLink))
                    lResult.FlmValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlmValue))
                End If

                FromString = lResult

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Serializes this instance; the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses into a new value and returns it boxed as the interface type, leaving this
        ''' instance untouched.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Field order and each SizeConst define the record's byte layout, so reordering or
        ''' resizing a field shifts every later field in the text.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FlmDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FlmYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FlmFieldNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmLink() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmValue() As Char
            ''' <summary>
            ''' Marshals the structure into unmanaged memory and copies it byte for byte into a
            ''' managed array, so the result has exactly Marshal.SizeOf(Me) characters.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim lByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim lIntPtr As IntPtr = Marshal.AllocHGlobal(lSize)

                    Try
                        ' StructureToPtr writes the char arrays at their declared fixed widths; an
                        ' array shorter than its SizeConst is padded and a longer one is cut to
                        ' fit.
                        Marshal.StructureToPtr(Me, lIntPtr, True)
                        Marshal.Copy(lIntPtr, lByteArray, 0, lSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(lIntPtr)
                    End Try

                    AsString = ByteArrayToString(lByteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Reads a record string back into a new layout structure by placing it in unmanaged
            ''' memory as ANSI bytes and marshaling the structure out of that memory.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to the structure size keeps PtrToStructure from reading past the
                    ' string; text longer than the layout is passed through, and only its first
                    ' lSize bytes are read.
                    Dim lIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(str?.PadRight(lSize))
                    Dim lStuff As HPStruct = Marshal.PtrToStructure(lIntPtr, Me.GetType)

                    ' PtrToStructure has already copied the data into managed arrays, so the
                    ' unmanaged block can be freed before returning.
                    Marshal.FreeHGlobal(lIntPtr)

                    FromString = lStuff

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns each byte into one character through Chr, so a 22-byte HP record yields a
            ''' 22-character string; a Nothing array yields a blank string of the layout size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try
                    Dim s As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), s)
                    Else
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, unlike the one-byte-per-character path of
            ''' AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As Encoding = New UnicodeEncoding

                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The QDBI layout: a wider district number and year than HP, plus three audit fields, 49
        ''' characters in all; field order fixes each field's offset in the record text.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FlmDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FlmYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FlmFieldNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmLink() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FlmAuditTime() As Char
            ''' <summary>
            ''' Same marshal-and-copy path as the HP version, over the 49-character QDBI layout.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim lByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim lIntPtr As IntPtr = Marshal.AllocHGlobal(lSize)

                    Try
                        Marshal.StructureToPtr(Me, lIntPtr, True)
                        Marshal.Copy(lIntPtr, lByteArray, 0, lSize)
                    Finally
                        Marshal.FreeHGlobal(lIntPtr)
                    End Try

                    AsString = ByteArrayToString(lByteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Same padded ANSI parse as the HP version; input shorter than 49 characters is padded
            ''' with spaces, so missing trailing fields parse as blanks.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim lIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(str?.PadRight(lSize))
                    Dim lStuff As QDBIStruct = Marshal.PtrToStructure(lIntPtr, Me.GetType)

                    Marshal.FreeHGlobal(lIntPtr)

                    FromString = lStuff

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Identical to the HP version except that a Nothing array yields a blank string sized
            ''' to the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try
                    Dim s As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), s)
                    Else
                        Dim sb As New StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, regardless of layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As Encoding = New UnicodeEncoding

                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>" & NameOf(FIELD_LINK_MASK) & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure


    Partial Public Structure LIABILITY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Caller-owned slots that the constructor initialises to a new Object and an empty
        ''' dictionary; a LIABILITY declared without the constructor leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)


        Public IsDirty As Boolean
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        ''' <summary>
        ''' Date fields that are never assigned hold Date.MinValue and numeric fields hold zero, so
        ''' those defaults are what an unset record carries.
        ''' </summary>
        Public DateEnt As Date
        Public DatePaid As Date
        Public WrNo As String
        Public InvDate As Date
        Public InvNo As String
        Public VeNo As String
        Public Acctclass As String
        Public Amount As Double
        Public Batch As Integer
        Public Flag As String
        Public Hold As String
        Public UTrate As Double
        Public UAmount As Double
        Public UOb4 As String
        Public UOb2 As String
        Public Lb1099 As String
        Public DiscountPct As Double
        Public OverrideTrans As String
        Public Velposted As String
        Public DiscountFlag As String
        Public Filler As String
        Public ViDi As String
        Public ViVe As String
        Public ViInv As String
        Public VeAddrNo As String
        Public PaymentDueDate As Date
        Public XDdStatus As String
        Public XDdAuditId As String
        Public XDdAuditDate As Date
        Public XDdAuditTime As Integer
        Public DescRfu As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' Held once per type rather than per value, so every LIABILITY conversion that uses these
        ''' buffers overwrites the same instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is not read; it exists only because a VB structure cannot declare a
        ''' parameterless constructor, and calling it gives Tag and ExtraData live objects.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure


End Class
