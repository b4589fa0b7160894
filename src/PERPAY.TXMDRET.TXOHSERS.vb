' Defines two fixed-width text layouts for TXMDRET records and converts each between its structure
' and a flat string through unmanaged memory. HPStruct and QDBIStruct hold the same six columns in
' the same order, but QDBIStruct widens the dates, audit id and rates. AsString marshals the
' structure out and turns every byte into one character. FromString pads the text to the layout's
' size and marshals it back into a new structure. TXOHSERS is a separate record with dates,
' strings and 12-element arrays, and its GetSize returns the record width of the chosen layout
' from shared layout instances.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.MathGlobal
Imports LorroZo.TELTANORNetBase.TELTANORCommon
Imports LorroZo.TELTANORNetBase.ApplicationGlobal
Imports LorroZo.TELTANORNetBase.DataFile
Imports LorroZo.TELTANORNetBase.DataField
Imports LorroZo.TELTANORNetShared.IntegerGlobal
Imports LorroZo.TELTANORNetShared.HexGlobal
Imports LorroZo.TELTANORNetBase.StringGlobal
Imports LorroZo.TELTANORNetBase.IMasterfile
Imports LorroZo.TELTANORNetBase.IMasterfieldDescriptor
Imports LorroZo.TELTANORNetBase.IConnectionProvider
Imports LorroZo.TELTANORNetBase.ComparisonType
Imports LorroZo.TELTANORNetBase.LogicalOperatorType

