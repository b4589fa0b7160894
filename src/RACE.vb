' Converts a RACE record between its public .NET fields and a fixed-width 66-character text image,
' in one of two layouts chosen by a format string: "QDBI" picks QDBIStruct and any other value
' picks HPStruct. AsString copies each public field into the shared layout instance through the
' QSSHPNET converters, and the nested AsString then marshals that instance and turns each byte
' into one character. FromString runs the reverse path through the same shared instance.
' ObjectToString and StringToObject expose this pair through IMasterfileRetriever. Each catch
' block shows a message box and rethrows an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Public Structure RACE

        'MasterFileRetriever
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " Structures"
        ''' <summary>
        ''' Six Char arrays of 4, 30, 8, 8, 8 and 8 elements, marshaled one byte per character in
        ''' declaration order, so they start at offsets 0, 4, 34, 42, 50 and 58 and total 66.
        ''' Reordering fields or changing a SizeConst shifts every later offset and changes GetSize.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RacRace() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RacName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditTime() As Char

            ''' <summary>
            ''' Marshals the struct into a freshly allocated unmanaged block of its own size and
            ''' copies the bytes into a managed array. The block is freed in Finally, so the memory
            ''' is released even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sizeOfStruct)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, sizeOfStruct)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte, so the 66-byte image becomes a 66-character string.
                    Return ByteArrayToString(bytes)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' PtrToStructure reads the full struct size from the buffer, so a shorter str is
            ''' padded with spaces to 66 ANSI characters. Its fields follow the field order above.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed through unpadded, since PadRight cannot be called on it. A
                    ' longer string is not shortened here, but PtrToStructure reads only the
                    ' struct's size, so any bytes past the 66th are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOfStruct)))
                    ' The result is a new value, and the instance this is called on supplies only
                    ' its size and type, so the caller has to keep the returned value, as the
                    ' public FromString does with the shared instance.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#Region " HP string to/from VB string logic"

            ''' <summary>
            ''' For a Nothing array it returns spaces as long as the HP layout, 66 characters.
            ''' Otherwise Chr maps each byte to one character, so the length equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try

                    'Get length of string
                    Dim sizeOfString As Integer = Marshal.SizeOf(sHPInt)

                    'Check for null array
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string that is taken as its first Char, so
                        ' this builds sizeOfString spaces.
                        Return New String(Space(1), sizeOfString)
                    End If

                    'Convert bytes to chars
                    Dim fmt As String = ""
                    For Each byteCode As Byte In byteArray
                        fmt &= Chr(byteCode).ToString
                    Next

                    'Return converted string
                    Return fmt

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so a 66-character string gives 132
            ''' bytes, unlike the one byte per character of the marshaled layout and
            ''' ByteArrayToString. A Nothing argument makes GetBytes throw into the catch.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure
        ''' <summary>
        ''' Same six fields and widths as HPStruct, so both layouts produce 66-character images with
        ''' identical offsets. Changing a width here affects only the QDBI image and the QDBI result
        ''' of GetSize.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RacRace() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RacName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RacAuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sizeOfStruct)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, sizeOfStruct)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads and reads back exactly as HPStruct.FromString does, so its rules on Nothing,
            ''' longer input and assigning the result apply here too.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOfStruct)))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#Region " Other functions"

            ''' <summary>
            ''' Same per-byte mapping as HPStruct's version, except that a Nothing array gives
            ''' spaces as long as the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try

                    'Get length of string
                    Dim sizeOfString As Integer = Marshal.SizeOf(sQDBIInt)

                    'Check for null array
                    If byteArray Is Nothing Then
                        Return New String(Space(1), sizeOfString)
                    End If

                    'Convert bytes to chars
                    Dim fmt As String
                    fmt = ""
                    For Each byteCode As Byte In byteArray
                        fmt &= Chr(byteCode).ToString
                    Next

                    'Return converted string
                    Return fmt

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure
#End Region

        'Tag, ExtraData and IsDirty
        Public Shadows Tag As Object
        ''' <summary>
        ''' Only the string constructor creates ExtraData and Tag; a RACE made any other way, such
        ''' as Dim x As RACE, has both set to Nothing.
        ''' </summary>
        Public Shadows ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this structure sets it, so it starts False and stays False on records
        ''' returned by FromString.
        ''' </summary>
        Public Shadows IsDirty As Boolean

        Public RacRace As String
        Public RacName As String
        Public RacNameAbbr As String
        Public RacAuditId As String
        Public RacAuditDate As Date
        Public RacAuditTime As Integer

        ''' <summary>
        ''' Shared by every RACE value. Each public AsString overwrites it field by field before
        ''' marshaling, and each FromString replaces it, so it holds whatever the latest call left,
        ''' and calls on different threads write the same instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Same sharing rule as sHPInt, for the QDBI layout; its marshaled size also sets the
        ''' length of the all-spaces string ByteArrayToString returns for Nothing.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read. A parameter is needed because a VB structure cannot
        ''' declare a parameterless Sub New, and FromString calls this with Nothing so returned
        ''' records come with Tag and ExtraData created.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the marshaled byte count of the chosen layout, which equals the length of the
        ''' string AsString returns and the length FromString pads its input to. Any format other
        ''' than QDBI, including Nothing or an empty string, takes the HP branch.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim ReturnValue As Integer = 0
            ' This test trims and uppercases the format first, as AsString and FromString do. Here,
            ' "qdbi" gets the QDBI size, which is the same 66 bytes as the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ReturnValue = Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ReturnValue = Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Format matching trims and ignores case, so " qdbi " selects QDBI while "HP", "" or any
        ''' other text selects HP. Each public field is converted into the matching array of the
        ''' shared instance, and that instance's AsString then produces the 66-character string.
        ''' </summary>
        Public Shadows Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ReturnValue As String
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing string becomes spaces of the field width. PadRight only
                            ' widens, so a longer value, such as a 35-character RacName, reaches
                            ' VBStrToHPStr at full length.
                            If Me.RacRace IsNot Nothing Then
                                .RacRace = QSSHPNET.VBStrToHPStr(Me.RacRace.PadRight(4), 4)
                            Else
                                .RacRace = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Me.RacName IsNot Nothing Then
                                .RacName = QSSHPNET.VBStrToHPStr(Me.RacName.PadRight(30), 30)
                            Else
                                .RacName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.RacNameAbbr IsNot Nothing Then
                                .RacNameAbbr = QSSHPNET.VBStrToHPStr(Me.RacNameAbbr.PadRight(8), 8)
                            Else
                                .RacNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.RacAuditId IsNot Nothing Then
                                .RacAuditId = QSSHPNET.VBStrToHPStr(Me.RacAuditId.PadRight(8), 8)
                            Else
                                .RacAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' RacAuditDate and RacAuditTime are value types and cannot be Nothing,
                            ' so they are converted without a check; an unset date goes in as the
                            ' default Date.
                            .RacAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.RacAuditDate)
                            .RacAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.RacAuditTime, 8, 0)
                        End With
                        ' If the nested AsString fails, it has already shown its own message box
                        ' and thrown, so this catch shows a second box and wraps that message
                        ' again.
                        ReturnValue = sQDBIInt.AsString
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The ApplicationException carries the original message and stack trace
                        ' only as text; the original exception is not attached as InnerException.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' Mirrors the QDBI branch field for field, writing into sHPInt
                            ' instead.
                            If Me.RacRace IsNot Nothing Then
                                .RacRace = QSSHPNET.VBStrToHPStr(Me.RacRace.PadRight(4), 4)
                            Else
                                .RacRace = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Me.RacName IsNot Nothing Then
                                .RacName = QSSHPNET.VBStrToHPStr(Me.RacName.PadRight(30), 30)
                            Else
                                .RacName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.RacNameAbbr IsNot Nothing Then
                                .RacNameAbbr = QSSHPNET.VBStrToHPStr(Me.RacNameAbbr.PadRight(8), 8)
                            Else
                                .RacNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.RacAuditId IsNot Nothing Then
                                .RacAuditId = QSSHPNET.VBStrToHPStr(Me.RacAuditId.PadRight(8), 8)
                            Else
                                .RacAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .RacAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.RacAuditDate)
                            .RacAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.RacAuditTime, 8, 0)
                        End With
                        ReturnValue = sHPInt.AsString
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Parses str into a new RACE without reading Me. The nested FromString is assigned back to
        ''' the shared instance because it returns a new value, and each array field is then
        ''' converted into its public field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As RACE
            Try
                ' Using the string constructor gives the returned record a Tag and an ExtraData,
                ' with IsDirty left False.
                Dim ReturnValue As New RACE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        With ReturnValue
                            .RacRace = QSSHPNET.HPStrToVBStr(sQDBIInt.RacRace)
                            .RacName = QSSHPNET.HPStrToVBStr(sQDBIInt.RacName)
                            .RacNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.RacNameAbbr)
                            .RacAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RacAuditId)
                            .RacAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RacAuditDate)
                            .RacAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RacAuditTime, 0)
                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With ReturnValue
                            .RacRace = QSSHPNET.HPStrToVBStr(sHPInt.RacRace)
                            .RacName = QSSHPNET.HPStrToVBStr(sHPInt.RacName)
                            .RacNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.RacNameAbbr)
                            .RacAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RacAuditId)
                            .RacAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.RacAuditDate)
                            .RacAuditTime = QSSHPNET.HPUnsignedNumToVar(sHPInt.RacAuditTime, 0)
                        End With
                End Select
                Return ReturnValue
            Catch ex As System.Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>RACE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'IMasterfileRetriever
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' obj is not read; the string always comes from Me, with the same format rules as
            ' AsString.
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returning the structure as the interface boxes it, so the caller receives a boxed
            ' copy of the newly parsed record and Me is unchanged.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
