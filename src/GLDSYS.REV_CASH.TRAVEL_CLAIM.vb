' Converts between REV_CASH records and fixed-width record text, and defines the travel claim
' record with a size lookup for its two record layouts. QDBIStruct.AsString marshals the structure
' into an unmanaged buffer and turns each byte into one character. FromString does the reverse: it
' pads the text, ANSI-encodes it and reads a new structure back from the buffer. TRAVEL_CLAIM
' holds the claim's fields plus two shared layout instances that GetSize measures, choosing
' between them by format name. A TRAVEL_CLAIM must be built with New(String) before its array
' fields, Tag or ExtraData can be used.
Partial Public Class GLDSYS

    Partial Public Structure REV_CASH

        Private Partial Structure HPStruct

            ''' <summary>
            ''' Maps each byte to one character with Chr, so N bytes become an N-character string,
            ''' and an empty array gives an empty string. A Nothing array instead gives a string of
            ''' blanks as long as the marshaled size of sHPInt. Any failure is shown in a message
            ''' box and then rethrown as an ApplicationException carrying the original message and
            ''' stack trace text. Every method here handles errors the same way.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is only used to build the blank result for a Nothing array.
                    Dim tamanio As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), tamanio)
                    End If
                    Dim oBuilder As New System.Text.StringBuilder()
                    For Each nrow As Byte In byteArray
                        oBuilder.Append(Chr(nrow))
                    Next
                    Return oBuilder.ToString()
                Catch err As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with no byte-order mark and two bytes
            ''' per character, so a 10-character string gives 20 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch err As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed-width text record in which each field is a Char array marshaled inline, one byte
        ''' per character, with the width given by SizeConst. Declaration order sets each field's
        ''' offset: Acctclass starts at byte 17 and spans 50, Amount starts at byte 121 and spans
        ''' 16, and AuditTime ends the record at byte 165. Reordering or resizing any field
        ''' therefore shifts every later offset and changes the record size.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend No As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Vendor As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend VendorDesc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TransDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend CheckNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Rc1099Flag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()

            ''' <summary>
            ''' Builds the record text by copying Me into unmanaged memory in its marshaled layout,
            ''' copying those bytes into a managed array of the same size, and mapping each byte to
            ''' one character.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is released in the Finally block, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As System.IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The returned string has exactly one character per record byte, so its length
                    ' equals the marshaled size.
                    Return ByteArrayToString(arr)
                Catch err As System.Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct read from record text. Me only supplies the size and type
            ''' and is left unchanged, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    ' This width drives both the padding of str and the number of bytes
                    ' PtrToStructure reads.
                    Dim tamanio As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes. PtrToStructure then reads a full
                    ' record's worth of bytes from this buffer, so a shorter str is first padded
                    ' with blanks to 165 characters.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, Nothing, str.PadRight(tamanio)))
                    ' PtrToStructure reads exactly one record's width from the buffer, so each
                    ' field receives its slice of the text. Characters past position 165 in a
                    ' longer str are ignored. For example, text of 170 characters yields a record
                    ' built from its first 165.
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    ' When no object comes back, a default QDBIStruct is returned, and all of its
                    ' Char arrays are Nothing.
                    Dim str1 As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return str1
                Catch err As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                    & err.Message.ToString _
                                    & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same byte-per-character conversion as in HPStruct, except that a Nothing array gives
            ''' blanks as long as the QDBI record, which is 165 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim tamanio As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), tamanio)
                    End If
                    Dim oBuilder As New System.Text.StringBuilder()
                    For Each nrow As Byte In byteArray
                        oBuilder.Append(Chr(nrow))
                    Next
                    Return oBuilder.ToString()
                Catch err As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two bytes per character in UTF-16 little-endian, the same as the HPStruct
            ''' version.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch err As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>REV_CASH.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure TRAVEL_CLAIM
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Tag and Extra Data"
        ''' <summary>
        ''' Tag and ExtraData let callers attach their own data to a record. In a default value both
        ''' are Nothing until New(String) runs.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region ' "Tag and Extra Data"

#Region " Data Structures"
#Region " Master and Detail Records"

        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DateEnt As Date
        Public DatePaid As Date
        Public WrNo As String
        Public InvDate As Date
        Public InvNo As String
        Public VeNo As String
        Public Acctclass1 As String
        Public Amount1 As Double
        Public Acctclass2 As String
        Public Amount2 As Double
        Public Acctclass3 As String
        Public Amount3 As Double
        Public Acctclass4 As String
        Public Amount4 As Double
        Public Batch As Integer
        Public Flag As String
        Public Hold As String
        Public TransSeq As String
        ''' <summary>
        ''' These array fields are Nothing in a default value. New(String) allocates each with upper
        ''' bound 3.
        ''' </summary>
        <ArraySize(3)> Public UFlag() As String
        <ArraySize(3)> Public UTrate() As Double
        <ArraySize(3)> Public UAmount() As Double
        Public UOb41 As String
        Public UOb21 As String
        Public UOb42 As String
        Public UOb22 As String
        Public UOb43 As String
        Public UOb23 As String
        Public UOb44 As String
        Public UOb24 As String
        <ArraySize(3)> Public Tc1099() As String
        Public DiscountPct As Double
        <ArraySize(3)> Public OverrideTrans() As String
        <ArraySize(3)> Public Velposted() As String
        <ArraySize(3)> Public DiscountFlag() As String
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
        ''' Shared instances whose only use in this structure is as arguments to Marshal.SizeOf. The
        ''' size comes from the type's layout, not from the field contents, and one copy serves
        ''' every TRAVEL_CLAIM value.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this one takes an argument it
        ''' never reads. A value made with New TRAVEL_CLAIM() instead leaves the arrays, Tag and
        ''' ExtraData all Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ' ReDim with upper bound 3 gives four elements, indices 0 through 3. Each starts as
            ' Nothing for String arrays or 0 for Double arrays.
            ReDim UFlag(3)
            ReDim UTrate(3)
            ReDim UAmount(3)
            ReDim Tc1099(3)
            ReDim OverrideTrans(3)
            ReDim Velposted(3)
            ReDim DiscountFlag(3)
        End Sub
#End Region ' "Master and Detail Records"

#Region " Non-Standard I/O Record Formats"
        ''' <summary>
        ''' Returns the byte width of one record in the chosen layout, measured with Marshal.SizeOf
        ''' on the matching shared instance. For QDBI this is the 165-byte QDBIStruct width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased before the match. Any other value, including
            ' Nothing or "", returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                ' A failure to measure the layout is shown in a message box and then rethrown as
                ' an ApplicationException that carries the original message and stack trace text.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch err As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try

            Else

                ' Any name other than QDBI is measured against the HPStruct layout, with the same
                ' error handling as the QDBI branch.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch err As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" _
                                       & err.Message.ToString _
                                       & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" _
                                     & err.Message.ToString _
                                     & "<stacktrace>" & err.StackTrace.ToString)
                End Try

            End If
        End Function

#End Region ' "Non-Standard I/O Record Formats"


#End Region ' Data Structures

    End Structure

#Region " Indexes"

#End Region ' Indexes

End Class
