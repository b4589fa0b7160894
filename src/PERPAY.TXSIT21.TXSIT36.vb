' Converts fixed-width text records to and from structures with a set width for each field, and
' declares a record type that holds the decoded values. Under TXSIT21, HPStruct and QDBIStruct lay
' out the same field sequence at two widths, 238 and 406 characters. To become a string, each
' layout is marshalled into unmanaged memory and its bytes are read back as one character per
' byte. FromString reverses this by marshalling an ANSI copy of the string back into the
' structure, and ByteArrayToString takes its fallback width from the shared instances sHPInt and
' sQDBIInt. TXSIT36 holds scalar fields plus four ten-slot arrays, which only its constructor
' allocates.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.TELTANORNetBase

Partial Public Class PERPAY

#Region "TXSIT21"

    Partial Public Structure TXSIT21
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structure Implementation"

        ''' <summary>
        ''' Narrow layout: field order and SizeConst widths fix every character offset, so
        ''' Txsit21Comment spans offsets 12 to 41 after three 4-character fields. Reordering or
        ''' resizing any field shifts every later field and misreads strings already stored in this
        ''' form.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' ByValArray with SizeConst places the characters inline in the record rather than
            ''' behind a pointer, which is what gives Marshal.SizeOf a fixed width for the layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)>
            Friend Txsit21Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)>
            Friend Txsit21SupRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21Exemption() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)>
            Friend Txsit21DeductRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21DeductMin() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21DeductMax() As Char
            ''' <summary>
            ''' The Over, NotOver, TaxBase and TaxPct fields come as four groups of ten, not
            ''' interleaved, so Over_1 starts at offset 58, NotOver_1 at 108, TaxBase_1 at 158 and
            ''' TaxPct_1 at 198, ending at 238.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=5)>
            Friend Txsit21NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxBase_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21TaxPct_10() As Char

            ''' <summary>
            ''' Produces the record's fixed-width text by marshalling it into a buffer of
            ''' Marshal.SizeOf bytes, 238 here, and turning each byte into one character, so a
            ''' successful call returns a 238-character string.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim int As Integer = Marshal.SizeOf(Me)
                    ' The buffer and the array take the same size, so Marshal.Copy fills arr
                    ' exactly, with no trailing bytes left unset.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(int)
                    ' The buffer is freed after Marshal.Copy has read it, or when marshalling throws;
                    ' arr then holds the only copy of the record bytes.
                    Try
                        ' Each char array is written inline at its offset in the unmanaged buffer,
                        ' giving the same byte sequence that FromString expects to read back.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, int)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Hands the copied bytes to ByteArrayToString, which maps them one for one to
                    ' characters.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' MsgBox is modal, so the calling thread waits for the user before the
                    ' exception is raised. The new ApplicationException carries the original
                    ' message and stack trace only as text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Rebuilds a record from a string laid out the way AsString produces it. The string is
            ''' expected to hold its fields in declaration order; a shorter one is first padded with
            ''' spaces to the layout width, 238 characters.
            ''' </summary>
            Friend Function FromString([str] As String) As HPStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding matters because StringToHGlobalAnsi allocates only the string's
                    ' length plus a terminator, while PtrToStructure reads size bytes; a
                    ' 10-character input would otherwise have most of its fields read past the
                    ' buffer. A longer string is not cut, and characters after offset 237 are
                    ' simply never read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If([str] Is Nothing, [str], [str].PadRight(size)))
                    ' PtrToStructure builds a new HPStruct with its own char arrays, so retval no
                    ' longer depends on ptr once it is freed on the next line.
                    Dim retval As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' Releases the ANSI copy after the structure has been read from it.
                    Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the output length equals the byte count. For a
            ''' Nothing array it returns spaces of the layout width instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' Marshal.SizeOf reads only the type's layout, so the empty shared sHPInt is
                    ' enough to give 238 without any field contents.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing input yields 238 spaces, the same width as a marshalled
                        ' record, so callers still get a string of full layout width.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New Text.StringBuilder()
                    Dim b As Byte
                    ' Chr gives the matching ASCII character for bytes below 128; bytes from 128
                    ' up are mapped through the current thread's code page.
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so a 238-character record becomes 476
            ''' bytes. That is not the one-byte-per-character form that ByteArrayToString reads
            ''' back.
            ''' </summary>
            Private Shared Function StringToByteArray([str] As String) As Byte()

                Try
                    Return Text.Encoding.Unicode.GetBytes([str])
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Wider layout of the same fields in the same order. Dates, audit id and amounts take
        ''' double width, rates four characters, Over and NotOver nine and TaxPct six, while the
        ''' comment stays at 30, for 406 in all. Over_1 starts at offset 86, NotOver_1 at 176,
        ''' TaxBase_1 at 266 and TaxPct_1 at 346.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)>
            Friend Txsit21Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21SupRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21Exemption() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)>
            Friend Txsit21DeductRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21DeductMin() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21DeductMax() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=9)>
            Friend Txsit21NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)>
            Friend Txsit21TaxBase_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=6)>
            Friend Txsit21TaxPct_10() As Char

            ''' <summary>
            ''' Same marshalling path as HPStruct.AsString, returning 406 characters when it
            ''' succeeds.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim int As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(int)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, int)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' The message names structure TXSIT21 for both layouts, so the text alone does
                    ' not show whether HPStruct or QDBIStruct failed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Expects QDBIStruct order; a shorter str is padded with spaces to 406 characters.
            ''' A 238-character HPStruct string does not fit this layout.
            ''' </summary>
            Friend Function FromString([str] As String) As QDBIStruct

                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A 238-character HPStruct string would get 168 spaces of padding here, and
                    ' its fields would land at the wrong offsets: its Comment begins at 12, inside
                    ' this layout's AuditDate field.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If([str] Is Nothing, [str], [str].PadRight(size)))
                    ' The result owns fresh char arrays, independent of the unmanaged copy freed
                    ' next.
                    Dim retval As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' The width for a Nothing input is 406, read from the layout of the shared
                    ' empty sQDBIInt.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New Text.StringBuilder()
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray([str] As String) As Byte()

                Try
                    ' UTF-16 output, so a 406-character record becomes 812 bytes, twice the width
                    ' that AsString produces.
                    Return Text.Encoding.Unicode.GetBytes([str])
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

    End Structure

#End Region
#Region "TXSIT36"

    Partial Public Structure TXSIT36
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the constructor. A TXSIT36 made with the default
        ''' structure initialiser leaves them, and all four arrays, as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Defaults to False, including after the constructor, which does not assign it.
        ''' </summary>
        Public IsDirty As Boolean

        Public Txsit36EffDate As Date

        Public Txsit36AuditDate As Date

        ''' <summary>
        ''' AuditId and Comment are ordinary strings with no fixed width, unlike the char arrays of
        ''' the TXSIT21 layouts, so any length fits here.
        ''' </summary>
        Public Txsit36AuditId As String

        Public Txsit36Comment As String

        Public Txsit36SupRate As Double

        Public Txsit36Whallow As Double

        Public Txsit36Adjustment As Double

        ''' <summary>
        ''' VBFixedArray(9) declares an upper bound of 9, ten elements indexed 0 to 9, but the
        ''' attribute does not allocate the array; the constructor's New Double(9) does.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)>
        Public Txsit36Over() As Double
        ' 9x

        <ArraySize(9), VBFixedArray(9)>
        Public Txsit36NotOver() As Double
        ' 9x

        <ArraySize(9), VBFixedArray(9)>
        Public Txsit36TaxBase() As Double
        ' 9x

        <ArraySize(9), VBFixedArray(9)>
        Public Txsit36TaxPct() As Object
        ' 9x

        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' ByteArrayToString uses these shared instances for their size; since Marshal.SizeOf
        ''' depends on the layout and not on field contents, their empty arrays do not matter.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
        ''' parameter whose value is ignored. Code that needs allocated arrays must call New TXSIT36
        ''' with some string.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' A fresh Object gives Tag a non-Nothing value to start from.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New Double(9) makes ten elements, indices 0 through 9, each starting at 0, matching
            ' the declared upper bound.
            Txsit36Over = New Double(9) {}
            Txsit36NotOver = New Double(9) {}
            Txsit36TaxBase = New Double(9) {}
            ' The ten TaxPct slots are allocated but hold Nothing until assigned.
            Txsit36TaxPct = New Object(9) {}
        End Sub

    End Structure

#End Region

End Class
