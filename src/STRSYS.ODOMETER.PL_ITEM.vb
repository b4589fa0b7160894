Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

    Partial Structure ODOMETER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width HP record layout: four character fields of 2, 2, 2 and 6 characters, stored
        ''' inline in that order, for 12 characters in all. Each character is marshalled as one ANSI
        ''' byte.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes the inline width of the array. StructureToPtr throws if an array's
            ''' length differs from its SizeConst, so callers pad or convert every field to exactly
            ''' this width first.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend NextNo() As Char

            ''' <summary>
            ''' Copies the structure into a block from AllocHGlobal and then into a managed byte
            ''' array, then maps each byte back to a character. For example, DiNo "01", YrNo "24",
            ''' Kind "AB" and NextNo "000123" come out as "0124AB000123".
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Both this and the array bound use Marshal.SizeOf on the same type, so the
                    ' array and the block are the same length and Copy fills the array exactly.
                    Dim iStructSize As Integer = Marshal.SizeOf(Of HPStruct)(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, iStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The user is shown the error before it is rethrown. The original exception
                    ' travels only as text in the message, not as InnerException, so callers see
                    ' an ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new HPStruct from a flat string. Me supplies only the size and
            ''' the type and is not changed, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(Me)

                    ' A shorter input is padded with spaces to the record length, 12 characters here,
                    ' because PtrToStructure reads the full structure width from this ANSI copy of
                    ' the string.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    ' PtrToStructure copies the unmanaged bytes into a new managed value. For a
                    ' Nothing input, StringToHGlobalAnsi yields IntPtr.Zero and PtrToStructure
                    ' returns Nothing, so the If falls back to a default HPStruct with Nothing
                    ' arrays. Only the first 12 characters of a longer input are read.
                    Dim temp As HPStruct = If(Marshal.PtrToStructure(ptr, Me.GetType()), New HPStruct())
                    ' The block can be freed at this point because the structure now holds its own
                    ' copy of the data.
                    Marshal.FreeHGlobal(ptr)

                    FromString = temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with VB Chr, which uses the ANSI code page, so
            ''' bytes below 128 map to the same ASCII characters. A Nothing array gives a string of
            ''' spaces as wide as the HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iStructSize)
                    End If

                    Dim oStringBuilder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        oStringBuilder.Append(Chr(b))
                    Next

                    ByteArrayToString = oStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so "AB" gives 4 bytes. That differs
            ''' from the one byte per character used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout: DiNo 3, YrNo 4, Kind 2 and NextNo 6 characters, 15 in all. It has
        ''' the same field order and handling as HPStruct, but DiNo and YrNo are wider.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend NextNo() As Char

            ''' <summary>
            ''' Works like HPStruct.AsString, giving a 15-character string in DiNo, YrNo, Kind,
            ''' NextNo order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)

                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, iStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged. A Nothing input gives a default
            ''' structure, and characters after the 15th are ignored.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(Me)

                    ' A shorter input is padded with spaces to the record length, 15 characters here,
                    ' because PtrToStructure reads the full structure width from this ANSI copy of
                    ' the string.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
                    ' PtrToStructure returns Nothing for the zero pointer made from a Nothing
                    ' string, and the If turns that into an empty QDBIStruct.
                    Dim temp As QDBIStruct = If(Marshal.PtrToStructure(ptr, Me.GetType()), New QDBIStruct())
                    Marshal.FreeHGlobal(ptr)

                    FromString = temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to characters one for one through Chr. A Nothing array gives spaces as
            ''' wide as the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iStructSize)
                    End If

                    Dim oStringBuilder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        oStringBuilder.Append(Chr(b))
                    Next

                    ByteArrayToString = oStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As System.Text.Encoding = New UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Serializes the four ODOMETER fields into a fixed-width record. "QDBI", in any case and
        ''' with surrounding spaces, picks the 15-character layout. Any other value, empty included,
        ''' falls to the 12-character HP layout.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            Dim RetVal As String

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Every field is padded to its layout width before conversion, and
                            ' Nothing becomes spaces of that width, so the array handed to the
                            ' marshaller matches its SizeConst. For example, DiNo "7" is passed to
                            ' InflateString as "7  " with width 3 and fill "0".
                            If DiNo IsNot Nothing Then
                                .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                ' The year is widened to 4 characters and goes through
                                ' VBStrToQDBIYear with a "XXXX" pattern instead of the plain HP
                                ' string conversion.
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2), Char())
                            Else
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If NextNo IsNot Nothing Then
                                .NextNo = CType(QSSHPNET.VBStrToHPStr(NextNo.PadRight(6), 6), Char())
                            Else
                                .NextNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' The converted fields are staged in sQDBIInt and then flattened to a
                            ' string, so sQDBIInt keeps the values from the latest QDBI
                            ' serialization.
                            RetVal = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' HP layout: DiNo and YrNo stay 2 characters wide. Every field goes through
                ' VBStrToHPStr, with no zero inflation and no year conversion.
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                            Else
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2), Char())
                            Else
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If NextNo IsNot Nothing Then
                                .NextNo = CType(QSSHPNET.VBStrToHPStr(NextNo.PadRight(6), 6), Char())
                            Else
                                .NextNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            RetVal = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>ODOMETER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select

            ' RetVal is set in both branches, and every failure is rethrown, so this line is
            ' reached only with a value.
            Return RetVal
        End Function

        ''' <summary>
        ''' Parses a fixed-width record into a new ODOMETER, using the same format selection as
        ''' AsString. The QDBI branch reverses that serialization: DiNo goes back to 2 characters
        ''' through DeflateString with "0", and the year is converted back with a "XX" pattern.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As ODOMETER
            Try
                Dim RetVal As New ODOMETER(Nothing)
                Select Case UCase(Trim(DataFormatString))
                    Case "QDBI"
                        ' The string is first marshalled into the staging structure, which
                        ' replaces sQDBIInt, and the fields are then read back from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' CType on a Char array builds a string from all its characters, so a
                            ' field of a default structure with a Nothing array gives Nothing
                            ' here.
                            RetVal.DiNo = QSSHPNET.DeflateString(CType(.DiNo, String), 2, "0", True)
                            RetVal.YrNo = QSSHPNET.QDBIYearToVBStr(CType(.YrNo, String), "XX")
                            RetVal.Kind = QSSHPNET.HPStrToVBStr(CType(.Kind, String))
                            RetVal.NextNo = QSSHPNET.HPStrToVBStr(CType(.NextNo, String))
                        End With
                    Case Else
                        ' HP records are read the same way, but every field goes through
                        ' HPStrToVBStr only.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            RetVal.DiNo = QSSHPNET.HPStrToVBStr(CType(.DiNo, String))
                            RetVal.YrNo = QSSHPNET.HPStrToVBStr(CType(.YrNo, String))
                            RetVal.Kind = QSSHPNET.HPStrToVBStr(CType(.Kind, String))
                            RetVal.NextNo = QSSHPNET.HPStrToVBStr(CType(.NextNo, String))
                        End With
                End Select
                ' The returned value is a fresh ODOMETER, and the instance the method is called on
                ' is not changed.
                FromString = RetVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance with the given format; obj is not read.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str into a new ODOMETER and returns it boxed as the interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Structure PL_ITEM
        Implements IMasterfileRetriever

