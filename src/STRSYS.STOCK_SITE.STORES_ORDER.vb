' Converts stock site records between .NET structures and fixed-width text, and holds the
' in-memory fields of a STORES_ORDER record. Two byte layouts are used: HP at 118 bytes and QDBI
' at 115 bytes. Each layout's AsString marshals the structure into unmanaged memory, copies the
' bytes out and turns each byte into one character through ByteArrayToString. FromString goes the
' other way: it pads the text to the layout size, copies it to unmanaged memory as ANSI bytes and
' lets PtrToStructure split it into the char-array fields. STORES_ORDER keeps shared HPStruct and
' QDBIStruct instances so that GetSize can return the marshaled byte count for a format name, and
' every method with a Try block shows a message box before rethrowing.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS
#Region "Public Structs"

    Partial Public Structure STOCK_SITE
        Implements IMasterfileRetriever

#Region "HP Structures"

        ''' <summary>
        ''' Sequential layout with the default ANSI character set makes each char array take exactly
        ''' SizeConst bytes with no gaps, giving 118 bytes in total. Key 1 sits at offsets 0-15, key
        ''' 2 at 16-27, key 3 at 28-33, the issue and override cargo at 34-57, the audit fields at
        ''' 58-77 and Rfu at 78-117. Changing any SizeConst or the field order moves every later
        ''' offset and the record size.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
    Private Structure HPStruct
            ' Stock Site fields
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend No() As Char ' key 1

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkDist() As Char ' key 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkWhouse() As Char ' key 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkYear() As Char ' key 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkStock() As Char ' key 2

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Dist() As Char ' key 3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Whouse() As Char ' key 3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Year() As Char ' key 3

            'Cargo

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LowIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HighIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MaxIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MaxIbissue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideLi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideMi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideMibi() As Char
            ' resume

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TimeStamp() As Char
            ' padding
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Rfu() As Char

            ''' <summary>
            ''' Yields one character per marshaled byte, so the string length equals the record
            ''' size. For ASCII content the result can be passed back to FromString to rebuild the
            ''' same fields.
            ''' </summary>
            Friend Function AsString() As String
                Dim result As String
                Dim arr() As Byte
                Dim ptr As IntPtr
                Dim size As Integer

                Try


                    size = Marshal.SizeOf(Me)
                    ' The byte array is sized from the same Marshal.SizeOf value as the unmanaged
                    ' buffer, so the Copy below fills it exactly.
                    ReDim arr((Marshal.SizeOf(Me) - 1))
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each char array into the buffer as single bytes.
                        ' The Finally block frees the buffer even if marshaling or copying throws.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    result = ByteArrayToString(arr)

                Catch e As Exception
                    ' The user sees this modal box first. The caller then gets an
                    ' ApplicationException whose text holds the original message and stack trace,
                    ' but the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            ''' Reads str as ANSI bytes from its first character. PtrToStructure reads a full record
            ''' whatever the string length, so a shorter str is first padded with spaces to 118
            ''' characters. The calling instance only supplies its type and size, and its own fields
            ''' are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STOCK_SITE.HPStruct
                Dim result As STOCK_SITE.HPStruct
                Dim arr() As Byte
                Dim ptr As IntPtr
                Dim size As Integer
                Dim o As Object

                Try
                    size = Marshal.SizeOf(Me)
                    ' Worked example: "0102" becomes "0102" plus 114 spaces, so DiNo reads "01",
                    ' WhNo reads "02" and every later field is spaces. PadRight never shortens, so
                    ' from a longer string only the first 118 bytes are read. A Nothing str is
                    ' passed on unpadded.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    o = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' If PtrToStructure returns no object, a default HPStruct whose arrays are all
                    ' Nothing is returned, which avoids a failed cast.
                    result = If(o Is Nothing, New STOCK_SITE.HPStruct, CType(o, STOCK_SITE.HPStruct))
                    ' The buffer is freed only after PtrToStructure has copied its bytes into the
                    ' new structure's arrays.
                    Marshal.FreeHGlobal(ptr)

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function ' FromString

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Dim size As Integer

                Try
                    ' The shared instance is used only for its marshaled size, which sets the
                    ' length of the blank string returned for Nothing input.
                    size = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-space string that converts to its single character
                        ' here, so the result is size spaces.
                        result = New String(Space(1), size)
                        Return result
                    End If

                    Dim sb As New Text.StringBuilder
                    Dim byteValue As Byte
                    ' assuming the byte array is ascii encoded
                    For Each byteValue In byteArray
                        ' Chr maps each byte to one character, so bytes 0-127 come back as the
                        ' same ASCII characters and the string length equals the array length.
                        ' Zero bytes stay as embedded null characters and do not end the string.
                        sb.Append(Chr(byteValue))
                    Next byteValue
                    result = sb.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character in UTF-16 little-endian
                    ' order, so "AB" becomes 4 bytes. This differs from the one-byte-per-character
                    ' text that AsString and FromString use.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

        End Structure ' HPStruct

#End Region

#Region "QDBI Structures"

        ''' <summary>
        ''' This layout is 115 bytes. Key 1 sits at 0-18 with a 3-byte DiNo and a 4-byte YrNo, the
        ''' four 12-byte issue fields at 19-66, the overrides at 67-74 and five 8-byte audit fields
        ''' at 75-114. It has no key 2 or key 3 group and no Rfu padding, so fields with the same
        ''' name sit at other offsets than in HPStruct.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ' Stock Site fields
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char ' key 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend No() As Char ' key 1

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend LowIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend HighIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend MaxIssue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend MaxIbissue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideLi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideMi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend OverrideMibi() As Char
            ' resume

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TimeStamp() As Char

            ''' <summary>
            ''' Works like HPStruct.AsString but over this layout, so the string is 115 characters
            ''' long.
            ''' </summary>
            Friend Function AsString() As String
                Dim result As String
                Dim arr() As Byte
                Dim ptr As IntPtr
                Dim size As Integer

                Try


                    size = Marshal.SizeOf(Me)
                    ReDim arr((Marshal.SizeOf(Me) - 1))
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' The buffer is freed in the Finally block whether or not marshaling
                        ' succeeds.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    result = ByteArrayToString(arr)

                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function

            ''' <summary>
            ''' PtrToStructure reads 115 bytes here, so a shorter str is first padded with spaces
            ''' to 115 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STOCK_SITE.QDBIStruct
                Dim result As STOCK_SITE.QDBIStruct
                Dim arr() As Byte
                Dim ptr As IntPtr
                Dim size As Integer
                Dim o As Object

                Try
                    size = Marshal.SizeOf(Me)
                    ' Worked example: a 19-character str holding only key 1 fills DiNo through No,
                    ' then padding leaves the issue, override and audit fields as spaces.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    o = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When PtrToStructure gives no object, the method returns a default QDBIStruct
                    ' with Nothing arrays instead of casting.
                    result = If(o Is Nothing, New STOCK_SITE.QDBIStruct, CType(o, STOCK_SITE.QDBIStruct))
                    ' The buffer is released only after its bytes have been copied into the
                    ' result.
                    Marshal.FreeHGlobal(ptr)

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function ' FromString

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Dim size As Integer

                Try
                    ' The size of the shared QDBI instance sets the length of the all-space string
                    ' returned for Nothing input.
                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        result = New String(Space(1), size)
                        Return result
                    End If

                    Dim sb As New Text.StringBuilder
                    Dim byteValue As Byte
                    ' assuming the byte array is ascii encoded
                    For Each byteValue In byteArray
                        ' One character per byte, exactly as in HPStruct.ByteArrayToString.
                        sb.Append(Chr(byteValue))
                    Next byteValue
                    result = sb.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

                Return result
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' The result has two bytes per character, unlike the single-byte record text
                    ' this structure produces.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_SITE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
        End Structure ' QDBIStruct

#End Region


    End Structure

    Partial Public Structure STORES_ORDER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Marshal.SizeOf looks only at the type's layout, so these shared instances serve as size
        ''' probes and their field values never matter.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this constructor takes an
        ''' argument it ignores. An instance created without it has Tag and ExtraData left as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' After trimming and upper-casing, only "QDBI" selects the QDBI size. Any other value,
        ''' including Nothing, gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim result As Integer

            ' Worked example: " qdbi " trims and upper-cases to "QDBI" and returns 115, while "HP"
            ' returns 118.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    result = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_ORDER.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_ORDER.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    result = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_ORDER.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_ORDER.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
            Return result
        End Function
