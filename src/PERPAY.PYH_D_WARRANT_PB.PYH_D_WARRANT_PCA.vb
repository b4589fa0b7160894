' Converts warrant records between a managed form and fixed-width character strings, in one of two
' layouts picked by a format name: "QDBI", or any other value for the narrower default layout. For
' PYH_D_WARRANT_PCA, AsString copies the private fields into a shared layout structure, which
' marshals itself to unmanaged memory and turns each byte into one character. FromString runs the
' reverse path: it copies the string into unmanaged memory as ANSI, reads it back as the layout
' structure and converts each field into a new record. The shared layout instances sHPInt and
' sQDBIInt are overwritten by every encode and decode, so they hold only the last record handled.
' PYH_D_WARRANT_PB carries matching helpers for its own layouts, and each method's Catch shows a
' message box before throwing an ApplicationException with the message and stack trace.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


    Partial Public Structure PYH_D_WARRANT_PB
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result is as long as the array.
            ''' A Nothing array instead yields a string of spaces as long as the marshalled size of
            ''' the shared sHPInt. Byte values above 127 map through the current thread's ANSI code
            ''' page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is converted to its single space character, which New String
                        ' repeats structSize times.
                        ByteArrayToString = New [String](Space(1), structSize)
                        Exit Function
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each b As Byte In byteArray

                        ' Appends one character per byte, so 1044 bytes give a 1044-character
                        ' string with no separators or terminator.
                        result.Append(Chr(b))
                    Next
                    Return result.ToString()
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The thrown
                    ' ApplicationException carries only the text, not the original exception as
                    ' its inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian bytes, two per character, so "AB" becomes
            ''' four bytes. This differs from the one byte per character that the layouts here
            ''' marshal to and from. A Nothing str makes GetBytes throw, which lands in the Catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed layout of 8, 2048, 8, 8 and 8 characters. Each character marshals as one byte, so
        ''' the string form is 2080 characters, laid out in field declaration order.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwpWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)> Friend DwpData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwpAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwpAuditTime() As Char

            ''' <summary>
            ''' Allocates SizeOf bytes of unmanaged memory, writes the structure into it, copies
            ''' those bytes into a managed array and frees the block. It then maps each byte to one
            ''' character through ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim hpSize As Integer = Marshal.SizeOf(Me)
                    Dim hpArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(hpSize)

                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, hpArray, 0, hpSize)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(p)
                    End Try

                    AsString = ByteArrayToString(hpArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure read from str and leaves Me unchanged, since Me only
            ''' supplies the size and the type. Characters past the structure size reach unmanaged
            ''' memory but are never read: for a 3000-character str, only the first 2080 fill the
            ''' fields.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As [QDBIStruct]
                Try

                    Dim hpSize As Integer = Marshal.SizeOf(Me)
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(hpSize)))
                    ' The fields are filled in declaration order from consecutive bytes, so the
                    ' first 8 characters become DwpWrNo and the next 2048 become DwpData.
                    Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(p, Me.GetType()), [QDBIStruct])
                    Marshal.FreeHGlobal(p)
                    FromString = ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' The Nothing fallback here is sized by the shared sQDBIInt, not by sHPInt.
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New [String](Space(1), structSize)
                        Exit Function
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each b As Byte In byteArray

                        result.Append(Chr(b))
                    Next
                    Return result.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Same UTF-16 conversion as the helper above, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

    Partial Public Structure PYH_D_WARRANT_PCA
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the String-argument constructor ran. FromString
        ''' always builds its result through that constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These private fields hold the record. The audit date and time stay a .NET Date and
        ''' Integer and are encoded or decoded only inside AsString and FromString.
        ''' </summary>
        Dim DwaWrNo As String
        Dim DwaData As String
        Dim DwaAuditId As String
        Dim DwaAuditDate As Date
        Dim DwaAuditTime As Integer

        ''' <summary>
        ''' Shared by every instance as scratch space for AsString and FromString. GetSize needs
        ''' only their type's marshalled size, so the default instances are enough for it.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing


        ''' <summary>
        ''' VB does not allow a parameterless constructor on a structure, so the argument only
        ''' selects this overload. Calling Me.New() first resets every field before Tag and ExtraData
        ''' are created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.New()
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This match is trimmed and upper-cased, like the match in AsString and FromString.
            ' "qdbi" or " QDBI" here returns the QDBI size, not the standard size of 1044.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' With the QDBI layout of 8, 2560, 8, 8 and 8 one-byte characters, this
                    ' returns 2592.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format name, including Nothing or an empty string, reaches this
                    ' branch.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' Pads each string field to its width in the chosen layout, converts the audit date and
        ''' time, stores everything in the shared layout instance and returns that instance's string
        ''' form. A Nothing string field is sent as all spaces, the same as an empty one.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Names are matched after trimming and upper-casing. Any name other than QDBI,
            ' including Nothing, falls to the default layout.
            Select Case Trim(UCase(DataFormatString))

                Case Is = "QDBI"
                    Try

                        With sQDBIInt
                            ' PadRight only lengthens, so a value longer than 8 is passed at full
                            ' length along with the width argument.
                            If DwaWrNo IsNot Nothing Then
                                .DwaWrNo = QSSHPNET.VBStrToHPStr(DwaWrNo.PadRight(8), 8)
                            Else
                                .DwaWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If DwaData IsNot Nothing Then
                                ' A 10-character DwaData becomes 2560 characters, with 2550
                                ' trailing spaces.
                                .DwaData = QSSHPNET.VBStrToHPStr(DwaData.PadRight(2560), 2560)
                            Else
                                .DwaData = QSSHPNET.VBStrToHPStr(Space(2560), 2560)
                            End If
                            If DwaAuditId IsNot Nothing Then
                                .DwaAuditId = QSSHPNET.VBStrToHPStr(DwaAuditId.PadRight(8), 8)
                            Else
                                .DwaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The QDBI layout uses unsigned-number converters for date and time.
                            ' FromString reads them back with the matching HPUnsignedNum
                            ' converters.
                            .DwaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DwaAuditDate)
                            .DwaAuditTime = QSSHPNET.VarToHPUnsignedNum(DwaAuditTime, 8, 0)


                        End With
                        ' The Catch below also receives the ApplicationException thrown by the
                        ' structure's own AsString, so a single failure shows two message boxes.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                Case Else
                    Try

                        With sHPInt
                            If DwaWrNo IsNot Nothing Then
                                .DwaWrNo = QSSHPNET.VBStrToHPStr(DwaWrNo.PadRight(8), 8)
                            Else
                                .DwaWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If DwaData IsNot Nothing Then
                                ' The default layout's data field is 1024 wide against 2560 in
                                ' QDBI, so a 10-character value gets 1014 trailing spaces.
                                .DwaData = QSSHPNET.VBStrToHPStr(DwaData.PadRight(1024), 1024)
                            Else
                                .DwaData = QSSHPNET.VBStrToHPStr(Space(1024), 1024)
                            End If
                            If DwaAuditId IsNot Nothing Then
                                ' The audit id is four characters wide here and eight in QDBI.
                                .DwaAuditId = QSSHPNET.VBStrToHPStr(DwaAuditId.PadRight(4), 4)
                            Else
                                .DwaAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The default layout stores date and time through the COMP converters,
                            ' which FromString reverses with COMPToVBDate and COMPToVar.
                            .DwaAuditDate = QSSHPNET.VBDateToCOMP(DwaAuditDate)
                            .DwaAuditTime = QSSHPNET.VarToCOMP(DwaAuditTime, 8, 0)


                        End With
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function


        ''' <summary>
        ''' Builds and returns a new record, leaving Me unchanged; Me's Tag and ExtraData are not
        ''' carried over. The format name is matched the same way as in AsString, so a string must
        ''' be read with the name it was written with.
        ''' </summary>
        Public Function [FromString](ByVal str As String, ByVal DataFormatString As String) As PYH_D_WARRANT_PCA
            Try


                ' The String-argument constructor gives the result fresh Tag and ExtraData, and
                ' its IsDirty stays False.
                Dim RetVal As New PYH_D_WARRANT_PCA("")

                Select Case Trim(UCase(DataFormatString))

                    Case Is = "QDBI"
                        ' Decoding replaces whatever the last encode or decode left in the shared
                        ' instance, and the fields below are read straight back out of it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' CStr turns each fixed-width char array into a string of the same length
                        ' before it is converted to the record's type.
                        RetVal.DwaWrNo = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.DwaWrNo))
                        RetVal.DwaData = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.DwaData))
                        RetVal.DwaAuditId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.DwaAuditId))
                        RetVal.DwaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DwaAuditDate))
                        RetVal.DwaAuditTime = QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.DwaAuditTime), 0)


                    Case Else
                        ' For the default layout the string is read as 1044 one-byte characters,
                        ' and longer input is cut off at that size.
                        sHPInt = sHPInt.FromString(str)

                        RetVal.DwaWrNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DwaWrNo))
                        RetVal.DwaData = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DwaData))
                        RetVal.DwaAuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DwaAuditId))
                        RetVal.DwaAuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.DwaAuditDate))
                        RetVal.DwaAuditTime = QSSHPNET.COMPToVar(CStr(sHPInt.DwaAuditTime), 0)

                End Select
                ' FromString is assigned only after every field has converted, so any conversion
                ' failure throws instead of returning a partly filled record.
                FromString = RetVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' Encodes this instance; obj plays no part in the result.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned record is a structure boxed as the interface, so callers cast it back to
        ''' PYH_D_WARRANT_PCA to use it as a record.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return [FromString](str, DataFormatString)
        End Function

        ''' <summary>
        ''' Default layout in declaration order: number at characters 0–7, data 8–1031, audit id
        ''' 1032–1035, date 1036–1039 and time 1040–1043.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwaWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> Friend DwaData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DwaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DwaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DwaAuditTime() As Char


            ''' <summary>
            ''' Produces one character per marshalled byte, the same path as the QDBI AsString but
            ''' over the narrower layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim hpSize As Integer = Marshal.SizeOf(Me)
                    Dim hpArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(hpSize)

                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, hpArray, 0, hpSize)
                        ' The block is freed after its bytes have been copied into the managed array,
                        ' and the Finally also frees it when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try

                    AsString = ByteArrayToString(hpArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged, since Me only gives the size and
            ''' the type for PtrToStructure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As [HPStruct]
                Try

                    Dim hpSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero,
                    ' and PtrToStructure then reads exactly SizeOf bytes. So a shorter str is first
                    ' padded with spaces to GetSize characters for the fields to be filled from it.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(hpSize)))
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(p, Me.GetType()), [HPStruct])
                    Marshal.FreeHGlobal(p)
                    FromString = ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Uses the same Chr mapping as the other helpers. A Nothing array yields spaces as
            ''' long as the default layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New [String](Space(1), structSize)
                        Exit Function
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each b As Byte In byteArray

                        result.Append(Chr(b))
                    Next
                    Return result.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Encodes to UTF-16, two bytes per character; Nothing makes GetBytes throw into the
            ''' Catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout in declaration order: number at characters 0–7, data 8–2567, audit id
            ''' 2568–2575, date 2576–2583 and time 2584–2591.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwaWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2560)> Friend DwaData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DwaAuditTime() As Char

            ''' <summary>
            ''' Marshals the structure to unmanaged memory and copies back SizeOf bytes, so a filled
            ''' QDBI record becomes 2592 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim hpSize As Integer = Marshal.SizeOf(Me)
                    Dim hpArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(hpSize)

                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, hpArray, 0, hpSize)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(p)
                    End Try

                    AsString = ByteArrayToString(hpArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

End Class
