' Maps fixed-width text records to and from marshalled structures, and reports record lengths for
' two storage formats. Inside D_STORES_ENC, the private HPStruct and QDBIStruct describe the same
' kind of record at different field widths. AsString marshals a filled structure into unmanaged
' memory and reads it back one byte per character. FromString pads a string to the layout size and
' marshals it back into a new structure. D_VENDOR_ADDR holds a vendor address as plain public
' fields, and its GetSize picks a layout by format name and returns that layout's marshalled size.
' Each conversion and size routine shows a message box on failure and then throws an
' ApplicationException.
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

#Region " Stores "
    Partial Public Structure D_STORES_ENC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record for the HP format. Fields are laid out in declaration order with no
        ''' gaps, and under the default ANSI marshalling each Char takes one byte. The widths
        ''' therefore sum to a 178-byte record: RefDist is at offsets 0–1, No at 2–7, and so on up
        ''' to AuditTime at 174–177. Reordering a field or changing a SizeConst moves every later
        ''' field and changes what Marshal.SizeOf reports.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' ByValArray stores the characters inline at a fixed count rather than as a reference,
            ''' which is what makes the record fixed-width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Zero() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDist1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend No1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DescFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)> _
            Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Fund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Version() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DelFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Serialises the structure to its fixed-width text form. The layout is marshalled into
            ''' a new unmanaged buffer of Marshal.SizeOf bytes, copied into a managed byte array,
            ''' and each byte becomes one character. The result has one character per record byte,
            ''' so for this layout it is 178 characters long, matching the length FromString pads
            ''' to.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    Dim returnStr As String
                    ' Marshal.SizeOf measures the unmanaged layout, not the managed structure, so
                    ' this is the record width in bytes.
                    iSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, iSize)
                    Finally
                        ' Freed in Finally so the unmanaged buffer is released even when
                        ' marshalling or the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    returnStr = ByteArrayToString(byteArray)
                    Return returnStr
                Catch ex As System.Exception
                    ' The message box blocks until it is dismissed. The error is then rethrown as
                    ' an ApplicationException whose text carries the original message and stack
                    ' trace; the original exception object itself is not attached.
                    MsgBox("Error in Internal AsString." & _
                           "  Class>GLDSYS and structure>D_STORES_ENC." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a fixed-width string; Me supplies only its size and type,
            ''' and its field values are not read. Each character becomes one byte, so a
            ''' 10-character string yields 178 bytes after padding, with the last 168 being spaces.
            ''' Characters past position 178 are ignored. A Nothing string fails at PadRight and
            ''' surfaces as an ApplicationException.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character. PtrToStructure
                    ' reads a full layout's worth of bytes from this buffer, so str is
                    ' padded with spaces to at least that many characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(iSize))
                    Dim obj As Object
                    ' PtrToStructure reads Marshal.SizeOf bytes from the buffer into a new boxed
                    ' HPStruct, splitting them into the char arrays in field order.
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim dummy As HPStruct
                    dummy = CType(obj, HPStruct)
                    ' The buffer from StringToHGlobalAnsi has to be released with FreeHGlobal once
                    ' the structure has been copied out of it.
                    Marshal.FreeHGlobal(ptr)
                    Return dummy
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>GLDSYS and structure>D_STORES_ENC." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into the character that Chr gives for it, keeping the length, so 178
            ''' bytes become 178 characters. Bytes above 127 map through the system ANSI code page,
            ''' in keeping with the ANSI conversion FromString uses.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    ' The check runs before iteration, so a missing array gives a blank record of
                    ' full layout width rather than an empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString." & _
                    "  Class>GLDSYS and structure>D_STORES_ENC." & _
                    "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 little-endian, so each character
            ''' becomes two bytes: "AB" gives 41 00 42 00. This is not the one-byte-per-character
            ''' form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.Encoding = New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray." & _
                    "  Class>GLDSYS and structure>D_STORES_ENC." & _
                    "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed-width record for the QDBI format. It drops the Zero, RefDist1, No1 and Dist fields
        ''' of the HP layout and widens others: RefDist 2→3, Desc 22→40, Acctclass 40→50, Amount
        ''' 8→16, and the audit fields 4→8. At one byte per Char the widths sum to 227 bytes. As
        ''' with HPStruct, field order and the SizeConst values fix every offset.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DescFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Fund() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Version() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DelFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshal-and-copy conversion as HPStruct.AsString, producing 227 characters for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    Dim returnStr As String
                    iSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    returnStr = ByteArrayToString(byteArray)
                    Return returnStr
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString." & _
                           "  Class>GLDSYS and structure>D_STORES_ENC." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same conversion as HPStruct.FromString, except that a Nothing string is handed to
            ''' StringToHGlobalAnsi unpadded instead of failing at PadRight.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to 227 characters makes sure PtrToStructure finds enough bytes. A
                    ' 300-character string is still copied whole, and only its first 227 bytes are
                    ' read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim obj As Object
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim dummy As QDBIStruct
                    dummy = CType(obj, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return dummy
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>GLDSYS and structure>D_STORES_ENC." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Identical to HPStruct.ByteArrayToString, except that a Nothing array yields spaces
            ''' sized to the sQDBIInt layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString." & _
                    "  Class>GLDSYS and structure>D_STORES_ENC." & _
                    "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UTF-16 encoding, two bytes per character, as in HPStruct.StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.Encoding = New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray." & _
                    "  Class>GLDSYS and structure>D_STORES_ENC." & _
                    "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray." & _
                                                          "  Class>GLDSYS and structure>D_STORES_ENC." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure
#End Region

#Region " Vendor Address "

    Partial Public Structure D_VENDOR_ADDR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by Sub New(String); a value created with Dim or New
        ''' without arguments leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public VeaDiNo As String
        Public VeaVeNo As String
        Public VeaAddrNo As String
        Public VeaDist As String
        Public VeaVendor As String
        Public VeaName As String
        Public VeaAddr1 As String
        Public VeaAddr2 As String
        Public VeaAddr3 As String
        Public VeaCity As String
        Public VeaState As String
        Public VeaZip As String
        Public VeaComment As String
        Public VeaType As String
        Public VeaParmData As String
        Public VeaAuditDate As Date
        Public VeaAuditId As String
        Public VeaAuditTime As Integer

        ''' <summary>
        ''' GetSize passes these to Marshal.SizeOf, whose result depends on the layout, not on the
        ''' field contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' The argument is ignored. A Structure cannot declare a parameterless Sub New, so taking a
        ''' parameter is what lets callers get Tag and ExtraData initialised.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record length for a storage format. The name is trimmed and
        ''' upper-cased first, so "QDBI" in any case selects that layout. Every other value,
        ''' including Nothing, falls through to the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Each branch has its own handler, so the error text names the lookup that failed:
                ' GetSizeQDBI here, GetSizeMPE in the other branch.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI." & _
                           "  Class>GLDSYS and structure>D_VENDOR_ADDR." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI." & _
                                                          "  Class>GLDSYS and structure>D_VENDOR_ADDR." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Reached for any name other than QDBI, so an unrecognised or mistyped format
                    ' silently gets the HP record length.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE." & _
                           "  Class>GLDSYS and structure>D_VENDOR_ADDR." & _
                           "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE." & _
                                                          "  Class>GLDSYS and structure>D_VENDOR_ADDR." & _
                                                          "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

#End Region

End Class
