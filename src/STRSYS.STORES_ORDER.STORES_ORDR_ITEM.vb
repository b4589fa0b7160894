' Converts stores-order line records between fixed-width structures and flat strings, in two
' layouts, HP and QDBI, and holds the public shape of an order item. AsString marshals a record
' into a block of unmanaged memory, copies the bytes into an array and maps each byte to one
' character. FromString does the reverse: it pads the text to the record length, copies it into
' unmanaged memory as ANSI, one byte per character, and reads a new record back. STORES_ORDR_ITEM
' keeps shared default instances of both layouts. GetSize uses them to report the record length
' for a chosen format. Every failure is shown in a message box and then rethrown as an
' ApplicationException.
Imports System.Collections.Generic
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

    Partial Public Structure STORES_ORDER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' One HP-format record. Each field is a fixed-width char array marshalled in place, one
        ''' byte per character, so the fields sit back to back in declaration order. Resizing or
        ''' reordering any field shifts the offset of every later field and changes the record
        ''' length that callers rely on.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYrNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend OrderAmt() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend OrderRcv() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend Cost() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Taxp() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend HndCharge() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
            ''' <summary>
            ''' Trailing filler: the last 40 bytes of the record, at offsets 116 to 155.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu() As Char

            ''' <summary>
            ''' Serialises the record so that field offsets in the string match those in the
            ''' marshalled structure. A 156-byte HP record becomes a 156-character string, with each
            ''' field at the position where FromString expects to read it.
            ''' </summary>
            Friend Function AsString() As String
                Dim sZ As Integer
                Dim bytArray() As Byte

                Try
                    'Get Managed Size
                    sZ = Marshal.SizeOf(Me)

                    'Traspose Structure to Byte Array
                    ReDim bytArray(Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block and the byte array are both sized from Marshal.SizeOf,
                    ' so Copy reads exactly the bytes that StructureToPtr wrote.
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(sZ)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, bytArray, 0, sZ)
                        ' The block is freed after Marshal.Copy has read it, or when either
                        ' call throws; freeing it earlier would copy released memory.
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try

                    'Convert Byte Array to String
                    Return (ByteArrayToString(bytArray))

                Catch ex As Exception
                    ' Callers never receive the marshalling exception itself, only an
                    ' ApplicationException whose text repeats the original message and stack
                    ' trace.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new record and leaves Me unchanged; Me only supplies the type and size.
            ''' For example, a 10-character str is padded to 156 characters, so every field past the
            ''' first 10 bytes comes back as spaces. A longer str is not cut, but only its first 156
            ''' bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim sZ As Integer
                Dim ptr As IntPtr
                Dim obj As Object
                Dim ret As HPStruct

                Try
                    'Get Managed Size
                    sZ = Marshal.SizeOf(Me)

                    'Populate structure with string
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sZ)))
                    ' PtrToStructure reads a full record from the ANSI copy of str, one byte
                    ' per char, so str is expected to hold each field at its offset; a
                    ' shorter str is first padded with spaces to the record length.
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When PtrToStructure yields Nothing, a default record is returned instead,
                    ' with all of its arrays left as Nothing.
                    ret = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
                    Marshal.FreeHGlobal(ptr)

                    'Exit Function
                    Return ret

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Chr is applied to each byte, so the string has exactly as many characters as the
            ''' array has bytes. Byte values 0 to 127 become the matching ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim b As Byte

                Try
                    ' The method is Shared and has no Me, so the HP record length is taken from
                    ' the shared sHPInt instance. That length is used only to build the
                    ' space-filled result when no array is passed.
                    Dim sZ As Integer = Marshal.SizeOf(sHPInt)

                    'If no byte sent, return a string of spaces
                    If byteArray Is Nothing Then Return New String(Space(1), sZ)

                    'Traspose the data from the array into a string 
                    Dim sb As New StringBuilder
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next

                    'Flush buffer and exit function with the string
                    Return (sb.ToString)

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character and no byte-order mark, so
            ''' "AB" gives 41 00 42 00. That is twice the one-byte-per-character form used by
            ''' AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As System.Text.UnicodeEncoding

                Try

                    enc = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The QDBI counterpart of HPStruct, at 163 bytes. RefDiNo is 3 characters, RefYrNo 4, the
        ''' dates and operator fields 8, and the amounts and cost 12. The layout has no DiNo, WhNo,
        ''' YrNo or Rfu, and its methods follow the HPStruct ones step for step.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYrNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend OrderAmt() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend OrderRcv() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Cost() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Taxp() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend HndCharge() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char

            ''' <summary>
            ''' Same marshalling path as HPStruct.AsString, but the result is 163 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Dim sZ As Integer
                Dim bytArray() As Byte

                Try
                    'Get Managed Size
                    sZ = Marshal.SizeOf(Me)

                    'Traspose Structure to Byte Array
                    ReDim bytArray(Marshal.SizeOf(Me) - 1)
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(sZ)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, bytArray, 0, sZ)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try

                    'Convert Byte Array to String
                    Return (ByteArrayToString(bytArray))

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Reads with the QDBI offsets. Text built in the HP layout would be misread here,
            ''' because the two layouts already differ in the width of the first field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim sZ As Integer
                Dim ptr As IntPtr
                Dim obj As Object
                Dim ret As QDBIStruct

                Try
                    'Get Managed Size
                    sZ = Marshal.SizeOf(Me)

                    'Populate structure with string
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sZ)))
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' As in HPStruct, a Nothing result from PtrToStructure is replaced by a
                    ' default record.
                    ret = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)

                    'Exit Function
                    Return ret

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim b As Byte

                Try
                    ' The size comes from sQDBIInt, so the space-filled result for a missing array
                    ' is 163 characters, not 156.
                    Dim sZ As Integer = Marshal.SizeOf(sQDBIInt)

                    'If no byte sent, return a string of spaces
                    If byteArray Is Nothing Then Return New String(Space(1), sZ)

                    'Traspose the data from the array into a string 
                    Dim sb As New StringBuilder
                    For Each b In byteArray
                        ' One character per byte, the same mapping as the HP version.
                        sb.Append(Chr(b))
                    Next

                    'Flush buffer and exit function with the string
                    Return (sb.ToString)

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As System.Text.UnicodeEncoding

                Try

                    enc = New System.Text.UnicodeEncoding
                    ' Two bytes per character, unlike the one-byte form that FromString reads.
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure 'END DEFINITION

    Partial Public Structure STORES_ORDR_ITEM
        Implements TELTANORNetBase.IMasterfileRetriever

        '''''''''''''''''''''''''''
        ' PUBLIC MEMBER VARIABLES '

        Public Tag As Object
        ''' <summary>
        ''' Created only by the Sub New overload. A default-constructed item leaves this Nothing, so
        ''' callers must check before adding to it.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String
        Public SoNo As String
        Public Zero As String
        Public RefDiNo1 As String
        Public RefWhNo1 As String
        Public RefYrNo1 As String
        Public SoNo1 As String
        Public LineNo As String
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkYrNo As String
        Public SkNo As String
        Public OrderAmt As Double
        Public UnitPrice As Double
        Public Status As String
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        'Future use variable (filler)
        Public Rfu As String

        ''' <summary>
        ''' These defaults exist so that Marshal.SizeOf can measure each layout. SizeOf depends on
        ''' the type's layout, not on field values, so the instances never need filling in and can
        ''' be shared by every item.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this overload exists to create Tag
        ''' and ExtraData, and its argument is ignored. An item made with the default constructor,
        ''' or with no constructor at all, leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled record length for a layout. Only "QDBI", after Trim and
        ''' UCase, selects the QDBI layout; any other value, Nothing included, gives the HP
        ''' size. With one byte per Char the sizes are the sums of the SizeConst widths: 163
        ''' for QDBI and 156 for HP.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Example: " qdbi " becomes " QDBI " after UCase and "QDBI" after Trim, which selects
            ' the QDBI branch and returns 163. "QDB" does not match, so it falls to the HP branch
            ' and returns 156 without any error.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    'Get Managed Size
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch ex As Exception
                    ' Both branches show the error and then rethrow it as an ApplicationException.
                    ' The GetSizeQDBI and GetSizeMPE labels in the message tell which branch
                    ' failed.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                Try
                    'Get Managed Size
                    Return (Marshal.SizeOf(sHPInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

    End Structure 'END DEFINITION


End Class