#Region "Fields"
        ' table key
#Region "Tag support"

        ''' <summary>
        ''' Holds any caller-chosen object. The constructor gives it a fresh Object, and a default
        ''' instance leaves it Nothing.
        ''' </summary>
        Public Tag As Object

#End Region

        ''' <summary>
        ''' Holds extra named values. The dictionary exists only after the dummy-argument
        ''' constructor runs, so a default instance needs it assigned before use.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Starts False on every new instance.
        ''' </summary>
        Public IsDirty As Boolean

        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String

        ''' <summary>
        ''' The char[n] notes record widths only. These String fields take any length, so keeping
        ''' values within those widths falls to the code that fills them.
        ''' </summary>
        Public No As String ' char[5]

        ' table assist key fields
        Public LineNo As String ' char[3]

        ' Info Fields
        Public DiNo As String ' char[3]
        Public WhNo As String ' char[2]
        Public YrNo As String ' char[4]
        Public VeNo As String ' char[6]
        Public Desc As String ' char[30]

        ''' <summary>
        ''' Holds Date's default value until it is assigned.
        ''' </summary>
        Public DateStamp As Date ' TDate


        ' Orders Fields
        Public PoNo As String ' char[12]
        ''' <summary>
        ''' OrderAmt and OrderRcv are Doubles that start at 0.
        ''' </summary>
        Public OrderAmt As Double
        Public OrderRcv As Double
        Public Cost As Double ' real
        Public Taxp As Double ' real
        Public HndCharge As Double ' real
        ''' <summary>
        ''' Stored as a String although noted as CHAR(1), so a longer value is accepted here.
        ''' </summary>
        Public Status As String ' CHAR(1)

        ' resume
        Public DateAdded As Date ' TDate;
        Public DateChged As Date ' TDate;
        Public OprIdAdd As String ' char[3]
        Public OprIdChg As String ' char[3]
        ''' <summary>
        ''' TimeStamp is an Integer here, while HPStruct holds it as 4 characters and QDBIStruct as
        ''' 8.
        ''' </summary>
        Public TimeStamp As Integer
        ''' <summary>
        ''' Noted as char[46], which is wider than the 40-byte Rfu in HPStruct.
        ''' </summary>
        Public Rfu As String ' char[46]

#End Region
    End Structure

#End Region

End Class
