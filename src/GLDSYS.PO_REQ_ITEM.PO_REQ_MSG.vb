' Lays out one requisition line as fixed-width character records in two formats, QDBI and HP, and
' converts each layout to and from a flat string through unmanaged memory. Each private layout
' structure can render itself as a string (AsString) and parse a string into a new copy
' (FromString); both depend on Marshal.SizeOf giving the record length. PO_REQ_MSG carries the
' message's fields as plain public members and keeps one shared instance of each layout. GetSize
' uses those instances to report a record length for a format name, and the layouts' blank-string
' fallback sizes itself from them.
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
#Region "   PO_REQ_ITEM Declares "
    Partial Public Structure PO_REQ_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "   QDBI Structure: "
#Region "       Structure: QDBIStruct"
        ''' <summary>
        ''' QDBI record layout. Fields are marshalled in declared order, and the default ANSI
        ''' character marshalling gives each Char one byte, so the record is 115 bytes long.
        ''' Changing a width or the order moves every later field within the string.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UnitIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Price() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcctLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SubjTax() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcctSplit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Asset() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend DiscountAmt() As Char
            ''' <summary>
            ''' Copies the structure into a block of exactly record size, then into a byte array.
            ''' The Finally frees the block even if the copy throws. Each byte becomes one
            ''' character, so a QDBI result is always 115 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Chr maps bytes 0 to 127 to the same character and higher bytes through the
                    ' current ANSI code page. Reading the string back with FromString only
                    ' restores the same bytes under that same code page.
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged; Me supplies only the size and type.
            ''' If str is longer than the record, only its first s characters are read, so for QDBI
            ''' characters from position 116 onward are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim s As Integer = Marshal.SizeOf(Me)
                    ' The text is converted to the system ANSI code page with a trailing null. A
                    ' shorter str is first padded with spaces to the full record length so every
                    ' field is read from it.
                    If str IsNot Nothing AndAlso str.Length < s Then str = str.PadRight(s)
                    ' The ANSI copy is allocated with a trailing null. After padding it holds at
                    ' least s bytes, so PtrToStructure reads no further than the buffer. A Nothing
                    ' str skips the padding.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(p, Me.GetType), QDBIStruct)
                    ' PtrToStructure copies the bytes into new managed arrays, so the unmanaged
                    ' block can be released as soon as ret exists.
                    Marshal.FreeHGlobal(p)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns marshalled bytes into characters one byte at a time. The output length equals
            ''' the array length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim numChars As Integer
                Dim ret As String
                Try
                    ' numChars is used only for the Nothing case. It comes from the shared
                    ' sQDBIInt, so it is the QDBI record length.
                    numChars = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' The single-space string converts to a space character, so a missing
                        ' array yields a blank record of full length, 115 spaces.
                        ret = New String(Space(1), numChars)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        Dim bt As Byte
                        For Each bt In byteArray
                            builder.Append(Chr(bt))
                        Next
                        ret = builder.ToString
                    End If
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character. A
            ''' 115-character record gives 230 bytes, which is not the one-byte-per-character form
            ''' that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region

#Region "   HP Structure: "
#Region "       Structure: HPStruct"
        ''' <summary>
        ''' HP record layout: the same fields in the same order as QDBI, but several are narrower.
        ''' RefYear is 2 instead of 4, Quantity 8 instead of 9, Price 8 instead of 16, and each
        ''' audit field 4 instead of 8, for 79 bytes in total. A string built in one layout cannot
        ''' be parsed with the other.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Quantity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend UnitIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Price() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcctLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SubjTax() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcctSplit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Asset() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DiscountPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DiscountAmt() As Char
            ''' <summary>
            ''' Works like the QDBI version, but the result is 79 characters long, one per
            ''' marshalled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses the same padding and parsing steps as the QDBI version, with s equal to 79. A
            ''' 50-character input is padded with 29 spaces before it is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim s As Integer = Marshal.SizeOf(Me)
                    If str IsNot Nothing AndAlso str.Length < s Then str = str.PadRight(s)
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(p, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(p)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim numChars As Integer
                Dim ret As String
                Try
                    ' Here the blank fallback is sized from sHPInt, so a missing array yields 79
                    ' spaces.
                    numChars = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ret = New String(Space(1), numChars)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        Dim bt As Byte
                        For Each bt In byteArray
                            builder.Append(Chr(bt))
                        Next
                        ret = builder.ToString
                    End If
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Also UTF-16: a 79-character string becomes 158 bytes, not one per record byte.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region

    End Structure
#End Region

#Region "   PO_REQ_MSG Declares "
    Partial Public Structure PO_REQ_MSG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Caller-owned slot. The dummy-argument constructor sets it to a new Object; a
        ''' default-initialized structure leaves it Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Holds extra named values beside the fixed fields. It is created only by the
        ''' dummy-argument constructor, so callers using default initialization must allocate it
        ''' before adding entries.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not set or read by the code here; callers must maintain it themselves.
        ''' </summary>
        Public IsDirty As Boolean
#Region "   Available Fields: "
        ''' <summary>
        ''' Key fields shared with both record layouts, which give them different widths. RefYear,
        ''' for example, takes 4 characters in QDBI and 2 in HP.
        ''' </summary>
        Public RefDist As String
        Public RefYear As String
        Public PrNo As String
        Public LineNo As String
        Public Kind As String
        Public MsgId As String
        Public SeqNo As String
        ''' <summary>
        ''' Typed as Date and Integer here, while both record layouts hold the audit values as
        ''' character fields of width 8 (QDBI) or 4 (HP).
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As String

#End Region
        ''' <summary>
        ''' Shared default instances used only as layout templates, so Marshal.SizeOf can measure
        ''' the record length without a caller-supplied value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ' You can use this constructor to set any default values for new instances
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the record length for a format name. The name is trimmed and upper-cased first,
        ''' so " qdbi " selects QDBI and returns 115.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_MSG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_MSG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_MSG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_MSG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region

End Class
