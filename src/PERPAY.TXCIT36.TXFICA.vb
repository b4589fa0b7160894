' Converts fixed-width text records for the TXCIT36 and TXFICA references to and from sequential,
' byte-packed structures by passing them through unmanaged memory with the interop marshaller. A
' record string enters through a FromString function, is copied as ANSI bytes into a global
' buffer, and is read back by PtrToStructure into a new structure value. AsString goes the other
' way: it marshals a structure into a buffer and turns each byte into one character.
' TXFICA.GetSize reports the marshalled byte length of a QDBI or HP layout and uses shared default
' instances only as size templates. Each Try block here shows a message box before rethrowing as
' ApplicationException, so callers must allow for a blocking dialog.
Partial Public Class PERPAY

    ''' <summary>
    ''' Implements routines to read and write PERPAY TXCIT36 references.
    ''' </summary>
    Partial Public Structure TXCIT36
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'FILE: CSPSUP
        'TXCIT36

        ''' <summary>
        ''' Holds the data using the HP String format.
        ''' </summary>
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Takes the HP String data and sets the structure values with it.
            ''' </summary>
            ''' <param name="str">The HP String data.</param>
            ''' <returns>The updated structure.</returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Returns a new HPStruct built from str. Me supplies only its type and marshalled
                ' size, so the instance it is called on is not changed and the caller must keep
                ' the returned value.
                Try
                    ' SizeOf gives the unmanaged byte length of HPStruct. The string is padded to
                    ' this width so that PtrToStructure never reads past the copied text.
                    Dim str_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str is passed through unpadded, so StringToHGlobalAnsi returns
                    ' IntPtr.Zero and allocates nothing. A string longer than the record is copied
                    ' whole, but only its first SizeOf bytes are read.
                    Dim pStr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(str_size)))
                    ' PtrToStructure returns Nothing when given IntPtr.Zero, which is how res
                    ' becomes Nothing here.
                    Dim res As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType)
                    ' A Nothing input therefore yields a default HPStruct instead of an exception.
                    Dim hp = If(res Is Nothing, New HPStruct, DirectCast(res, HPStruct))
                    ' The buffer is released only after PtrToStructure has copied its contents
                    ' into managed memory. FreeHGlobal does nothing for IntPtr.Zero, so the
                    ' Nothing case passes through without error.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    Return hp
                Catch ex As Exception
                    ' The dialog blocks until it is dismissed. The rethrown ApplicationException
                    ' carries the original message and stack trace as text, but not the original
                    ' exception object, so callers cannot catch by the original exception type.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Priate Fuction to support the above.
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                ' Maps each byte to one character through Chr, so n bytes give a string of length
                ' n. Bytes 0 to 127 become the matching ASCII characters, and 128 to 255 are
                ' decoded through the current ANSI code page.
                Try
                    ' The width of the blank fallback comes from the shared sHPInt template, so a
                    ' Nothing input still yields a full-width record.
                    Dim HPSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(TXCIT36.sHPInt)
                    If byteArray Is Nothing Then
                        ' CChar(Space(1)) is a single space, so a 50-byte layout would give a
                        ' string of 50 spaces.
                        Return New String(CChar(Space(1)), HPSize)
                    End If
                    Dim builder As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr receives every value from 0 to 255 because a Byte cannot exceed 255.
                        ' A zero byte from the marshaller becomes a Chr(0) character in the result
                        ' rather than ending the string.
                        builder.Append(Chr(b))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Private Function to support the above.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding built with no arguments is little-endian UTF-16, and
                    ' GetBytes writes no byte order mark. Each character therefore becomes two
                    ' bytes, so "AB" gives 65, 0, 66, 0. This is twice the width of the
                    ' one-byte-per-character ANSI layout used by FromString.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw, which ends in the dialog and the rethrow
                    ' below.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure ' HPStruct strucutre.


        ''' <summary>
        ''' Holds the data using QDBI structures.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Private Structure QDBIStruct

            '-------------------------------------------
            '-- Effective Date for modifications

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txcit36EffDate As Char()

            '-------------------------------------------
            '-- Audit Trail Date and UserId
            '-- Date the record was created or edited

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txcit36AuditDate As Char()

            '-- Name of the user who created the reference or last
            '-- modified it.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txcit36AuditId As Char()

            '-------------------------------------------
            '-- Comment
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Txcit36Comment As Char()
            '-------------------------------------------
            '-- Titles for Supplemental to Social Security Rate
            '-- Supplemental to Social Security Rate
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36SupRate As Char()
            '-- Work At Home Allowance On Supplemental to SS Rate
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txcit36Whallow As Char()
            '-- W4 Credit Codes.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_1 As Char()
            ''' <summary>
            ''' With pack set to 1 there are no gaps between fields. The six fields above take 66
            ''' bytes, so Txcit36W4Cc_1 covers bytes 66 to 67, Txcit36W4Cc_2 covers 68 to 69, and
            ''' Txcit36W4Cc_10 ends at byte 85.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_6 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_7 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_8 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_9 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_10 As Char()
            '-- W4 Names.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_1 As Char()
            ''' <summary>
            ''' The ten 20-byte names start at byte 86, so Txcit36W4Name_2 covers 106 to 125 and
            ''' Txcit36W4Name_10 ends at byte 285.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_6 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_7 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_8 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_9 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_10 As Char()

            '-- Tax percentages
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_1 As Char()
            ''' <summary>
            ''' The six-character tax percentages start at byte 286. Txcit36TaxPct_2 covers 292 to
            ''' 297 and Txcit36TaxPct_10 covers 340 to 345.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_6 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_7 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_8 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_9 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txcit36TaxPct_10 As Char()

            '-- Tax rules
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_1 As Char()
            ''' <summary>
            ''' The two-byte tax rules form the last block, starting at byte 346. Txcit36TaxRule_2
            ''' covers 348 to 349 and Txcit36TaxRule_10 ends at byte 365.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_6 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_7 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_8 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_9 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_10 As Char()

            ''' <summary>
            ''' Returns the QDBI Structure as a string
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                ' Builds the record text by marshalling Me into unmanaged memory and reading the
                ' block back as bytes. Because the structure is declared with CharSet Ansi, each
                ' Char is written as one byte.
                Try
                    Dim qdbiSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so the upper bound of SizeOf minus 1 gives
                    ' exactly qdbiSize elements for Copy to fill.
                    Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(qdbiSize)
                    Try
                        ' Each Char array is written inline at its field offset; for example,
                        ' Txcit36Comment fills bytes 24 to 53 of the block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStr, True)
                        ' All qdbiSize bytes are copied, and zero bytes are kept as they are.
                        System.Runtime.InteropServices.Marshal.Copy(pStr, bytes, 0, qdbiSize)
                        ' The buffer is freed after Copy has taken the bytes, or when marshalling
                        ' throws. Freeing it earlier would leave Copy reading released memory.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    End Try
                    ' The bytes become a string of the same width that FromString reads back, so
                    ' AsString followed by FromString round-trips ASCII text field by field.
                    Return QDBIStruct.ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Takes a string and adds it to the QDBI structure, overwriting whatever was there before.
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' As in the HP version, Me supplies only the type and size. The parsed record is
                ' the return value.
                Try
                    ' return Result that is the current instance of this structure after calling FromString.
                    Dim str_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a terminating
                    ' zero. PtrToStructure then reads SizeOf(Me) bytes, 366 for this layout, so
                    ' a shorter str is first padded with spaces to the full 366-character
                    ' record. Characters 0 to 7 fill Txcit36EffDate, 8 to 15 fill
                    ' Txcit36AuditDate, and so on in field order.
                    Dim pStr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(str_size)))
                    ' Fields are filled in declaration order from consecutive bytes, so characters
                    ' 346 and 347 of str become Txcit36TaxRule_1. A Nothing str gives IntPtr.Zero,
                    ' and PtrToStructure returns Nothing.
                    Dim res As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType)
                    ' That Nothing case becomes a default QDBIStruct whose Char array fields are
                    ' all Nothing, so code that reads a field must allow for a missing array.
                    Dim qdbi = If(res Is Nothing, New QDBIStruct, DirectCast(res, QDBIStruct))
                    ' The buffer is freed only after PtrToStructure has copied the bytes into new
                    ' managed arrays. With IntPtr.Zero, FreeHGlobal does nothing.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    Return qdbi
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Priate Fuctio to support the above.
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Uses the same byte-to-character mapping as the HP helper, but the blank fallback
                ' is as wide as the QDBI layout.
                Try
                    ' The width is taken from the shared sQDBIInt template, so it follows the
                    ' declared layout and not any field contents.
                    Dim qdbiSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(TXCIT36.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), qdbiSize)
                    End If
                    Dim builder As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' A byte of 32 becomes a space and 48 becomes "0", so space-padded and
                        ' digit fields come back unchanged.
                        builder.Append(Chr(b))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Private Function to support the above.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Produces two UTF-16 bytes per character, which differs from the single ANSI
                    ' byte per character that the marshalling routines use.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure ' QDBI structure.

    End Structure


    ''' <summary>
    ''' Implements routines to read and write PERPAY TXFICA references.
    ''' </summary>
    <Serializable()> Partial Public Structure TXFICA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The New(dummy) constructor sets Tag to a plain placeholder object. Otherwise Tag holds
        ''' whatever the caller assigns.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData stays Nothing unless the value is built with New(dummy). Indexing a
        ''' default-initialised value's ExtraData throws a NullReferenceException.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this dummy argument is what
        ''' lets callers get Tag and ExtraData allocated. The argument's value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' Starts as False in each new value, including one from New(dummy), because no constructor
        ''' here sets it.
        ''' </summary>
        Public IsDirty As Boolean

        '* Date the record is effective (YYYYMMDD) 

        '* Date the record was created or edited 

        '* UserId who created the reference or last modified it. 
        '* Comment 
        '* OASDI gross max(CR) 
        '* Medicare rate er 
        '* Medicare rate bo 
        '* Medicare gross max (CR) 
        '* 8 5Y Base 
        '* 8 5Y Base rate ee 
        '* 8 5Y Base rate er 
        ' 8 5Y Base rate bo 

        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Both shared templates are default values that are only passed to SizeOf. Their fields
        ''' are never filled, and their marshalled size depends only on the declared layout.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Returns the number of bytes that the structure uses.
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>    
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Normal Get Size.. Just returns the size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Reached when the argument, trimmed and upper-cased, equals QDBI, so " qdbi " and
                ' "Qdbi" both select the QDBI layout.
                Try
                    ' SizeOf measures the unmanaged layout of the template's type, so the result
                    ' is the same on every call.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Shows a dialog and then rethrows, so a sizing failure surfaces as an
                    ' ApplicationException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Any other argument selects the HP layout, including Nothing or an empty string,
                ' since VB compares Nothing as an empty string. The error text below labels this
                ' branch MPE.
                Try
                    ' Returns the marshalled byte length of the HP template, which is fixed by its
                    ' declared layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