#Region "Properties"

        ''' <summary>
        ''' Tag and ExtraData are created only by New(dummy). A PL_ITEM made with Nothing or a
        ''' default constructor leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this code sets or reads IsDirty.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public No As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkYrNo As String
        Public SkPlNo As String
        Public SkNo As String
        Public IsDiNo As String
        Public IsWhNo As String
        Public IsYrNo As String
        Public IsPlNo As String
        Public IsIsNo As String
        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String
        Public IsNo As String
        Public Zero As String
        Public RefDiNo1 As String
        Public RefWhNo1 As String
        Public RefYrNo1 As String
        Public IsNo1 As String
        Public LineNo As String
        Public Dist As String
        Public Whouse As String
        Public Year As String
        Public Qty As Double
        Public FillAmt As Double
        Public CancAmt As Double
        Public BissAmt As Double
        Public SiteNo As Integer
        Public Acctclass As String
        Public Cost As Double
        Public DateFilled As DateTime
        Public TimeFilled As Integer
        Public OprIdFill As String
        Public DateAdded As DateTime
        Public OprIdAdd As String
        Public TimeStamp As Integer
        Public DatePrnPl As DateTime
        Public DatePrnDs As DateTime
        Public DsMsg As String
        Public RfuData As String

#End Region

        ''' <summary>
        ''' The shared staging structures are used here only for their layout size, which depends on
        ''' the type and not on the contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this constructor takes a String
        ''' that it never reads, just to give callers a way to get Tag and ExtraData created.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New System.Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the byte width of the chosen record layout: 15 for "QDBI" and 12 for any other
        ''' format, matching the lengths produced by ODOMETER's AsString.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The comparison applies Trim and UCase, as ODOMETER's format selection does, so "qdbi"
            ' or " QDBI" returns the QDBI layout's size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf(Of T) reads only the marshalling layout of the type, so the result
                    ' does not depend on the value sQDBIInt holds.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>PL_ITEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>PL_ITEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Non-QDBI formats, including empty or unknown ones, report the HP layout
                    ' size, as ODOMETER's Case Else does.
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    ' Like the other handlers, it shows the error and then rethrows it as an
                    ' ApplicationException with the message and stack trace in its text.
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>PL_ITEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>PL_ITEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
