' Converts an audit record between a fixed-layout structure and a fixed-width string with one
' character per byte. The interface methods pass the format string on to AsString and FromString.
' The nested HPStruct sets the record layout as sequential ANSI character arrays totalling 374
' bytes. To serialize, the structure is marshaled into unmanaged memory, copied to a byte array
' and turned into text; to parse, the string is padded to the record size, copied into unmanaged
' ANSI memory and marshaled back. On failure each helper shows a modal message box and then
' rethrows as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo
Imports LorroZo.TELTANORBaseImports
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.BaseClass

Partial Public Class PERPAY
#Region "COBOL Structures"
#Region "Audit MasterFile"
    Partial Public Structure M_AUDIT_LOG

        Implements IMasterfileRetriever
#Region "Public Procedures"
        ''' <summary>
        ''' Meets the interface's serialize call by returning the AsString result built for the
        ''' given format string.
        ''' </summary>
        Shadows Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Meets the interface's parse call by passing the text and format string to FromString and
        ''' returning its result through the interface type.
        ''' </summary>
        Shadows Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            StringToObject = Me.FromString(str, DataFormatString)
        End Function
#End Region
#Region "Hidden Structure"
        ''' <summary>
        ''' Sequential layout with the Ansi charset marshals each Char as one byte in declaration
        ''' order. Marshal.SizeOf therefore gives 2+1+9+2 + 30*4*3 = 374 bytes, and reordering or
        ''' resizing any field shifts every later column of the record.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential, Charset:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' The four leading fields occupy bytes 0-1, 2, 3-11 and 12-13 of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MlogDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MlogSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend MlogSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MlogAuditKeySeq As Char()
            ''' <summary>
            ''' First group of thirty four-byte slots, bytes 14-133; slot n starts at 14 + (n-1)*4,
            ''' so slot 30 starts at 130.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditDate_30 As Char()
            ''' <summary>
            ''' Second group of thirty four-byte slots, bytes 134-253; slot n starts at 134 +
            ''' (n-1)*4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditId_30 As Char()
            ''' <summary>
            ''' Third group, bytes 254-373, so slot 30 ends on the last byte of the 374-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MlogAuditTime_30 As Char()

            ''' <summary>
            ''' Serializes the fields to a string of exactly Marshal.SizeOf(Me) characters, one per
            ''' marshaled byte, by copying the structure through a temporary unmanaged buffer.
            ''' </summary>
            Friend Function AsString() As String
                Dim byteArr As Byte()
                Dim intptr As System.IntPtr
                Dim arrSize As Integer

                Try
                    arrSize = Marshal.SizeOf(Me)
                    ' An upper bound of size minus one gives exactly arrSize elements, for example
                    ' 374 bytes indexed 0-373.
                    ReDim byteArr(Marshal.SizeOf(Me) - 1)
                    intptr = Marshal.AllocHGlobal(arrSize)
                    Try
                        ' Writes each Char array as SizeConst ANSI bytes at its sequential offset
                        ' in the buffer.
                        Marshal.StructureToPtr(Me, intptr, True)
                        ' Copies all arrSize bytes, so every element of byteArr is filled from the
                        ' marshaled record.
                        Marshal.Copy(intptr, byteArr, 0, arrSize)
                    Finally
                        ' Freed in Finally, so the buffer is released even when the marshal or
                        ' copy step throws.
                        Marshal.FreeHGlobal(intptr)
                    End Try
                    ' Text conversion runs after the buffer is freed and works only on the managed
                    ' byte copy.
                    AsString = ByteArrayToString(byteArr)
                Catch ex As System.Exception
                    ' The modal box blocks until it is dismissed. The failure is then rethrown as
                    ' ApplicationException, with the original message and stack trace text
                    ' embedded in its message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Parses a string into a new HPStruct with the layout above. Me supplies only the size
            ''' and type, and its own fields are left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim [structure] As HPStruct
                Dim intptr As System.IntPtr
                Dim obj As Object
                Dim arrSize As Integer

                Try
                    arrSize = Marshal.SizeOf(Me)
                    ' Padding with spaces to arrSize ensures the buffer holds a full record. For
                    ' example, "ABC" gives MlogDiNo "AB", MlogSsn0 "C" and spaces in every later
                    ' field, and longer input is read only up to arrSize bytes. A Nothing string
                    ' is passed on unpadded, and StringToHGlobalAnsi then returns IntPtr.Zero.
                    intptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                    ' For IntPtr.Zero, PtrToStructure returns Nothing; otherwise it reads arrSize
                    ' bytes into a boxed HPStruct.
                    obj = Marshal.PtrToStructure(intptr, Me.GetType)
                    ' A Nothing result becomes a default HPStruct whose arrays are all Nothing, so
                    ' null input gives an empty structure instead of an error.
                    [structure] = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
                    ' FreeHGlobal accepts IntPtr.Zero, so the null-input path also reaches this
                    ' call without error.
                    Marshal.FreeHGlobal(intptr)
                    FromString = [structure]
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

#Region "Private Procedures"
            ''' <summary>
            ''' Turns marshaled bytes into a string with one character per byte. A Nothing array
            ''' instead yields a run of spaces as long as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim iByteArraySize As Integer

                Try
                    iByteArraySize = Marshal.SizeOf(PERPAY.M_AUDIT_LOG.sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), iByteArraySize)
                        Exit Function
                    Else
                        Dim ch As Byte
                        Dim buf As New StringBuilder
                        For Each ch In byteArray
                            ' Chr maps bytes 0-127 to the same ASCII character and higher bytes
                            ' through the current ANSI code page. Each byte becomes exactly one
                            ' character, so the output length equals the byte count.
                            buf.Append(Chr(ch))
                        Next ch
                        ByteArrayToString = buf.ToString()
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Encodes a string as UTF-16 little-endian with two bytes per character and no
            ''' byte-order mark, so "AB" becomes 41 00 42 00. A Nothing string makes GetBytes throw,
            ''' and that error is shown and rethrown like the other helpers.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function
#End Region
        End Structure 'HPStruct
#End Region
    End Structure
#End Region
#End Region
End Class
