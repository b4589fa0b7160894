' Converts PERPAY records between .NET values and fixed-width character strings in two layouts,
' QDBI and a default HP layout. TXSIT03.AsString copies its fields into a shared layout structure,
' converting each date, string and number to that layout's encoding. That structure's AsString
' then marshals it to unmanaged memory and turns each byte into one character.
' QDBIStruct.FromString goes the other way, marshaling a padded ANSI string back into a new
' structure. GetSize reports the marshaled size of the same shared structure that AsString fills
' for a format, and each Try block shows a failure in a message box before rethrowing it as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXSDI05

        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            '/ <summary>
            '/ convert the byte array to a String object
            '/ </summary>
            '/ <param name="byteArray">byte array to convert</param>
            '/ <returns>(String)</returns>

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                ' Each byte becomes the character with that code through Chr, so the string has
                ' one character per byte: bytes 65 and 66 give "AB".
                Try
                    Dim SIZE As Integer = Marshal.SizeOf(sHPInt)

                    ' A Nothing array still yields a full-width record: spaces as many as the
                    ' marshaled size of the shared sHPInt.
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), SIZE)
                    End If

                    Dim sMsg As New System.Text.StringBuilder
                    For Each Msg In byteArray
                        Call sMsg.Append(Chr(Msg))
                    Next

                    Return sMsg.ToString
                Catch ex As Exception
                    ' The user sees the message first, then callers get an ApplicationException
                    ' carrying the same message and stack trace text, whatever the original
                    ' exception type was.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '/ <summary>
            '/ convert a String to a byte array
            '/ </summary>
            '/ <param name="str">String to convert</param>
            '/ <returns>(Byte())</returns>

            Private Shared Function StringToByteArray(str As [String]) As Byte()
                ' UnicodeEncoding writes two bytes per character, little-endian, with no byte
                ' order mark, so "AB" gives 65,0,66,0. ByteArrayToString maps one byte to one
                ' character, so passing this output back through it does not return str. A Nothing
                ' str makes GetBytes throw, which lands in the Catch below.
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        '/
        '/ non hp like structures 
        '/

        Private Structure QDBIStruct
            ''' <summary>
            ''' Each field marshals as a fixed inline character array of its SizeConst length, so
            ''' the record is the six widths end to end, 8+8+8+30+6+12 = 72 characters, with no
            ''' separators between fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsdi05EffDate() As [Char]

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsdi05AuditDate() As [Char]

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsdi05AuditId() As [Char]

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txsdi05Comment() As [Char]

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsdi05Rate() As [Char]

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend Txsdi05GrossMax() As [Char]

            '/ <summary>
            '/ gets the structure as a String that is ready for a call to HP
            '/ </summary>
            '/ <returns>(String)</returns>

            Friend Function AsString() As [String]
                Try
                    ' The structure is marshaled into a temporary unmanaged buffer of its exact
                    ' size and copied back into a managed byte array. Each byte then becomes one
                    ' character, so the result is Marshal.SizeOf(Me) characters long.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        ' Freed in Finally so the buffer is released even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            '/ <summary>
            '/ sets the structure from a String returned from HP
            '/ </summary>
            '/ <param name="str">String to convert</param>
            '/ <returns>(QDBIStruct)</returns>

            Friend Function FromString(str As [String]) As QDBIStruct
                ' Builds and returns a new QDBIStruct from str and leaves Me unchanged, so callers
                ' must use the return value.
                Try
                    Dim SIZE As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character. PadRight only lengthens:
                    ' with SIZE 72, a 10-character str gains 62 spaces, while a longer str is
                    ' passed whole and only its first 72 bytes are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(SIZE)))
                    ' PtrToStructure reads the full structure width from the buffer, so a shorter
                    ' str was first padded with spaces to that many characters.
                    Dim x = DirectCast(Marshal.PtrToStructure(ptr, [GetType]()), QDBIStruct)
                    ' Releases the buffer from StringToHGlobalAnsi; PtrToStructure has already
                    ' copied the characters into x.
                    Marshal.FreeHGlobal(ptr)
                    Return x
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '/ <summary>
            '/ convert the byte array to a String object
            '/ </summary>
            '/ <param name="byteArray">byte array to convert</param>
            '/ <returns>(String)</returns>

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Same per-byte conversion as the HP version, but the blank fallback is sized
                    ' to the shared sQDBIInt record.
                    Dim SIZE As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), SIZE)
                    End If

                    Dim sMsg As New System.Text.StringBuilder
                    For Each Msg In byteArray
                        Call sMsg.Append(Chr(Msg))
                    Next

                    Return sMsg.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '/ <summary>
            '/ convert a String to a byte array
            '/ </summary>
            '/ <param name="str">String to convert</param>
            '/ <returns>(Byte())</returns>

            Private Shared Function StringToByteArray(str As [String]) As Byte()
                Try
                    ' Two bytes per character as in HPStruct.StringToByteArray; a Nothing str
                    ' throws and is rethrown below.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure TXSIT03 : Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData hold caller data outside the record layout; AsString writes neither
        ''' into either format.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' AsString neither reads nor changes this flag.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' Each date is encoded per layout in AsString: VBDateToHPUnsignedNum for QDBI,
        ''' VBDateToCOMP otherwise.
        ''' </summary>
        Public Txsit03EffDate As Date
        '/ <summary>4 byte floating point BCD number in VB DATE format</summary>
        Public Txsit03AuditDate As Date
        '/ <summary>4 byte floating point BCD number in VB DATE format</summary>
        Public Txsit03AuditId As String
        '/ <summary>X format</summary>
        Public Txsit03Comment As String
        '/ <summary>X format</summary>
        Public Txsit03RtSize As Integer
        '/ <summary>2 byte binary number</summary>
        <ArraySize(9)> Public Txsit03Rate() As Object
        '/ <summary>substructure, Txsit03Rate, is an array of 10, Small BCD object</summary>

        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Both layout structures are shared by every TXSIT03 value. Each AsString call overwrites
        ''' the fields it sets before serializing, and GetSize measures these same instances.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The parameter is ignored. A Structure cannot declare a parameterless Sub New, and a
        ''' default TXSIT03 leaves Tag, ExtraData and Txsit03Rate as Nothing, so this constructor
        ''' must run before AsString can index Txsit03Rate.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 9 gives indices 0 through 9. These are the ten rates AsString
            ' copies into Txsit03Rate_1 to Txsit03Rate_10.
            ReDim Txsit03Rate(9)
        End Sub

        '// The following Shared functions deal with the general activities of the files

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the match, as AsString does, so
            ' "qdbi" or " QDBI" returns the QDBI size. Any other value returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The marshaled size of the shared QDBI structure is the fixed record length
                    ' for that format.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex2 As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT03.  message>" & ex2.Message.ToString & "<stacktrace>" & ex2.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT03.  message>" & ex2.Message.ToString & "<stacktrace>" & ex2.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the record text for the named format by filling the matching shared structure and
        ''' serializing it. The name is trimmed and upper-cased, so "qdbi " selects QDBI.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"
                    Try
                        With Me
                            sQDBIInt.Txsit03EffDate = VBDateToHPUnsignedNum(.Txsit03EffDate)
                            sQDBIInt.Txsit03AuditDate = VBDateToHPUnsignedNum(.Txsit03AuditDate)
                            ' A Nothing AuditId becomes eight spaces, and "AB" becomes "AB" plus
                            ' six spaces. PadRight never shortens, so a longer id reaches
                            ' VBStrToHPStr at full length together with the width 8.
                            If Not .Txsit03AuditId Is Nothing Then
                                sQDBIInt.Txsit03AuditId = VBStrToHPStr(.Txsit03AuditId.PadRight(8), 8)
                            Else
                                sQDBIInt.Txsit03AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not .Txsit03Comment Is Nothing Then
                                sQDBIInt.Txsit03Comment = VBStrToHPStr(.Txsit03Comment.PadRight(30), 30)
                            Else
                                sQDBIInt.Txsit03Comment = VBStrToHPStr(Space(30), 30)
                            End If
                            ' RtSize goes through a signed QDBI conversion, while every rate below
                            ' uses an unsigned one with arguments 0 and 6.
                            sQDBIInt.Txsit03RtSize = VarToQDBISignedNum(.Txsit03RtSize, 4, 0)
                            ' Rates are copied by position: zero-based array index n goes to the
                            ' one-based field Txsit03Rate_(n+1).
                            sQDBIInt.Txsit03Rate_1 = VarToHPUnsignedNum(.Txsit03Rate(0), 0, 6)
                            sQDBIInt.Txsit03Rate_2 = VarToHPUnsignedNum(.Txsit03Rate(1), 0, 6)
                            sQDBIInt.Txsit03Rate_3 = VarToHPUnsignedNum(.Txsit03Rate(2), 0, 6)
                            sQDBIInt.Txsit03Rate_4 = VarToHPUnsignedNum(.Txsit03Rate(3), 0, 6)
                            sQDBIInt.Txsit03Rate_5 = VarToHPUnsignedNum(.Txsit03Rate(4), 0, 6)
                            sQDBIInt.Txsit03Rate_6 = VarToHPUnsignedNum(.Txsit03Rate(5), 0, 6)
                            sQDBIInt.Txsit03Rate_7 = VarToHPUnsignedNum(.Txsit03Rate(6), 0, 6)
                            sQDBIInt.Txsit03Rate_8 = VarToHPUnsignedNum(.Txsit03Rate(7), 0, 6)
                            sQDBIInt.Txsit03Rate_9 = VarToHPUnsignedNum(.Txsit03Rate(8), 0, 6)
                            sQDBIInt.Txsit03Rate_10 = VarToHPUnsignedNum(.Txsit03Rate(9), 0, 6)
                        End With

                        ' Assigning to AsString sets the return value, which the function returns
                        ' once the Select ends.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any format other than QDBI, including an empty string, is serialized in the HP
                ' layout.
                Case Else
                    Try
                        With Me
                            sHPInt.Txsit03EffDate = VBDateToCOMP(.Txsit03EffDate)
                            sHPInt.Txsit03AuditDate = VBDateToCOMP(.Txsit03AuditDate)
                            If Not .Txsit03AuditId Is Nothing Then
                                ' The HP layout holds AuditId in 4 characters rather than the 8
                                ' used for QDBI; the Comment is 30 in both.
                                sHPInt.Txsit03AuditId = VBStrToHPStr(.Txsit03AuditId.PadRight(4), 4)
                            Else
                                sHPInt.Txsit03AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not .Txsit03Comment Is Nothing Then
                                sHPInt.Txsit03Comment = VBStrToHPStr(.Txsit03Comment.PadRight(30), 30)
                            Else
                                sHPInt.Txsit03Comment = VBStrToHPStr(Space(30), 30)
                            End If
                            ' Here RtSize and all ten rates use VarToCOMP, with the same argument
                            ' pairs as in the QDBI branch.
                            sHPInt.Txsit03RtSize = VarToCOMP(.Txsit03RtSize, 4, 0)
                            sHPInt.Txsit03Rate_1 = VarToCOMP(.Txsit03Rate(0), 0, 6)
                            sHPInt.Txsit03Rate_2 = VarToCOMP(.Txsit03Rate(1), 0, 6)
                            sHPInt.Txsit03Rate_3 = VarToCOMP(.Txsit03Rate(2), 0, 6)
                            sHPInt.Txsit03Rate_4 = VarToCOMP(.Txsit03Rate(3), 0, 6)
                            sHPInt.Txsit03Rate_5 = VarToCOMP(.Txsit03Rate(4), 0, 6)
                            sHPInt.Txsit03Rate_6 = VarToCOMP(.Txsit03Rate(5), 0, 6)
                            sHPInt.Txsit03Rate_7 = VarToCOMP(.Txsit03Rate(6), 0, 6)
                            sHPInt.Txsit03Rate_8 = VarToCOMP(.Txsit03Rate(7), 0, 6)
                            sHPInt.Txsit03Rate_9 = VarToCOMP(.Txsit03Rate(8), 0, 6)
                            sHPInt.Txsit03Rate_10 = VarToCOMP(.Txsit03Rate(9), 0, 6)
                        End With

                        ' sHPInt.AsString serializes the shared HP structure just filled above.
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
