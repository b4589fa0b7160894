' Defines two fixed-width masterfile record structures inside PERPAY and converts between raw
' record strings and their typed fields. M_FIELD_DEF reports the byte length of a record in either
' of two layouts. M_EXP_TYPE parses a record string through one of two private marshaling layouts,
' chosen by DataFormatString, and then turns each character field into a typed member. Data flows
' from the string, through the layout's FromString (via unmanaged ANSI memory), into a shared
' layout field, and from there into a new M_EXP_TYPE. Each catch block shows a message box and
' then rethrows the error as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

    '
    ' Masterfiles
    '


#Region "M_FIELD_DEF"
    Partial Public Structure M_FIELD_DEF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created by the constructor below. A structure made with the
        ''' default (parameterless) initialization leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Each name array below is sized by ReDim in the constructor. Until then the arrays are
        ''' Nothing.
        ''' </summary>
        Public DiNo As String
        <ArraySize(5)>
        Public Fd2xNamesR() As String
        <ArraySize(5)>
        Public Fd4xNamesR() As String
        <ArraySize(5)>
        Public Fd6xNamesR() As String
        <ArraySize(5)>
        Public Fd8xNamesR() As String
        <ArraySize(5)>
        Public Fd10xNamesR() As String
        <ArraySize(5)>
        Public Fd2xNamesS() As String
        <ArraySize(5)>
        Public Fd4xNamesS() As String
        <ArraySize(5)>
        Public Fd6xNamesS() As String
        <ArraySize(5)>
        Public Fd8xNamesS() As String
        <ArraySize(5)>
        Public Fd10xNamesS() As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared instances are used only so that Marshal.SizeOf can be given a boxed value of each
        ''' layout. Their field contents do not affect the size that is returned.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        '''  Initiates a new structure
        ''' </summary>

        Public Sub New(dummy As String)
            ' A Visual Basic structure cannot declare a parameterless constructor, so the dummy
            ' argument exists only to run this initialization. Its value is never read.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 5 creates six elements, indexed 0 through 5, in each of
            ' these arrays.
            ReDim Fd2xNamesR(5)
            ReDim Fd4xNamesR(5)
            ReDim Fd6xNamesR(5)
            ReDim Fd8xNamesR(5)
            ReDim Fd10xNamesR(5)
            ReDim Fd2xNamesS(5)
            ReDim Fd4xNamesS(5)
            ReDim Fd6xNamesS(5)
            ReDim Fd8xNamesS(5)
            ReDim Fd10xNamesS(5)
        End Sub

        ''' <summary>
        '''  Calculates the size of a FieldDefinition
        ''' </summary>
        ''' <param name="DataFormatString">Describes whether or not the Masterfile that will be read as a table has a computed structure for its contents, or a structure reflective of the physical contents of the file.</param>
        ''' <returns>Size in integer</returns>

        Public Shared Function [GetSize](DataFormatString As String) As Integer
            Dim result As Integer

            ' As in FromString, the name is trimmed and upper-cased first; "qdbi" or " QDBI"
            ' here yields the QDBI layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size comes from the marshaled layout of the QDBI structure rather than
                    ' from its managed size. The size of each array is fixed by its SizeConst.
                    result = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The error is shown to the user and then rethrown. The original exception
                    ' survives only as text inside the new message, not as an InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format string, including an empty string or Nothing, falls through
                    ' to the HP layout size.
                    result = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return result
        End Function

    End Structure
#End Region

#Region "M_EXP_TYPE"
    Partial Public Structure M_EXP_TYPE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Raw HP record layout. Each Char array marshals as one byte per character, so the record
        ''' is 2+2+30+8+4+4+4 = 54 bytes. Dist starts at offset 0, Code at 2, Name at 4, NameAbbr at
        ''' 34, and the three audit fields at 42, 46 and 50.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

            ''' <summary>
            '''  Structure to string
            ''' </summary>

            Friend Function AsString() As String
                Dim result As String

                Try
                    ' The unmanaged byte length of the layout is used for both the buffer and the
                    ' native allocation, so the bytes copied match the record length exactly.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes into the native
                        ' block. Marshal.Copy then brings those bytes back into the managed
                        ' buffer.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' The Finally block frees the native block even when marshaling or copying
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the returned string is exactly one
                    ' record long (54 characters for this layout).
                    result = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            ''' String to structure
            ''' </summary>
            Friend Function FromString(str As String) As M_EXP_TYPE.HPStruct
                Dim result As M_EXP_TYPE.HPStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes plus a terminating null, and
                    ' PtrToStructure reads a full layout's worth from the start, so a
                    ' shorter str is first padded with spaces to 54 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads only the first 54 bytes. A longer str is therefore
                    ' silently truncated to one record, because PadRight never shortens a string.
                    Dim tmpObj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' When str is Nothing, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing. In that case an empty structure with Nothing
                    ' arrays is returned instead.
                    Dim record As M_EXP_TYPE.HPStruct =
                        If((tmpObj Is Nothing), New M_EXP_TYPE.HPStruct(), CType(tmpObj, M_EXP_TYPE.HPStruct))
                    Marshal.FreeHGlobal(ptr)
                    result = record
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            '''  Byte array to string
            ''' </summary>
            ''' <param name="byteArray">Byte Array that will create the string.</param>
            ''' <returns>Converted string</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim result As String

                Try
                    ' The expected record length is used only for the Nothing case, which yields a
                    ' string of that many spaces.
                    Dim num As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        result = New String(CChar(Space(1)), num)
                    Else
                        Dim builder As StringBuilder = New StringBuilder()
                        Dim bytes As Byte() = byteArray
                        For i As Integer = 0 To bytes.Length - 1
                            Dim b As Byte = bytes(i)
                            ' Chr maps each byte through the current ANSI code page. Bytes 0 to
                            ' 127 come back unchanged, and the string length always equals the
                            ' array length.
                            builder.Append(Chr(b))
                        Next

                        result = builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            '''  String to byte array
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UTF-16 encoding gives two bytes per character, so this output is not the
                    ' one-byte-per-character form that ByteArrayToString reads back.
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Raw QDBI record layout. At one byte per character it totals 3+2+30+8+8+8+8 = 67 bytes.
        ''' Dist is one character wider than in the HP layout, and each audit field is twice as
        ''' wide.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend Dist() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

            ''' <summary>
            '''  Structure to string
            ''' </summary>

            Friend Function AsString() As String
                Dim result As String

                Try
                    ' Same round trip as the HP AsString, except that the buffer and the returned
                    ' string are 67 characters long.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    result = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            ''' String to structure
            ''' </summary>
            Friend Function FromString(str As String) As M_EXP_TYPE.QDBIStruct
                Dim result As M_EXP_TYPE.QDBIStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to the 67-character QDBI record length
                    ' before it is converted to ANSI bytes. A longer str is read only up to that
                    ' length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tmpObj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim record As M_EXP_TYPE.QDBIStruct =
                        If((tmpObj Is Nothing), New M_EXP_TYPE.QDBIStruct(), CType(tmpObj, M_EXP_TYPE.QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    result = record
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            '''  Byte array to string
            ''' </summary>
            ''' <param name="byteArray">Byte Array that will create the string.</param>
            ''' <returns>Converted string</returns>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim result As String

                Try
                    Dim num As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' For a Nothing array the result is 67 spaces, one blank QDBI record.
                        result = New String(CChar(Space(1)), num)
                    Else
                        Dim builder As StringBuilder = New StringBuilder()
                        Dim bytes As Byte() = byteArray
                        For i As Integer = 0 To bytes.Length - 1
                            Dim b As Byte = bytes(i)
                            builder.Append(Chr(b))
                        Next

                        result = builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            '''  String to byte array
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' Like the HP version, this produces two bytes per character.
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        '''  FromString returns the structure <see cref="M_EXP_TYPE"/> from a string.  The string is interpreted as a raw stream of characters that have a one-to-one correspondency to addresses in a potential occurrence of the structure <see cref="M_EXP_TYPE"/>
        ''' </summary>
        ''' <param name="str">Incoming set of bytes to be translated.</param>
        ''' <param name="DataFormatString">Describes whether or not the Masterfile that will be read as a table has a computed structure for its contents, or a structure reflective of the physical contents of the file.</param>
        ''' <returns><see cref="M_EXP_TYPE"/></returns>
        Public Function FromString(str As String, DataFormatString As String) As M_EXP_TYPE
            Dim result As M_EXP_TYPE

            Try
                ' A new result is built for each call. Only the seven record fields are filled,
                ' and all other members stay as the constructor leaves them.
                Dim struc As M_EXP_TYPE = New M_EXP_TYPE(Nothing)
                ' The format name is trimmed and upper-cased, so "qdbi" and " QDBI " both select
                ' the QDBI layout. Every other value uses the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout replaces the shared sQDBIInt, and the conversions
                        ' below read from it. Another parse that runs between these lines would
                        ' change what they read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only the QDBI Dist goes through DeflateString with a width of 2 and a
                        ' fill of "0". All other text fields use HPStrToVBStr in both layouts.
                        struc.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        struc.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        struc.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        struc.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        struc.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The QDBI audit date and time are 8-character fields decoded as unsigned
                        ' numbers. The HP branch decodes its 4-character fields with the COMP
                        ' routines instead.
                        struc.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' CInt throws an overflow if the decoded time falls outside the Integer
                        ' range. That exception is caught and rethrown below.
                        struc.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    Case Else
                        ' As in the QDBI branch, the shared sHPInt is overwritten first and then
                        ' read field by field.
                        sHPInt = sHPInt.FromString(str)
                        struc.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        struc.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        struc.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        struc.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        struc.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The 4-character HP audit date is decoded by COMPToVBDate, and the time
                        ' by COMPToVar.
                        struc.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        struc.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))

                End Select
                result = struc
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_EXP_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Serializes this instance through AsString for the given format. The obj argument is not
        ''' read.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for parsing. It returns the M_EXP_TYPE built by FromString, boxed
        ''' as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

#End Region

End Class
