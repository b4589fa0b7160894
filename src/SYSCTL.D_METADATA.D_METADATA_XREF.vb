' Converts fixed-width text records to and from the D_METADATA value, and reports record widths
' for D_METADATA_XREF. A record string is copied as ANSI bytes into unmanaged memory and read back
' by Marshal.PtrToStructure into one of two private char-array layouts, HPStruct or QDBIStruct,
' chosen by the format name the caller passes in. Each field is then turned into a string, integer
' or date through QSSHPNET helpers. The layouts are decoded into shared scratch fields, so each
' call overwrites the previous record held there. D_METADATA meets the
' TELTANORNetBase.IMasterfileRetriever interface by routing StringToObject to FromString and
' ObjectToString to AsString, and the catch blocks show a message box before throwing an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL
    Partial Public Structure D_METADATA
        Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Decoded, managed form of one record. Public FromString fills these fields from whichever
		''' fixed-width layout the format name selects.
		''' </summary>
		Public Key As String
		Public Desc As String
		''' <summary>
		''' Seq, Length and AuditTime come from CInt over the numeric helper results, so a decoded
		''' value outside the Integer range makes the public FromString fail.
		''' </summary>
		Public Seq As Integer
		Public Caption As String
		Public Length As Integer
		Public LegalValues As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Integer
		Public Required As String
		Public Numeric As String
		Public Filler As String
		''' <summary>
		''' Only the HP branch of FromString sets Rfu50. After a QDBI decode it keeps its default of
		''' Nothing, because QDBIStruct has no such field.
		''' </summary>
		Public Rfu50 As String

        ''' <summary>
        ''' HP record layout. The SizeConst widths add up to 416 characters
        ''' (78+60+4+60+4+128+4+4+4+1+1+18+50), and field order here is byte order in the record, so
        ''' changing any width or order shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=78)> Friend Key() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Seq() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Caption() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Length() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> Friend LegalValues() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Required() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Numeric() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend Filler() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50() As Char

            ''' <summary>
            ''' Marshals this layout into a freshly allocated unmanaged block of exactly SizeOf(Me)
            ''' bytes, copies that block into a managed byte array, and turns the bytes into a
            ''' string one character per byte.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' get the structure’s size
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' copy the Structure to memory 

                    Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is freed in the inner Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' copy the memory to the string
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The user sees a message box first, and then the caller gets a new
                    ' ApplicationException whose text repeats the message and stack trace; the
                    ' original exception is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string; the receiver is used only for its size
            ''' and type. A str longer than the layout is not cut, but PtrToStructure reads only the
            ''' first SizeOf(Me) bytes, so the extra characters are ignored. For example, a
            ''' 10-character str is padded to 416 before copying.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    ' get the structure’s size
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' allocate unmanaged memory to hold stru
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' copy the unmanaged memory to the structure
                    Dim result As HPStruct
                    ' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy of str, so a
                    ' shorter str is first padded with spaces to the whole record for this layout.
                    result = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)

                    ' unmanaged memory must be freed.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ' The ANSI copy is released before the result is returned.
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' Each byte is appended through Chr, so the string has as many characters as there are
            ''' bytes. For a Nothing array it instead returns spaces as wide as the HP layout, for
            ''' example 416 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' create a new HP structure
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' AsString always passes a filled array, so it never reaches this branch.
                    If byteArray Is Nothing Then
                        ' send back a blank string
                        Return New String(CChar(Space(1)), size)
                    Else

                        ' Common use of StringBuilder is to append short string.
                        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
                        Dim ch As Byte

                        For Each ch In byteArray
                            sb.Append(Chr(ch))
                        Next

                        Return sb.ToString

                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" becomes 4 bytes. This is
            ''' twice the one-byte-per-character width that FromString and AsString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout. Its widths add up to 386 characters, and it has no Rfu50 block. Seq,
        ''' Length and the three audit fields are 8 wide here, where HPStruct gives them 4, so the
        ''' two layouts cannot share one record string.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=78)> Friend Key() As Char 'char   Key[77];               // SYSCTL Key
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char 'char   Desc[59];              // Short Descr (not null term)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Seq() As Char 'char   Seq[8];                // Display Order
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Caption() As Char 'char   Caption[59];            // Caption
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Length() As Char 'char   Length[8];              // Length of Field
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> Friend LegalValues() As Char 'char   LegalValues[128];        // String of Lega Values
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char 'char   AuditId[7];               // Audit Id
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char 'char   AuditDate[6];             // Audit Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char 'char   AuditTime[6];             // Audit Time
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Required() As Char 'char   Required[1];              // Field Required
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Numeric() As Char 'char   Numeric[1];               // Numeric Only
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend Filler() As Char 'char   Filler[17];              // Unused Room
            ''' <summary>
            ''' Works the same way as HPStruct.AsString, but over this layout's 386-byte size.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' get the structure’s size
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' copy the Structure to memory 

                    Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' copy the memory to the string
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' Same rules as HPStruct.FromString: a shorter str is first padded with spaces to this
            ''' layout's full width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    ' get the structure’s size
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' allocate unmanaged memory to hold stru
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' copy the unmanaged memory to the structure
                    Dim result As QDBIStruct
                    ' Reads exactly SizeOf(Me) bytes, which is 386 for this layout, from the
                    ' padded ANSI copy.
                    result = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)

                    ' unmanaged memory must be freed.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' Same byte-to-character rule as HPStruct.ByteArrayToString. The Nothing case instead
            ''' returns spaces as wide as the QDBI layout, 386.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' create a new HP structure
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' send back a blank string
                        Return New String(CChar(Space(1)), size)
                    Else

                        ' Common use of StringBuilder is to append short string.
                        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
                        Dim ch As Byte

                        For Each ch In byteArray
                            sb.Append(Chr(ch))
                        Next

                        Return sb.ToString

                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as HPStruct.StringToByteArray, two bytes for each character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Shared scratch copies of each layout. FromString assigns the freshly decoded record here
        ''' and then reads its fields, so every D_METADATA value shares these and each call replaces
        ''' the last record decoded. The helpers also size their blank strings from these.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

