' Converts the M_INSUR_CARRIER record between a fixed-width text image and its fields, in one of
' two layouts: "QDBI", or the HP layout for any other format string. FromString parses the text
' into the shared sQDBIInt or sHPInt structure through that layout's nested FromString, then
' copies each field out through a QSSHPNET conversion helper. The nested HPStruct and QDBIStruct
' map the raw bytes by ANSI marshaling, 56 and 69 bytes wide. Their AsString methods go the other
' way, turning a filled layout back into one character per byte. ObjectToString and StringToObject
' expose these conversions through IMasterfileRetriever.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_INSUR_CARRIER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Create a VB Structure of type M_INSUR_CARRIER from string containing DB image.
        '''  Throws an exception if error
        ''' </summary>
        ''' <param name="str">string containing DB Image to convert from</param>
        ''' <returns>M_INSUR_CARRIER based on 'str'</returns>
        ''' <remarks></remarks>
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' The format string is trimmed and uppercased, so " qdbi" picks the QDBI layout and every
        ''' other value, empty included, picks the HP layout. The parsed layout is stored in the
        ''' shared scratch field first, and each field of RetVal is then read back from that field.
        ''' Any failure shows a message box and is rethrown as ApplicationException with the
        ''' original message and stack trace. This includes a conversion helper throwing.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_INSUR_CARRIER
            Try
                Dim RetVal As New M_INSUR_CARRIER
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The 3-character QDBI Dist goes through DeflateString with width 2, the
                        ' Dist width of the HP layout, and fill "0". In the HP branch Dist is only
                        ' passed through HPStrToVBStr.
                        RetVal.Dist = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.Dist, 2, "0")

                        RetVal.Code = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Code)

                        RetVal.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Name)

                        RetVal.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)

                        RetVal.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)

                        ' The QDBI layout reads AuditDate and AuditTime with the unsigned-number
                        ' helpers, while the HP branch below reads the same fields with the COMP
                        ' helpers. The string fields use HPStrToVBStr in both branches.
                        RetVal.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)

                        ' CType turns the helper's Object result into an Integer. A value that
                        ' cannot become an Integer throws, and the Catch below rewraps that error
                        ' as ApplicationException.
                        RetVal.AuditTime = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Integer)

                    Case Else
                        ' Case Else is also reached for empty or unrecognised format strings, and
                        ' it reads the 56-byte HP image. The 2-character HP Dist is converted with
                        ' HPStrToVBStr alone.
                        sHPInt = sHPInt.FromString(str)

                        RetVal.Dist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Dist)

                        RetVal.Code = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Code)

                        RetVal.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Name)

                        RetVal.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)

                        RetVal.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)

                        RetVal.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)

                        RetVal.AuditTime = CType(TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0), Integer)

                End Select

                ' Returns a copy of the filled structure. The shared scratch field keeps the last
                ' parsed layout until the next FromString call on any instance.
                Return (RetVal)
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try '' warn - not return a value
        End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        ''' <summary>
        ''' The obj argument is never read. The result is this instance's own image, produced by
        ''' AsString with the same format string.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function

        ''' <summary>
        ''' The parsed structure is boxed into the interface return type, so the caller receives a
        ''' copy. That copy is independent of this instance and of the shared scratch field.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return (FromString(str, DataFormatString))
        End Function


        ''' <summary>
        ''' Internal Structure for data retrieval when record layout is equal to:
        ''' HP3000LayoutMap (Figure out what the format is. The hp3000 'MPE' layout)
        ''' </summary>
        ''' <remarks></remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)>
        Private Structure HPStruct
            ''' <summary>
            ''' The widths 2, 4, 30, 8, 4, 4 and 4 add up to the 56 bytes Marshal.SizeOf reports.
            ''' With the Ansi charset each Char takes one byte, and Pack 2 adds no padding between
            ''' these byte arrays. Changing any SizeConst shifts every later field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char   'INS-CAR-K
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Code() As Char   'INS-CAR-CD
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char   'INS-CAR-NA
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char   'INSCARNM-AB
            ''' <summary>
            ''' The three audit fields are 4 bytes wide here but 8 bytes in QDBIStruct. This is why
            ''' an HP image cannot be read with the QDBI layout, or the reverse.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' The structure is marshaled into an unmanaged block the size of the layout
                    ' and copied out byte by byte. A successful call therefore returns exactly 56
                    ' characters, one per byte.
                    Dim sz As Integer = Marshal.SizeOf(GetType(HPStruct))
                    Dim arr(0 To Marshal.SizeOf(GetType(HPStruct)) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, sz)
                    Finally
                        ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte with Chr, so bytes 0 to 127 come back as
                    ' the same characters. Higher bytes follow the current ANSI code page.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' PtrToStructure always reads 56 bytes from the start of the buffer, whatever the
            ''' length of str, so a shorter str is first padded with spaces to a full record.
            ''' Characters the ANSI code page cannot encode may not come back unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(GetType(HPStruct))

                    'Pure Marshalling
                    Dim ptr1 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' Me.GetType is always HPStruct, and no field of Me is read, so the result
                    ' depends only on str. Characters past the 56th are never read.
                    Dim RetVal As HPStruct = CType(Marshal.PtrToStructure(ptr1, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr1)
                    Return RetVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try '' warn - not all code paths return a value
            End Function

            ''' <summary>
            ''' AsString always passes a 56-byte array here. For a Nothing array the method instead
            ''' returns a full record of spaces, with the length measured from the shared sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sz As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' CType of the one-space string to Char takes its only character, so New
                        ' String repeats a space sz times, here 56.
                        Return New String(CType(Space(1), Char), sz)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return (sb.ToString())
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function ' Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so a 56-character image
            ''' becomes 112 bytes. A Nothing str makes GetBytes throw, and the Catch rewraps that
            ''' error.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim eEncode As New UnicodeEncoding()
                    Return (eEncode.GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function ' Shared Function StringToByteArray(ByVal str As String) As Byte()

        End Structure ' HPStruct


        ''' <summary>
        ''' Internal Structure for data retrieval when record layout is equal to:
        ''' QDBILayoutMap (Figure out what the format is. The 'QDBI' layout)
        ''' </summary>
        ''' <remarks></remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=2)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' The widths 3, 4, 30, 8, 8, 8 and 8 add up to the 69-byte layout. Dist is one
            ''' character wider than in HPStruct, and the three audit fields are twice as wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend Dist() As Char   'M_INSUR_CARRIER.dist
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Code() As Char   'M_INSUR_CARRIER.Code
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char   'M_INSUR_CARRIER.name
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char   'M_INSUR_CARRIER.NameAbbr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' This follows the same steps as HPStruct.AsString, giving a 69-character
                    ' string with one character per byte.
                    Dim sz As Integer = Marshal.SizeOf(GetType(QDBIStruct))
                    Dim arr(0 To Marshal.SizeOf(GetType(QDBIStruct)) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, sz)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Reads 69 bytes whatever the length of str, so a shorter str is first padded with
            ''' spaces to a full QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(GetType(QDBIStruct))

                    'Pure Marshalling
                    Dim ptr1 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' Me.GetType is always QDBIStruct and none of Me's fields are used. Only the
                    ' first 69 ANSI bytes of the padded string are read.
                    Dim RetVal As QDBIStruct = CType(Marshal.PtrToStructure(ptr1, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr1)
                    Return RetVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try '' warn - not all code paths return a value
            End Function

            ''' <summary>
            ''' For a Nothing array this returns 69 spaces, with the length measured from the shared
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sz As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CType(Space(1), Char), sz)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return (sb.ToString())
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function ' Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 here as well, so a 69-character string becomes 138
            ''' bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim eEncode As New UnicodeEncoding()
                    Return (eEncode.GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function ' Shared Function StringToByteArray(ByVal str As String) As Byte()
        End Structure ' QDBIStruct
    End Structure ' M_INSUR_CARRIER

End Class
