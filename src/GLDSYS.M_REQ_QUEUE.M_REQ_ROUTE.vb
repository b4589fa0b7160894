' Converts fixed-width request queue records between marshaled structure layouts and strings with
' one character per byte, and reports record sizes for the request route. Each private layout
' structure copies its marshaled image into a string (AsString), or pads a string into unmanaged
' memory and reads a new structure back from it (FromString). The queue record has two layouts: an
' HP layout, and a QDBI layout with a wider RqqeDiQueue, no RqqeTimeOutDiUser, and eight-character
' audit fields. GetSize chooses between shared template instances by format name. Each helper
' shows a message box and then rethrows any failure as an ApplicationException.
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

#Region " M_REQ_QUEUE - Request Queue "

    Partial Public Structure M_REQ_QUEUE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Fields are laid out in declaration order, and each Char array is a fixed inline run of
        ''' SizeConst elements. With one byte per Char under ANSI marshaling, the record totals 146
        ''' bytes. Changing any SizeConst or the field order shifts every later field in both
        ''' AsString and FromString.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqqeDiQueue() As Char '  (X02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqqeQueue() As Char '  (X12)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqqeName() As Char '  (X30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqqeNameAbbr() As Char '  (X08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeQueueType() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeDftNotify() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeDftApproval() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeAutoApproval() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeTimeOutNotify() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend RqqeFlagsRfu() As Char '  (X05)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeTimeOutDays() As Char '  (S04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqqeTimeOutDiUser() As Char '  (X02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqqeTimeOutUser() As Char '  (X16)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeBuyerCode() As Char '  (X04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> Friend RqqeRfu() As Char '  (X46)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeAuditDate() As Char '  (S08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeAuditTime() As Char '  (S08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeAuditId() As Char '  (X08)

            ''' <summary>
            ''' Marshals the structure into unmanaged memory and copies it out byte for byte.
            ''' ByteArrayToString then turns each byte into one character, so the returned string is
            ''' exactly Marshal.SizeOf long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    Dim bytArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is freed in the Finally block, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim intPtr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, bytArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try
                    AsString = ByteArrayToString(bytArray)
                Catch ex As Exception
                    ' The user sees the error first. The caller then gets an ApplicationException
                    ' whose text holds the original message and stack trace; no inner exception is
                    ' attached.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct built from the string and leaves Me unchanged. Me supplies
            ''' only the size and the type.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to the record size makes the ANSI copy at least as long as the
                    ' record, so PtrToStructure reads only string bytes. For example, a
                    ' 10-character input becomes 146 characters, and every field past the tenth
                    ' byte comes back as spaces. A longer string is not cut; only its first iSize
                    ' bytes are read. Nothing is passed through without padding.
                    Dim intPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure fills each Char array from its own slice of the buffer, in
                    ' the same order AsString wrote them.
                    Dim HPObj As HPStruct = CType(Marshal.PtrToStructure(intPtr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(intPtr)
                    FromString = HPObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps each byte to one character: bytes 0 to 127 map as ASCII and higher bytes go
            ''' through the system ANSI code page. A Nothing array yields a blank record, spaces as
            ''' long as the HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' sHPInt serves only as a template for its type's size; the field values play
                    ' no part.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sb As New Text.StringBuilder
                    For Each bChar As Byte In byteArray
                        sb.Append(Chr(bChar))
                    Next bChar
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses UnicodeEncoding, so each character becomes two bytes. That differs from the
            ''' one-byte-per-character strings the other helpers produce.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Same field order as HPStruct, but RqqeDiQueue is three characters, RqqeTimeOutDiUser is
        ''' absent, and the three audit fields are eight characters each. With one byte per Char
        ''' this gives 157 bytes. Reading a string from one layout with the other misaligns every
        ''' field after RqqeDiQueue.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqqeDiQueue() As Char '  (U02/X1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RqqeQueue() As Char '  (X12)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqqeName() As Char '  (X30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqqeNameAbbr() As Char '  (X08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeQueueType() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeDftNotify() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeDftApproval() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeAutoApproval() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqqeTimeOutNotify() As Char '  (X01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend RqqeFlagsRfu() As Char '  (X05)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeTimeOutDays() As Char '  (S04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqqeTimeOutUser() As Char '  (X16)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqqeBuyerCode() As Char '  (X04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> Friend RqqeRfu() As Char '  (X46)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqqeAuditDate() As Char '  (U08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqqeAuditTime() As Char '  (U08)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqqeAuditId() As Char '  (X08)

            ''' <summary>
            ''' Works as HPStruct.AsString does, so the string length equals the QDBI record size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    Dim bytArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim intPtr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, bytArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try
                    AsString = ByteArrayToString(bytArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Padding works as in HPStruct.FromString but to the QDBI size. For example, a
            ''' 146-character HP string gains 11 trailing spaces, and its fields land at the wrong
            ''' offsets.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim intPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim QDBIObj As QDBIStruct = CType(Marshal.PtrToStructure(intPtr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(intPtr)
                    FromString = QDBIObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A Nothing array yields spaces as long as the QDBI layout rather than the HP one.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sb As New Text.StringBuilder
                    For Each bChar As Byte In byteArray
                        sb.Append(Chr(bChar))
                    Next bChar
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

#End Region
#Region " M_REQ_ROUTE - Request Route "

    Partial Public Structure M_REQ_ROUTE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the String constructor runs. Code that uses them
        ''' should not rely on a default-constructed value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The width codes in the trailing comments describe the fixed record columns. These public
        ''' fields hold the values in their .NET form.
        ''' </summary>
        Public RqrtDiRoute As String    '  (X03)
        Public RqrtRoute As String    '  (X10)
        Public RqrtName As String    '  (X30)
        Public RqrtNameAbbr As String    '  (X08)
        Public RqrtDiGroup As String    '  (X06)
        Public RqrtGroup As String    '  (X06)
        Public RqrtRfu As String    '  (X70)
        ''' <summary>
        ''' The audit date and time are kept as Date and Integer here, not as character runs.
        ''' </summary>
        Public RqrtAuditDate As Date   '  (S08)
        Public RqrtAuditTime As Integer   '  (S08)
        Public RqrtAuditId As String    '  (X08)

#Region " Initializers "

        ''' <summary>
        ''' A structure can always be created without this constructor, through New M_REQ_ROUTE() or
        ''' a default value, and that route skips the initialization below. The dummy argument is
        ''' ignored; it exists only to select this overload.
        ''' </summary>
        Sub New(ByVal dummy As String)
            ' this is the only constructor that we want to be called, to make sure we are getting initialized
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub
#End Region

        ''' <summary>
        ''' These fields are never assigned. Marshal.SizeOf reads only the layout of their types, so
        ''' default values are enough.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" also returns the PC record
        ''' size. Every other value, including Nothing, "XML" and queries, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'DataFormatString: either "MPE_STRUCTURE", "HP_STRUCTURE", "QDBI", "XML", query in any format
            '  RETURNS: SIZE

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Only the exact trimmed, upper-cased text QDBI reaches this branch.
                ' QDBI_STRUCTURE, for example, falls through to the HP size.
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message label names the QDBI branch, which helps tell the two size
                    ' lookups apart when tracing a failure.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' MPE_STRUCTURE, HP_STRUCTURE, XML, queries and Nothing all share this one size.
                ' Callers cannot get a separate MPE size from this method.
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The label says GetSizeMPE even though this branch measures the HP template,
                    ' so search for that text when tracing failures here.
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

#End Region

End Class
