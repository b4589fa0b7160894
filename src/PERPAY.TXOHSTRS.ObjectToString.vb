' Converts a fixed-width record made of Char-array fields between a structure and a flat string.
' TXOHSTRS meets IMasterfileRetriever by passing ObjectToString and StringToObject on to AsString
' and FromString overloads that take a format string. The nested HPStruct defines the layout. Its
' AsString marshals the fields into unmanaged memory, copies the bytes out and turns each byte
' into a Char. Its FromString pads the text, writes it out as ANSI bytes and marshals the
' structure back from them. Field order and sizeconst widths fix each field's offset in the
' string, so both directions depend on them staying the same.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure TXOHSTRS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Renders the current instance by calling AsString with the given format string, so the
        ''' result follows whatever that overload does with the format.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Builds a record from text by calling FromString with the text and the format string;
        ''' this method adds no checks of its own.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Describes the record as consecutive fixed-width Char arrays, one per field. There is no
        ''' explicit StructLayout, so a VB structure keeps declaration order, and each field's
        ''' offset in the flat string is the sum of the sizeconst widths before it. Inserting,
        ''' removing or resizing a field moves every later offset and breaks text produced with the
        ''' old layout.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets run EffDate 0-3, AuditDate 4-7, AuditId 8-11, Comment 12-41, ErRate 42-45,
            ''' then Ac_1 starts at 46. The widths add up to 238, which is the record length at one
            ''' byte per Char.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEffDate() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsAuditDate() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsAuditId() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend TxohstrsComment() As Char ' TEXT*30
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsErRate() As Char ' NUMERIC*4
            ''' <summary>
            ''' The twelve Ac fields are two characters each, so Ac_n starts at 46 + 2*(n-1); Ac_12
            ''' sits at 68-69.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_1() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_2() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_3() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_4() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_5() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_6() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_7() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_8() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_9() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_10() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_11() As Char ' NUMERIC*2
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TxohstrsAc_12() As Char ' NUMERIC*2
            ''' <summary>
            ''' The Ts fields are one character each at offsets 70 to 81.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_1() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_2() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_3() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_4() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_5() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_6() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_7() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_8() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_9() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_10() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_11() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsTs_12() As Char ' NUMERIC
            ''' <summary>
            ''' The Ic fields are one character each at offsets 82 to 93.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_1() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_2() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_3() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_4() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_5() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_6() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_7() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_8() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_9() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_10() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_11() As Char ' NUMERIC
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend TxohstrsIc_12() As Char ' NUMERIC
            ''' <summary>
            ''' EmpeRate_n starts at 94 + 4*(n-1); for example, EmpeRate_3 occupies 102-105.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_1() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_2() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_3() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_4() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_5() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_6() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_7() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_8() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_9() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_10() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_11() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmpeRate_12() As Char ' NUMERIC*4
            ''' <summary>
            ''' EmprRate_n starts at 142 + 4*(n-1), right after the last EmpeRate field ends at 141.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_1() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_2() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_3() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_4() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_5() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_6() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_7() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_8() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_9() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_10() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_11() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsEmprRate_12() As Char ' NUMERIC*4
            ''' <summary>
            ''' BuyRate_n starts at 190 + 4*(n-1), so BuyRate_12 ends the record at offsets 234-237.
            ''' </summary>
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_1() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_2() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_3() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_4() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_5() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_6() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_7() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_8() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_9() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_10() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_11() As Char ' NUMERIC*4
            <  _
            MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TxohstrsBuyRate_12() As Char ' NUMERIC*4

            ''' <summary>
            ''' Produces the flat string by marshalling this structure into unmanaged memory,
            ''' copying those bytes into a managed array and converting each byte into one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' Marshal.SizeOf gives the unmanaged size, which sets both the buffer size and
                    ' the byte array length.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    ' The unmanaged buffer exists only for the copy and is released in the inner
                    ' Finally.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each ByValArray field at its sequential offset,
                        ' filling exactly size bytes.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                        ' The Finally frees the buffer after Marshal.Copy has read all of it into
                        ' the managed array, and also when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The returned string has one character per byte, so its length equals size.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Every failure is shown to the user in a message box before being thrown, so
                    ' callers without a UI still get a blocking dialog.
                    MsgBox("Error in Internal AsString." & _
                            "  Class>PERPAY and structure>TXOHSTRS." & _
                            "  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception keeps the original message and stack trace only as text
                    ' inside its own message.
                    Throw New ApplicationException("Error in Internal AsString." & _
                                                    "  Class>PERPAY and structure>TXOHSTRS." & _
                                                    "  message>" & ex.Message.ToString & _
                                                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Rebuilds a record from its flat text form. A shorter str is padded with spaces to
            ''' the record width. Each character must map to a single ANSI byte, or the fields will
            ''' not line up.
            ''' </summary>
            Friend Function FromString( _
                    ByVal str As String _
                               ) As HPStruct
                ' The text is padded to the marshalled size so PtrToStructure has a full record to
                ' read. For example, a 10-character string gets 228 trailing spaces, and every
                ' field past offset 9 reads as spaces. Nothing is passed on unpadded.
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, which matches the one-byte-per-Char layout the structure expects.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads only size bytes, so characters beyond the record width
                    ' are ignored.
                    Dim strct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The unmanaged copy is freed once the structure has been built from it.
                    Marshal.FreeHGlobal(ptr)
                    Return strct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>PERPAY and structure>TXOHSTRS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    ' The failure is rethrown as an ApplicationException whose message carries the
                    ' original message and stack trace.
                    Throw New ApplicationException("Error in Internal FromString." & _
                                                   "  Class>PERPAY and structure>TXOHSTRS." & _
                                                   "  message>" & ex.Message.ToString & _
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns bytes into text one byte per character. It is the step that gives AsString its
            ''' output length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' arrayLength is the marshalled size of sHPInt and is used only when no bytes
                    ' are passed.
                    Dim arrayLength As Integer = Marshal.SizeOf(sHPInt)

                    ' A missing array yields a string of arrayLength spaces instead of an empty
                    ' string.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), arrayLength)
                    End If

                    Dim stb As New System.Text.StringBuilder
                    ' Chr maps bytes 0-127 to ASCII and bytes 128-255 through the current ANSI
                    ' code page, so byte 65 becomes "A" and the string stays as long as the array.
                    For Each b As Byte In byteArray
                        stb.Append(Chr(b))
                    Next
                    Return stb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & _
                            "  Class>PERPAY and structure>TXOHSTRS." & _
                            "  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' The wrapped exception carries the original message and stack trace as text,
                    ' after the message box has been shown.
                    Throw New ApplicationException("Error in ByteArrayToString." & _
                                                    "  Class>PERPAY and structure>TXOHSTRS." & _
                                                   "  message>" & ex.Message.ToString & _
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian without a byte order mark, giving two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' For "AB" the result is the four bytes 65, 0, 66, 0. A Nothing string makes
                    ' GetBytes throw, and the Catch below reports and wraps that error.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & _
                            "  Class>PERPAY and structure>TXOHSTRS." & _
                            "  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the other helpers, the error is shown in a message box first and then
                    ' rethrown as an ApplicationException that holds the original details as text.
                    Throw New ApplicationException("Error in StringToByteArray." & _
                                                   "  Class>PERPAY and structure>TXOHSTRS." & _
                                                   "  message>" & ex.Message.ToString & _
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

    End Structure ' TXOHSTRS


#End Region


End Class
