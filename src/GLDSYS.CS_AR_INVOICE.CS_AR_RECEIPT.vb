' Converts fixed-width invoice records between strings and two byte layouts: HPStruct, which is
' 280 bytes, and QDBIStruct, which is 283 bytes. It also declares the in-memory cash receipt
' values and a size lookup for them. To read a record, FromString copies the string into unmanaged
' memory as ANSI bytes and reads the chosen layout back with PtrToStructure. To write one,
' AsString marshals the structure into unmanaged memory, copies out the bytes and turns each byte
' into one character. GetSize picks which layout's byte count applies from a format name. Each
' helper reports a failure in a message box and then rethrows it as an ApplicationException that
' carries the original message and stack trace.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.String
Imports System.Text


Partial Public Class GLDSYS


    Partial Structure CS_AR_INVOICE
        Implements IMasterfileRetriever
        'INVOICE FILE

        <StructLayout(LayoutKind.sequential, CharSet:=CharSet.Ansi, pack:=1)> _
        Private Structure HPStruct
            ''' <summary>
            ''' Pack:=1 and one-byte ANSI chars place each field directly after the previous one
            ''' with no gaps, so SizeConst values give the byte offsets. For example, CsiCustPo
            ''' starts at offset 20 (2+2+6+2+2+2+4), and the fields add up to 280 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CsiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CsiDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend CsiCustPo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CsiCustNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend CsiCustName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend CsiAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CsiAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend CsiGlAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiCurrYrFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiPostType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CsiAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CsiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CsiAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiMapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiAvail() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend CsiMapAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend CsiRfu() As Char
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) is the sum of the SizeConst values, 280 here, and is also
                    ' the length of the string this returns.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each Char array is written as one ANSI byte per character. The Finally
                        ' frees the unmanaged buffer even if the copy throws.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Mapping bytes straight to characters keeps one character per byte, so field
                    ' offsets in the string match the offsets in the layout.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog appears before the caller sees the exception, so every failure
                    ' interrupts the user as well as unwinding the call.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to a full record, 280 characters for
                    ' this layout, because PtrToStructure reads the whole structure size from the
                    ' buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(size))
                    ' Only the first size bytes are read. A str longer than 280 characters
                    ' therefore loses everything past that point, and a Nothing str fails at
                    ' PadRight and reaches the Catch.
                    Dim rStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size only matters for a Nothing input, which returns that many spaces.
                    ' AsString, the caller here, always passes a filled array.
                    Dim intSize As Integer = Marshal.SizeOf(GLDSYS.CS_AR_INVOICE.sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    ' Chr maps bytes 0 to 127 to the same character codes. Higher bytes are
                    ' interpreted through the current ANSI code page, the same one
                    ' StringToHGlobalAnsi uses in FromString.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(CInt(b)))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so a
                    ' 280-character record becomes 560 bytes rather than the one-byte-per-field
                    ' layout.
                    Dim enc As Encoding = New UnicodeEncoding()
                    Dim byteArray() As Byte = enc.GetBytes(str)
                    Return byteArray
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' There is no Pack setting, but every field is a one-byte-per-character array, so the
        ''' fields still sit back to back and total 283 bytes. Compared with HPStruct, CsiRefDist,
        ''' CsiRefYear, CsiDate, CsiAmount and the audit fields are wider. It has no CsiDiNo,
        ''' CsiYrNo or trailing CsiRfu, so for example CsiDate starts at offset 15 (3+4+6+2).
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
     Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend CsiRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CsiRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CsiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CsiSeqNo() As Char
            ''' <summary>
            ''' Eight characters here hold a full YYYYMMDD value, while HPStruct's CsiDate has only
            ''' four bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CsiDate() As Char 'YYYYMMDD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend CsiCustPo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CsiCustNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend CsiCustName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend CsiAcctclass() As Char
            ''' <summary>
            ''' This amount field is 16 characters wide, twice the 8 bytes of HPStruct's CsiAmount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend CsiAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend CsiGlAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiCurrYrFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiPostType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CsiAuditDate() As Char 'YYYYMMDD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CsiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CsiAuditTime() As Char 'HHMMSSTH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiMapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsiAvail() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend CsiMapAcctclass() As Char
            ''' <summary>
            ''' This works like HPStruct.AsString but yields 283 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to a full QDBI record, 283 characters,
                    ' because PtrToStructure reads that many bytes from the buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(size))
                    ' As with HPStruct, characters past the 283rd are ignored, and each character
                    ' goes through the ANSI code page on the way in.
                    Dim rStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is used only when byteArray is Nothing; it would give 283 spaces,
                    ' which matches the blank length of a QDBI record.
                    Dim intSize As Integer = Marshal.SizeOf(GLDSYS.CS_AR_INVOICE.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(CInt(b)))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The output is UTF-16, two bytes per character, so it does not match the single-byte
            ''' layout that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Encoding = New UnicodeEncoding()
                    Dim byteArray() As Byte = enc.GetBytes(str)
                    Return byteArray
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure 'CS_AR_INVOICE 

    Partial Structure CS_AR_RECEIPT 'CSAR
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are Nothing in the default value of the structure. Only the
        ''' constructor below fills them in.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The dummy argument is never read. Calling this overload is what creates a fresh Tag
        ''' object and an empty ExtraData dictionary for this copy.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        'CASH RECEIPT FILE
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        Public IsDirty As Boolean
        Public CsrRefDist As String
        Public CsrRefYear As String
        Public CsrNo As String
        Public CsrDiNo As String
        Public CsrYrNo As String
        Public CsrRcptNo As String
        ''' <summary>
        ''' The number is kept as a String, so any sign or leading zeros of the three-digit field
        ''' stay as text.
        ''' </summary>
        Public CsrSeqNo As String 'PIC S9(3).
        Public CsrDate As Date 'PIC 9(8).
        Public CsrDateEnt As Date
        Public CsrType As String 'PIC 9(1).
        Public CsrPostType As String 'PIC X(1).
        Public CsrCheckNo As String 'PIC S9(7).
        Public CsrDescRcpt As String 'PIC X(30).
        Public CsrAwaitDepObj As String
        Public CsrPostAwaitDep As String
        Public CsrAddlFlag As String 'PIC 9(1).
        Public CsrAcctclass As String 'PIC X(40).
        ''' <summary>
        ''' The picture describes a signed value with three integer digits and two implied decimal
        ''' places. In the Double it is held as the decimal value, for example 123.45.
        ''' </summary>
        Public CsrAmount As Double 'PIC S9(3)V99.
        Public CsrGlAcctclass As String 'PIC X(40).
        Public CsrReconAmount As Double 'PIC S9(3)V99.
        Public CsrReconAcctclass As String 'PIC X(40).
        Public CsrAuditDate As Date 'PIC 9(8).
        Public CsrAuditId As String 'PIC X(8).
        ''' <summary>
        ''' PIC 9(8) allows up to 99999999, which fits within Integer's maximum of 2147483647.
        ''' </summary>
        Public CsrAuditTime As Integer 'PIC 9(8).
        Public CsrFiller As String 'PIC X(2).
        Public CsrApprovedFlag As String 'PIC 9(1).
        ''' <summary>
        ''' This returns the record length in bytes for a format name and matches the string length
        ''' produced by the chosen layout's AsString.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim rintSize As Integer
            ' Only "QDBI", after Trim and UCase, selects the QDBI layout. Any other value,
            ' including an empty string or Nothing, gives the HP size.
            If Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For "QDBI" or " qdbi " the result is 283.
                    rintSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other name, for example "HP" or "MPE", gives 280.
                    rintSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Both branches either set rintSize or throw, so the value returned here is always one
            ' of the two layout sizes.
            Return rintSize
        End Function
    End Structure 'CS_AR_RECEIPT 'CSAR


End Class