#Region "Custom class methods"


        ''' <summary>
        ''' Decodes one record string into a new D_METADATA. The format name picks the layout and
        ''' the numeric helpers, and every field of that layout is copied out. The receiver's own
        ''' fields are not read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_METADATA

            Try
                Dim vInt As New D_METADATA

                ' The name is trimmed and upper-cased, so "qdbi " matches "QDBI". Any other name,
                ' including an empty one, falls to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared copy is both the receiver and the target here. FromString
                        ' returns a new struct built from str, which then replaces sQDBIInt.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With vInt
                            .Key = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Key))
                            .Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                            ' QDBI numeric fields go through HPUnsignedNumToVar with 0 as the
                            ' second argument, and the result is narrowed by CInt.
                            .Seq = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Seq), 0))
                            .Caption = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Caption))
                            .Length = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Length), 0))
                            .LegalValues = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LegalValues))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                            ' The QDBI audit date uses HPUnsignedNumToVBDate, whereas the HP
                            ' branch uses COMPToVBDate on a 4-character field.
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                            .Required = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Required))
                            .Numeric = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Numeric))
                            .Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))

                        End With
                    ' HP branch: numeric fields are 4 wide and go through COMPToVar and
                    ' COMPToVBDate, and Rfu50 is decoded as well.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With vInt
                            .Key = QSSHPNET.HPStrToVBStr(New String(sHPInt.Key))
                            .Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                            .Seq = CInt(QSSHPNET.COMPToVar(New String(sHPInt.Seq), 0))
                            .Caption = QSSHPNET.HPStrToVBStr(New String(sHPInt.Caption))
                            .Length = CInt(QSSHPNET.COMPToVar(New String(sHPInt.Length), 0))
                            .LegalValues = QSSHPNET.HPStrToVBStr(New String(sHPInt.LegalValues))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                            .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                            .AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                            .Required = QSSHPNET.HPStrToVBStr(New String(sHPInt.Required))
                            .Numeric = QSSHPNET.HPStrToVBStr(New String(sHPInt.Numeric))
                            .Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                            .Rfu50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu50))

                        End With
                End Select
                ' vInt was created with New D_METADATA, so any field the chosen branch does not
                ' set keeps its default value.
                FromString = vInt
            Catch ex As Exception
                ' Failures from the layout decoders arrive here already wrapped once, so the
                ' message can nest an earlier ApplicationException text.
                MsgBox("Error in Public FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                'throw a new exception
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Finally
            End Try

        End Function

#End Region


		''' <summary>
		''' obj is not read. The text comes from this value's own AsString for the given format
		''' name.
		''' </summary>
		Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString

			Return Me.AsString(DataFormatString)

		End Function

		''' <summary>
		''' Returns a newly decoded value boxed as the interface rather than changing this one. The
		''' format name rules are those of FromString.
		''' </summary>
		Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject

			Return FromString(str, DataFormatString)

		End Function

	End Structure


	Partial Public Structure D_METADATA_XREF
		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Tag and ExtraData stay Nothing on a default-initialized value and are only created by
		''' the Sub New(String) constructor.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Generic.Dictionary(Of String, Object)


		Public IsDirty As Boolean 'flag to let us know if we already tried to save it or if it is new
		Public Category As String
		Public MaskRef As String
		Public Key As String
		Public Desc As String
		Public AuditId As String
		Public AuditDate As Date
		Public AuditTime As Integer
		Public MiscFlag20 As String
		Public Rfu50 As String


		''' <summary>
		''' The dummy argument is never read. Calling this constructor is what gives Tag and
		''' ExtraData live objects, which a plain default value of this structure lacks.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object()
			ExtraData = New Generic.Dictionary(Of String, Object)()
		End Sub

        ''' <summary>
        ''' Shared instances used only to measure the marshalled size of each layout in GetSize.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Reports the marshalled byte width of the QDBI layout when the trimmed, upper-cased name
        ''' is "QDBI", and of the HP layout for any other name.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' As in FromString, the name is trimmed and upper-cased, so "qdbi" or "QDBI " reports
            ' the QDBI width.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf works from the layout's MarshalAs widths, not from any field
                    ' contents, so the shared instance needs no data in it.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA_XREF).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA_XREF).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try
            Else
                Try
                    ' Any name other than QDBI lands here, so a misspelled format name silently
                    ' reports the HP width.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA_XREF).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    'throw a new exception
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(SYSCTL).Name & " and structure>" & GetType(D_METADATA_XREF).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Finally
                End Try
            End If

        End Function

	End Structure


End Class
