Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Math
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.QSSNETEnums
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


#Region "Declarations"

#Region "TXI_M_ACA_CLASS_CODE"
    Partial Public Structure TXI_M_ACA_CLASS_CODE
        Implements IMasterfileRetriever
        Partial Private Structure HPStruct

            ''' <summary>
            ''' This Stringified the structure.
            ''' </summary>
            ''' <returns>String value of the object.</returns>
            ''' <remarks>Uses Interop to enumerate the structure to a byte array.  According to the documentation, a byte
            ''' represents a character.</remarks>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The bound is size minus one because Visual Basic array bounds are inclusive,
                    ' so the array holds exactly size bytes.
                    Dim bArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hglobal As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, hglobal, True)
                        Marshal.Copy(hglobal, bArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(hglobal)
                    End Try
                    Return ByteArrayToString(bArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    ' The message box appears before the throw. The new exception carries the
                    ' original message and stack trace only as text, and the original exception is
                    ' not attached as InnerException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This objectifies the string passed in.
            ''' </summary>
            ''' <param name="str">String representing this structure.</param>
            ''' <returns>The structure read from the string.</returns>
            Friend Function FromString(str As String) As HPStruct
                Try
                    'Note:  the following line is just to ensure you don't change the structure without re-visiting this method. 
                    Dim size As Integer = Marshal.SizeOf(Me)

                    'Next, get bytes into the structure and back into the string.
                    Dim hglobal As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads a whole record's worth of bytes from the buffer, so a
                    ' shorter string is first padded with spaces to the record's length in
                    ' characters. The result is built from the string alone, and of Me only its
                    ' type is used.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(hglobal, Me.GetType), HPStruct)
                    ' The marshaler has already copied the bytes into the new structure's arrays,
                    ' so the unmanaged buffer can be freed before the structure is returned.
                    Marshal.FreeHGlobal(hglobal)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This does the work of translating from a Byte array to a String, based on english translation.
            ''' </summary>
            ''' <param name="byteArray">The bytearray to be translated.  It can be Nothing in which case we pass back
            ''' a string full of spaces the length of the structure.</param>
            ''' <returns>English version of the byte array.</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of spaces whose length is measured
                    ' from the shared instance, not an empty string.
                    If byteArray Is Nothing Then
                        ' Space(1) converted to Char is a single space, which fills every position
                        ' of the blank record.
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim str As String = ""
                        ' Each byte becomes exactly one character through Chr, so the string
                        ' length equals the byte count, and an empty array gives an empty string.
                        For Each b As Byte In byteArray
                            str += (Chr(b)).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to a byte array.
            ''' </summary>
            ''' <param name="str">The string to be converted.</param>
            ''' <returns>Byte array representation of the string.</returns>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding yields two bytes per character, twice the one byte per
                    ' character that AsString and ByteArrayToString use.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The declaration order and the SizeConst values fix the record layout. Sequential
        ''' marshaling places fields in declaration order, so moving or resizing one shifts every
        ''' later offset in the fixed-width text. By the offset notes the record is 79 characters
        ''' long: the last field starts at 71 and takes 8.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend AcaClDiNo() As Char 'size=3 offset=0
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcaClClassCode() As Char 'size=4 offset=3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend AcaClName() As Char 'size=30 offset=7
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcaClAbbr() As Char 'size=8 offset=37
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag01() As Char 'size=1 offset=45
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag02() As Char 'size=1 offset=46
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag03() As Char 'size=1 offset=47
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag04() As Char 'size=1 offset=48
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag05() As Char 'size=1 offset=49
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag06() As Char 'size=1 offset=50
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag07() As Char 'size=1 offset=51
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag08() As Char 'size=1 offset=52
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag09() As Char 'size=1 offset=53
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcaClFlag10() As Char 'size=1 offset=54
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcaClAuditId() As Char 'size=8 offset=55
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcaClAuditDate() As Char 'size=8 offset=63
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcaClAuditTime() As Char 'size=8 offset=71

            ''' <summary>
            ''' This Stringified the structure.
            ''' </summary>
            ''' <returns>String value of the object.</returns>
            ''' <remarks>Uses Interop to enumerate the structure to a byte array.  According to the documentation, a byte
            ''' represents a character.</remarks>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The bound is size minus one because Visual Basic array bounds are inclusive;
                    ' for the 79-byte record this is bArray(0 To 78).
                    Dim bArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hglobal As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, hglobal, True)
                        Marshal.Copy(hglobal, bArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(hglobal)
                    End Try
                    Return ByteArrayToString(bArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This objectifies the string passed in.
            ''' </summary>
            ''' <param name="str">String representing this structure.</param>
            ''' <returns>The structure read from the string.</returns>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    'Note:  the following line is just to ensure you don't change the structure without re-visiting this method. 
                    Dim size As Integer = Marshal.SizeOf(Me)

                    'Next, get bytes into the structure and back into the string.
                    Dim hglobal As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the full record size, 79 bytes by the offset notes, so
                    ' a shorter string is first padded with spaces to 79 characters. Only the
                    ' type of Me is used, not its field values.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(hglobal, Me.GetType), QDBIStruct)
                    ' The returned structure holds its own copies of the field arrays, so freeing
                    ' the buffer here leaves it intact.
                    Marshal.FreeHGlobal(hglobal)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This does the work of translating from a Byte array to a String, based on english translation.
            ''' </summary>
            ''' <param name="byteArray">The bytearray to be translated.  It can be Nothing in which case we pass back
            ''' a string full of spaces the length of the structure.</param>
            ''' <returns>English version of the byte array.</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' Nothing gives a record-length string of spaces, 79 by the offset notes, so
                    ' callers always receive full-width text.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim str As String = ""
                        ' One character per byte keeps the text the same length as the record, so
                        ' field offsets in the text match offsets in the structure.
                        For Each b As Byte In byteArray
                            str += (Chr(b)).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to a byte array.
            ''' </summary>
            ''' <param name="str">The string to be converted.</param>
            ''' <returns>Byte array representation of the string.</returns>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding yields two bytes per character, so a 79-character record
                    ' becomes 158 bytes. AsString and ByteArrayToString use one byte per
                    ' character.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure

#End Region

#Region "TXI_M_ACA_OFF_OF_COV"
    Partial Public Structure TXI_M_ACA_OFF_OF_COV
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public AcaOcTaxYear As String
        Public AcaOcOfferOfCov As String
        Public AcaOcName As String
        Public AcaOcAbbr As String
        Public AcaOcFlag01 As String
        Public AcaOcFlag02 As String
        Public AcaOcFlag03 As String
        Public AcaOcFlag04 As String
        Public AcaOcFlag05 As String
        Public AcaOcFlag06 As String
        Public AcaOcFlag07 As String
        Public AcaOcFlag08 As String
        Public AcaOcFlag09 As String
        Public AcaOcFlag10 As String
        Public AcaOcAuditId As String
        Public AcaOcAuditDate As DateTime
        Public AcaOcAuditTime As String
        ''' <summary>
        ''' These shared instances are used here only as arguments to Marshal.SizeOf, so their field
        ''' values do not matter.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the unused dummy
        ''' argument is what lets this constructor run. A value made with the default constructor
        ''' has Tag and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the size of the record in the requested data format.
        ''' </summary>
        ''' <param name="DataFormatString">"QDBI" for the index layout; anything else for the file layout.</param>
        ''' <returns>Size of the structure in bytes.</returns>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The string is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
            ' index layout. Nothing or any other value returns the size of the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, , Nothing)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

#End Region

#End Region

End Class
