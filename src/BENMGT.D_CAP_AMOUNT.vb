#Region "Imports statements"
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET
#End Region

Partial Public Class BENMGT

#Region "Master Module Declarations - Read Only"

#Region "D_CAP_AMOUNT"

    Partial Public Structure D_CAP_AMOUNT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "D_CAP_AMOUNT - QDBI Structures"
        ''' <summary>
        ''' Fixed-width record for the QDBI layout. Fields are laid out in declaration order with no
        ''' gaps, so the order and every SizeConst define the record, and resizing one field shifts
        ''' all later ones. With the default Ansi character set each Char marshals as one byte,
        ''' giving 3+6+8+8+8+2+1+1+8+8+8 = 61 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
     Private Structure QDBIStruct
            ''' <summary>
            ''' Each array assigned to these fields must have exactly its SizeConst length before
            ''' AsString runs, or StructureToPtr raises an ArgumentException.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend BcaDiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend BcaCode() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaDateStart() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaDateEnd() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaCapAmount() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend BcaBillingBasis() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcaProrateFlag() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcaCashOutFlag() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaAuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaAuditTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcaAuditId() As Char

            'Represents this Structure for QDBI Functions
            Friend Function AsString() As String
                ' Copies the marshaled record into a byte buffer and turns that buffer into a
                ' string, so the result has one character per byte of the record.
                Try

                    'Obtain the size of this structure
                    Dim lSize As Integer = Marshal.SizeOf(Me)

                    'Create a buffer to receive its entirety
                    Dim actual(Marshal.SizeOf(Me) - 1) As Byte

                    'Allocate memory to the pointer
                    Dim iPtr As IntPtr = Marshal.AllocHGlobal(lSize)

                    'Get a pointer to this structure
                    Try
                        Marshal.StructureToPtr(Me, iPtr, True)

                        'Copy the data in the memory section pointed to into the actual buffer
                        Marshal.Copy(iPtr, actual, 0, lSize)

                        'Free allocated memory
                    Finally
                        Marshal.FreeHGlobal(iPtr)
                    End Try

                    'We now have the string representation of this structure as a byte array.  To convert to 
                    'a string call ByteArrayToString, and then return that string
                    Return ByteArrayToString(actual)

                Catch e As Exception
                    ' The message box blocks until the user dismisses it. The error is then raised
                    ' again as an ApplicationException whose text carries the original message and
                    ' stack trace, without the original exception attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' str is converted to ANSI bytes in the current code page, and PtrToStructure then
                ' reads Marshal.SizeOf(Me) bytes from them, so a shorter string is first padded
                ' with spaces to a full record of that length. The result is a new structure, and
                ' Me is left as it was.
                Try
                    'Obtain the size of this structure
                    Dim lSize As Integer = Marshal.SizeOf(Me)

                    'Allocate the memory
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))

                    'Marshal the pointer from unmanaged to managed memory
                    Dim obj As Object = Marshal.PtrToStructure(iPtr, Me.GetType)

                    'Return the newly created structure
                    Dim retVal As QDBIStruct = CType(obj, QDBIStruct)

                    'Free allocated memory
                    Marshal.FreeHGlobal(iPtr)

                    'Return the newly created structure
                    Return retVal

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    'Obtain the size of this structure
                    Dim lSize As Integer = Marshal.SizeOf(sQDBIInt)

                    'Check for empty byte array
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank record of the structure's full size rather
                        ' than an empty string.
                        Return New String(CChar(Space(1)), lSize)
                    End If

                    'Instantiate a new stringbuilder
                    Dim sb As New System.Text.StringBuilder

                    'Iterate through the bytes
                    For Each b As Byte In byteArray

                        'Append each character to the string
                        sb.Append(Chr(CInt(b)))
                    Next

                    ' Bytes 0 to 127 keep their character codes, and Chr maps bytes 128 to 255
                    ' through the current ANSI code page. A 61-byte record gives a 61-character
                    ' string.
                    Return sb.ToString

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'Create an encoder
                    Dim encoding As New UnicodeEncoding

                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

#Region "D_CAP_AMOUNT - Private Structures"

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Same conversion for the HP layout: the input is read as ANSI bytes, and
            ''' Marshal.SizeOf(Me) of them form the returned structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    'Obtain the size of this structure
                    Dim lSize As Integer = Marshal.SizeOf(Me)

                    'Allocate the memory
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))

                    'Marshal the pointer from unmanaged to managed memory
                    Dim obj As Object = Marshal.PtrToStructure(iPtr, Me.GetType)

                    'Return the newly created structure
                    Dim retVal As HPStruct = CType(obj, HPStruct)

                    'Free allocated memory
                    Marshal.FreeHGlobal(iPtr)

                    'Return the newly created structure
                    Return retVal

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' One character per byte. A Nothing array gives a string of spaces as long as the HP
            ''' record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    'Obtain the size of this structure
                    Dim lSize As Integer = Marshal.SizeOf(sHPInt)

                    'Check for empty byte array
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), lSize)
                    End If

                    'Instantiate a new stringbuilder
                    Dim sb As New System.Text.StringBuilder

                    'Iterate through the bytes
                    For Each b As Byte In byteArray

                        'Append each character to the string
                        sb.Append(Chr(CInt(b)))
                    Next

                    Return sb.ToString

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'Create an encoder
                    Dim encoding As New UnicodeEncoding

                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

    End Structure
#End Region

#End Region


End Class
