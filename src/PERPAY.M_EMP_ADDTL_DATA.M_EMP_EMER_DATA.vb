' Holds two PERPAY record structures. QDBIStruct is a fixed-width character layout that converts
' to and from a flat string by marshaling through unmanaged memory. AsString writes the structure
' to a buffer and turns each byte into one character through ByteArrayToString. FromString pads
' the string and copies it as ANSI bytes before reading it back into a new structure.
' M_EMP_EMER_DATA holds the same kind of data as typed fields, and GetSize reports the packed
' length of either layout. Every failure first shows a message box and then throws
' ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.Decorators
Imports LorroZo.TELTANORNetBase.Lists
Imports LorroZo.TELTANORNetBase.Capi
Imports LorroZo.TELTANORNetBase.Validate

Partial Public Class PERPAY
#Region "STRUCTS"

    Partial Public Structure M_EMP_ADDTL_DATA
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Field order is byte order in the flat record, and each SizeConst is a fixed width. The
        ''' widths add up to 266 characters. Resizing or reordering a field moves every field after
        ''' it.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ea6x2_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Ea6x4_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Ea6x6_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Ea6x8_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ea6x10_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend ParmAvailable As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
            Friend Function AsString() As String
                Dim ReturnString As String
                Try
                    ' The size is measured on the marshaled layout, so it is the record length and
                    ' not the managed size of the arrays.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ByteArray(iSize - 1) As Byte
                    ' The unmanaged buffer is freed in Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, ByteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    ' ByteArrayToString turns each byte into one character, so the returned string
                    ' is exactly as long as the marshaled record.
                    ReturnString = PERPAY.M_EMP_ADDTL_DATA.QDBIStruct.ByteArrayToString(ByteArray)
                Catch ex As Exception
                    ' The message box blocks until the user closes it. The ApplicationException
                    ' that follows carries the original message and stack trace as text, not as an
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return ReturnString
            End Function
            ''' <summary>
            ''' Unpacks a record string. The fields of Me are not changed; the parsed copy is
            ''' returned. A shorter string is first padded with spaces to the full record length,
            ''' since PtrToStructure reads that many bytes from the ANSI copy.
            ''' </summary>
            Friend Function FromString(str As String) As M_EMP_ADDTL_DATA.QDBIStruct
                Dim ReturnQDBI As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Example: a 10-character string is padded to the record length, so DiSsn gets
                    ' characters 1–3 and Ssn gets characters 4–10 plus two spaces. A longer string
                    ' is not cut, but PtrToStructure reads only the first iSize bytes. A Nothing
                    ' string is passed through unpadded.
                    Dim pint As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim qAny As Object = Marshal.PtrToStructure(pint, Me.GetType())
                    ' When the string is Nothing, the pointer is zero and PtrToStructure returns
                    ' Nothing. In that case a default QDBIStruct is returned, and its arrays are
                    ' not allocated.
                    Dim q As QDBIStruct = If(qAny Is Nothing, New QDBIStruct(), DirectCast(qAny, QDBIStruct))
                    ' PtrToStructure has already copied the bytes into managed arrays in q, so the
                    ' buffer can be freed here.
                    Marshal.FreeHGlobal(pint)
                    ReturnQDBI = q
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return ReturnQDBI
            End Function
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim ReturnString As String
                Try
                    ' The shared default instance supplies the record length, so a Nothing input
                    ' still yields a full-width string of spaces.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ReturnString = New String(CChar(Space(1)), iSize)
                    Else
                        Dim sb As New StringBuilder()
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0–127 to the same character. Bytes above 127 map to
                            ' characters that depend on the ANSI code page Chr uses.
                            sb.Append(Chr(b))
                        Next
                        ReturnString = sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return ReturnString
            End Function
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with two bytes per character,
                    ' so "AB" gives 4 bytes. That is not the one-byte-per-character layout used by
                    ' AsString and FromString.
                    Dim Myenc As New UnicodeEncoding
                    Return Myenc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure M_EMP_EMER_DATA
        Implements TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The dummy parameter is never read. Only this constructor allocates the arrays and the
        ''' dictionary, so a structure created with New M_EMP_EMER_DATA() leaves them all Nothing.
        ''' Each array size is an upper bound, giving 12, 6, 12 and 12 elements.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            MedicalCodes = New String(11) {}
            HandicapCodes = New String(5) {}
            ImmunizeCodes = New String(11) {}
            ImmuDates = New DateTime(11) {}
        End Sub
        Public IsDirty As Boolean
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public PhysName As String
        Public PhysAreaCode As Integer
        Public PhysPhoneNo As Integer
        Public PhysPhoneExt As String
        Public EmerPerson As String
        Public EmerAreaCode As Integer
        Public EmerPhoneNo As Integer
        Public EmerPhoneExt As String
        Public EmerRelation As String
        Public SpouseName As String
        Public LastPhysicalDate As Date
        Public PreferredHospital As String
        Public Medication As String
        Public InsurCarrier As String
        Public InsurAccnt As String
        ''' <summary>
        ''' Each ArraySize value equals the upper bound used in the constructor, so the element
        ''' count is one more than that value.
        ''' </summary>
        <ArraySize(11)> Public MedicalCodes As String()
        <ArraySize(5)> Public HandicapCodes As String()
        <ArraySize(11)> Public ImmunizeCodes As String()
        <ArraySize(11)> Public ImmuDates As Date()
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public EmerPerson1 As String
        Public EmerAreaCode1 As Integer
        Public EmerPhoneNo1 As Integer
        Public EmerPhoneExt1 As String
        Public EmerRelation1 As String
        Public EmerPerson2 As String
        Public EmerAreaCode2 As Integer
        Public EmerPhoneNo2 As Integer
        Public EmerPhoneExt2 As String
        Public EmerRelation2 As String
        Public Rfu As String
        ''' <summary>
        ''' Returns the packed size of the QDBI layout when DataFormatString is "QDBI" after
        ''' trimming and upper-casing. Any other value, including Nothing, returns the HP layout
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim ReturnValue As Integer

            ' Example: " qdbi " becomes "QDBI" and selects the QDBI layout. "QDB I" still has an
            ' inner space, so it falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ReturnValue = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ReturnValue = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return ReturnValue
        End Function

        ''' <summary>
        ''' These shared default instances are read only for their marshaled size, in GetSize and in
        ''' ByteArrayToString.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

    End Structure

#End Region

End Class
