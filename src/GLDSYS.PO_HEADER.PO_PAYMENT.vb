' Converts fixed-width text records to and from structures of fixed-length character fields in two
' layouts, HP and QDBI. It also declares PO_PAYMENT, a structure of typed public fields whose
' GetSize reports the byte length of whichever layout a format name selects. In each layout,
' AsString marshals the structure into unmanaged memory, copies the bytes out and turns each byte
' into one character through ByteArrayToString. FromString goes the other way, reading the
' structure back from an ANSI copy of a string. The shared instances sHPInt and sQDBIInt are used
' only to measure layout sizes, and every catch block here shows a message box before throwing an
' ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Data


Partial Public Class GLDSYS
#Region "PoHead Client Structure and Methods"

    Partial Public Structure PO_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP layout: twenty fixed-length character fields laid out back to back, in declaration
        ''' order. With one byte per character under the default ANSI marshaling the record is 164
        ''' bytes (4+2+2+6+8+8+8+6+1+1+30+6+2+2+8+4+8+50+4+4). Reordering or resizing any field
        ''' shifts every field after it, so PohxNo, for example, starts at byte 8 only because the
        ''' three fields before it total 4+2+2.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxHeaderLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxVeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PohxApprovedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PohxEcommerceFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PohxDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxReqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxVeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PohxRfu() As Char

            ''' <summary>
            ''' These two fields follow the 50-character PohxRfu directly, at byte offsets 156 and
            ''' 160 of the HP record; the blank line above them has no effect on layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxAtiLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxAtiMax() As Char

            ''' <summary>
            ''' The structure is written into a freshly allocated unmanaged block of exactly SizeOf
            ''' bytes, copied into a managed array and mapped byte by byte to characters, so the
            ''' result for HP is always 164 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Dim ReturnValue As String
                Try
                    ' Both the buffer length and the copy length come from the same SizeOf value,
                    ' so Marshal.Copy fills the buffer exactly and never overruns it.
                    Dim iTypeSize As Integer = Marshal.SizeOf(Me)
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iTypeSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, myBuffer, 0, iTypeSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ReturnValue = ByteArrayToString(myBuffer)
                Catch objException As Exception
                    ' The dialog appears before the rethrow, so a caller that catches the
                    ' ApplicationException cannot suppress it. The new exception carries the
                    ' original message and stack trace only as text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged. A shorter string is first padded
            ''' with spaces to a full record of Marshal.SizeOf characters, because the structure is
            ''' read from the start of the ANSI copy of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim ReturnValue As HPStruct
                Try
                    Dim iTypeSize As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded. A string longer than the record is not cut,
                    ' but PtrToStructure reads only its first SizeOf bytes, so the excess is
                    ' ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iTypeSize)))
                    ' Me.GetType() only names the layout to read; the values already held in Me
                    ' play no part in the result.
                    Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    ReturnValue = retStruct
                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            ''' <summary>
            ''' Each byte becomes one character through Chr, so a zero byte becomes a Chr(0)
            ''' character rather than a space, and bytes above 127 are read through the system ANSI
            ''' code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ReturnValue As String
                Try
                    Dim iStructLen As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of 164 spaces, sized from the shared
                    ' HP instance, instead of an empty string.
                    If byteArray Is Nothing Then
                        ReturnValue = New String(CChar(Space(1)), iStructLen)
                    Else
                        Dim oResult As New StringBuilder
                        For Each bByte As Byte In byteArray
                            oResult.Append(Chr(bByte))
                        Next
                        ReturnValue = oResult.ToString
                    End If
                Catch objException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian through UnicodeEncoding, two bytes per character, so
            ''' a 164-character record becomes 328 bytes. It therefore does not undo
            ''' ByteArrayToString, which works with one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim ReturnValue() As Byte
                Try
                    Dim enc As New UnicodeEncoding
                    ReturnValue = enc.GetBytes(str)
                Catch objException As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout: same field names and order as HP, but PohxDist is 3 wide instead of 2,
        ''' PohxYear 4 instead of 2 and PohxAuditId 8 instead of 4. The record is therefore 171
        ''' bytes, 7 more than HP. Every field after PohxDist sits at a different offset, e.g.
        ''' PohxNo begins at byte 11 here rather than 8.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxHeaderLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PohxDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxVeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PohxApprovedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PohxEcommerceFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PohxDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PohxReqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxVeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PohxType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxAuditDate() As Char
            ''' <summary>
            ''' Twice the HP width of 4; this field and the two above it account for the 7-byte
            ''' difference between the layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PohxAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PohxRfu() As Char

            ''' <summary>
            ''' Here the two trailing fields sit at offsets 163 and 167, seven bytes later than in
            ''' the HP record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxAtiLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PohxAtiMax() As Char

            ''' <summary>
            ''' Same marshaling path as the HP AsString, but the result is 171 characters long
            ''' because the QDBI layout is wider.
            ''' </summary>
            Friend Function AsString() As String
                Dim ReturnValue As String
                Try
                    Dim iTypeSize As Integer = Marshal.SizeOf(Me)
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iTypeSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, myBuffer, 0, iTypeSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ReturnValue = ByteArrayToString(myBuffer)
                Catch objException As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged. A shorter string is first padded
            ''' with spaces to a full record of Marshal.SizeOf characters, because the structure is
            ''' read from the start of the ANSI copy of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim ReturnValue As QDBIStruct
                Try
                    Dim iTypeSize As Integer = Marshal.SizeOf(Me)
                    ' The padding target is the QDBI size of 171, so a 164-character HP record
                    ' passed here gains seven trailing spaces. Its fields after PohxDist are then
                    ' read at the wrong offsets.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iTypeSize)))
                    Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    ReturnValue = retStruct
                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ReturnValue As String
                Try
                    ' The blank record for a Nothing array is 171 spaces, sized from the shared
                    ' QDBI instance.
                    Dim iStructLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ReturnValue = New String(CChar(Space(1)), iStructLen)
                    Else
                        Dim oResult As New StringBuilder
                        For Each bByte As Byte In byteArray
                            oResult.Append(Chr(bByte))
                        Next
                        ReturnValue = oResult.ToString
                    End If
                Catch objException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as the HP helper, giving 342 bytes for a full 171-character
            ''' QDBI record.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim ReturnValue() As Byte
                Try
                    Dim enc As New UnicodeEncoding
                    ReturnValue = enc.GetBytes(str)
                Catch objException As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_HEADER.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                End Try
                Return ReturnValue
            End Function
        End Structure

    End Structure

#End Region

        Partial Public Structure PO_PAYMENT
            Implements TELTANORNetBase.IMasterfileRetriever

            ''' <summary>
            ''' Tag and ExtraData are created only by the parameterized constructor. A PO_PAYMENT
            ''' declared without it, or made with New PO_PAYMENT(), has both fields as Nothing.
            ''' </summary>
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            Public IsDirty As Boolean

            ''' <summary>
            ''' These typed fields carry no MarshalAs attributes, so this structure fixes no field
            ''' widths or byte positions for them.
            ''' </summary>
            Public RefDist As String
            Public RefYear As String
            Public No As String
            Public Line As String
            Public DateEnt As Date
            Public Status As String
            Public DatePaid As Date
            Public WrNo As String
            Public InvDate As Date
            Public InvNo As String
            Public Liq As Double
            Public Amount As Double
            Public Batch As Integer
            Public Flag As String
            Public Hold As String
            Public UTrate As Double
            Public UAmount As Double
            Public UOb4 As String
            Public UOb2 As String
            Public Pm1099 As String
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
            Public Rfu As String
            Public AuditDate As Date
            Public AuditId As String
            Public AuditTime As Integer
            Public DescRfu As String

            Public SeqNo As String

            ''' <summary>
            ''' Shared blank instances that Marshal.SizeOf measures. The size depends only on the
            ''' layout attributes, never on the field values, so one instance per layout serves
            ''' every caller.
            ''' </summary>
            Private Shared sHPInt As New HPStruct
            Private Shared sQDBIInt As New QDBIStruct

            ''' <summary>
            ''' Visual Basic structures cannot declare a parameterless constructor, so this one
            ''' takes a parameter it never reads. Its only effect is to give Tag a new object and
            ''' ExtraData an empty dictionary.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
            End Sub

            ''' <summary>
            ''' Returns the record byte length for a format name, compared after trimming and
            ''' uppercasing. " qdbi " yields 171, while "HP", "MPE", an empty string or any other
            ''' text falls through to the HP size of 164.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                Dim ReturnValue As Integer
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ReturnValue = Marshal.SizeOf(sQDBIInt)
                    Catch objException As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_PAYMENT.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_PAYMENT.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' This branch is the default for every name other than QDBI. The MPE
                        ' wording in its error message is only a label, and no name is checked
                        ' here.
                        ReturnValue = Marshal.SizeOf(sHPInt)
                    Catch objException As Exception
                        MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_PAYMENT.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_PAYMENT.  message>" + objException.Message.ToString + "<stacktrace>" + objException.StackTrace.ToString)
                    End Try
                End If
                Return ReturnValue
            End Function

        End Structure
    End Class