Partial Public Class PERPAY
    Partial Public Structure TXMDRET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP layout with six character columns totalling 46 characters (4+4+4+30+2+2). Visual
        ''' Basic structures lay fields out sequentially by default, so declaration order is the
        ''' order of the columns in the record text.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxmdretEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxmdretAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxmdretAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend TxmdretComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TxmdretEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TxmdretErRate() As Char

            ''' <summary>
            ''' Builds the record text in four steps: measure the size with Marshal.SizeOf, copy the
            ''' structure into an unmanaged block of exactly that size, copy the block into a
            ''' managed byte array, then map each byte to one character. The result is therefore as
            ''' long as the marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Dim strTemp As String

                Try
                    Dim bytes As Integer = Marshal.SizeOf(Me)
                    ' arr(bytes - 1) sets the upper bound, so the array holds exactly bytes
                    ' elements, matching the count passed to Marshal.Copy below.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytes)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, bytes)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    strTemp = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error is shown in a dialog and then rethrown. The new
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, so callers see both the dialog and the exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return strTemp
            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from str and leaves Me unchanged; Me only supplies the
            ''' size and the runtime type. A Nothing string is passed through without padding.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim retVal As HPStruct

                Try
                    Dim bytes As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes. PtrToStructure then reads
                    ' Marshal.SizeOf bytes from the start of that block, so a shorter string
                    ' is first padded with spaces to the full record width.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bytes)))
                    ' Fields fill in declaration order from the start of the block. With
                    ' single-byte characters, "20240101..." puts characters 1-4 into
                    ' TxmdretEffDate, 5-8 into TxmdretAuditDate, 9-12 into TxmdretAuditId and
                    ' 13-42 into TxmdretComment.
                    retVal = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retVal
            End Function

            ''' <summary>
            ''' Uses Chr of each byte value, giving one character per byte in array order. A Nothing
            ''' array instead returns a run of spaces as long as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim numBytes As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), numBytes)
                    End If

                    Dim s As New StringBuilder()
                    For Each b As Byte In byteArray
                        s.Append(Chr(CInt(b)))
                    Next

                    Return s.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so a 4-character string gives 8
            ''' bytes. This is not the one-byte-per-character form that ByteArrayToString reads
            ''' back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout with the same six columns in the same order as HPStruct. The three leading
        ''' columns are widened to 8 and the two rate columns to 4, totalling 62 characters
        ''' (8+8+8+30+4+4) against HPStruct's 46.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxmdretEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxmdretAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TxmdretAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend TxmdretComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxmdretEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TxmdretErRate() As Char

            ''' <summary>
            ''' Same marshal-out sequence as HPStruct.AsString, so the string length follows the
            ''' QDBI marshaled size rather than the HP size.
            ''' </summary>
            Friend Function AsString() As String
                Dim strTemp As String

                Try
                    Dim bytes As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytes)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, bytes)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    strTemp = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return strTemp
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retVal As QDBIStruct

                Try
                    Dim bytes As Integer = Marshal.SizeOf(Me)
                    ' The pad target is the QDBI size. Text sized for the HP layout is therefore
                    ' extended with trailing spaces rather than rejected, and its characters fill
                    ' the wider QDBI columns by position.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bytes)))
                    retVal = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retVal
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Measured on the QDBI instance, so a Nothing array yields spaces to the QDBI
                    ' width.
                    Dim numBytes As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), numBytes)
                    End If

                    Dim s As New StringBuilder()
                    For Each b As Byte In byteArray
                        s.Append(Chr(CInt(b)))
                    Next

                    Return s.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same two-bytes-per-character encoding as the HP helper.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

#Region "TXOHSERS Declarations"
    Partial Public Structure TXOHSERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'This class-level variable holds miscellaneous 
        'user-defined information that is persisted between iterations 
        'for each instance of this type.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Tag As Object
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'This class-level variable holds miscellaneous 
        'user-defined information that is persisted between iterations 
        'for each instance of this type.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public ExtraData As Dictionary(Of String, Object)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'This class-level variable holds the 'IsDirty' status of the 
        'structure.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public IsDirty As Boolean
        ''' <summary>
        ''' Date is a value type, so it holds its minimum value until assigned, while the String and
        ''' Object fields start as Nothing.
        ''' </summary>
        Public TxohsersEffDate As Date
        Public TxohsersAuditDate As Date
        Public TxohsersAuditId As String
        Public TxohsersComment As String
        ''' <summary>
        ''' Declared as Object, so a rate can hold any boxed value; nothing here restricts or
        ''' converts its type.
        ''' </summary>
        Public TxohsersErRate As Object
        ''' <summary>
        ''' The ArraySize attribute does not allocate anything. These arrays stay Nothing until
        ''' New(dummy) runs.
        ''' </summary>
        <ArraySize(11)> Public TxohsersAc() As String
        <ArraySize(11)> Public TxohsersTs() As String
        <ArraySize(11)> Public TxohsersIc() As String
        <ArraySize(11)> Public TxohsersEmpeRate() As Object
        <ArraySize(11)> Public TxohsersEmprRate() As Object
#End Region
#Region "TXOHSERS Constructor"
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so the
        ''' dummy argument, which is never read, is what lets this initializer exist. A TXOHSERS
        ''' made any other way, for example as a default value, has Tag, ExtraData and all five
        ''' arrays set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ' (11) - 1 + 1 evaluates to 11, which is an upper bound. Each array therefore has 12
            ' elements, indexed 0 to 11, and every element starts as Nothing.
            TxohsersAc = New String((11) - 1 + 1) {}
            TxohsersTs = New String((11) - 1 + 1) {}
            TxohsersIc = New String((11) - 1 + 1) {}
            TxohsersEmpeRate = New Object((11) - 1 + 1) {}
            TxohsersEmprRate = New Object((11) - 1 + 1) {}
        End Sub
#End Region

        ''' <summary>
        ''' These shared instances are used only as Marshal.SizeOf arguments, here in GetSize and in
        ''' the nested ByteArrayToString helpers. SizeOf depends on the structure type, not on the
        ''' instances' field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

#Region "TXOHSERS GetSize"
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI
        ''' width. Any other value, including Nothing or an empty string, returns the HP
        ''' width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The match is exact after normalizing, so values such as "QDBI2" or "Q DBI" fall to
            ' the HP branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two branches use different labels (GetSizeQDBI and GetSizeMPE), so the
                    ' dialog and exception text show which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
#End Region
    End Structure
End Class
