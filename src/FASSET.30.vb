Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class FASSET

    Partial Public Structure ODOMETER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed record layout for the odometer file. Fields sit in declaration order with one byte
        ''' per Char under the default ANSI marshaling, so a record is 3+2+10+8+8+8 = 39 bytes.
        ''' </summary>
        Private Structure QDBIStruct

#Region "Variables"

            ''' <summary>
            ''' Each SizeConst fixes a field's width in the record. Changing one, or reordering
            ''' fields, shifts every later field and changes the record length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend FaomDiNo() As Char         '() 'CA  ' Equip Site number XX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FaomType() As Char         '() 'C    ' Odometer type X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FaomNextNo() As Char       '() 'BA   ' Next Number to use for Odo XXXXXXXXXX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend FaomAuditDate() As Char    '() 'DUA  ' Date when this rec was last modified XXXXXXX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend FaomAuditId() As Char      '() 'DA   ' User ID that last modified this rec XXXXXXXX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend FaomAuditTime() As Char    '() 'IA   ' Time when this rec was last modified XXXXXXXX

#End Region 'Variables

#Region "public Functions"
            ''' <summary>
            ''' Serializes the current field values in three steps. StructureToPtr lays them out in
            ''' a scratch block of unmanaged memory, Marshal.Copy pulls those bytes into a managed
            ''' array, and ByteArrayToString turns each byte into one character. The result is
            ''' therefore exactly Marshal.SizeOf(Me) characters long.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim totalSize As Integer = Marshal.SizeOf(Me)
                    ' The managed array has the same length as the unmanaged block, so
                    ' Marshal.Copy transfers the whole record.
                    Dim buffer = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim buffer_Renamed As IntPtr = Marshal.AllocHGlobal(totalSize)

                    Try
                        Marshal.StructureToPtr(Me, buffer_Renamed, True)

                        Marshal.Copy(buffer_Renamed, buffer, 0, totalSize)

                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(buffer_Renamed)
                    End Try

                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    ' The error is first shown in a message box, then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as InnerException, so callers
                    ' get only the text.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str rather than changing Me. Me only supplies
            ''' the type and record size, so callers must assign the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    ' A null str is passed through unpadded, so StringToHGlobalAnsi yields a zero
                    ' pointer instead of a buffer. For single-byte text, the ANSI conversion gives
                    ' one byte per character.
                    Dim buffer_Renamed As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim newObj As QDBIStruct

                    ' PtrToStructure reads SizeOf(Me) bytes from the buffer, so a shorter str is
                    ' first padded with spaces to one full record. Any characters past that width
                    ' are ignored.
                    Dim tempObj As Object = Marshal.PtrToStructure(buffer_Renamed, Me.GetType())
                    ' When PtrToStructure gives back Nothing, as for that zero pointer, the result
                    ' is a default structure whose character arrays are unset.
                    If tempObj Is Nothing Then
                        newObj = New QDBIStruct()
                    Else
                        newObj = DirectCast(tempObj, QDBIStruct)
                    End If

                    ' The block from StringToHGlobalAnsi is released only after PtrToStructure has
                    ' copied its bytes into the managed structure.
                    Marshal.FreeHGlobal(buffer_Renamed)

                    FromString = newObj


                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try

            End Function

#End Region 'public Functions

#Region "private Functions"
            ''' <summary>
            ''' Maps each byte through Chr to the character with that code, so the string length
            ''' equals the array length. Bytes 0 to 127 come back as the same ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' The record size comes from the shared sQDBIInt and is used only for the
                    ' Nothing case.
                    Dim SizeOfByQDBI = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank record of spaces at full record width
                        ' instead of an empty string.
                        Return New String(Chr(32), SizeOfByQDBI)
                    End If

                    Dim buffer As New StringBuilder()

                    For Each dat As Byte In byteArray

                        buffer.Append(Chr(dat))
                    Next dat

                    Return buffer.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so its output does not match the
            ''' one-byte-per-character records that AsString and FromString handle.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return (New UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

#End Region 'private Functions

        End Structure

    End Structure

    ''' <summary>
    ''' Site master-file record. The public fields hold .NET values, while the nested HPStruct and
    ''' QDBIStruct hold the fixed-width images for the two formats.
    ''' </summary>
    Public Structure SITE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The argument is ignored; the parameter only lets a structure constructor initialize Tag
        ''' and ExtraData. Both stay Nothing in a SITE made as a default value.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Variables"

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never written to either record format, and FromString
        ''' leaves IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' PadRight only lengthens, so a value longer than its field width reaches the conversion
        ''' helpers unchanged.
        ''' </summary>
        Public DiNo As String
        Public No As String
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' The three audit fields exist only in the QDBI layout; the HP path neither writes nor
        ''' reads them.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As Integer

        ''' <summary>
        ''' Every SITE value shares these buffers. Each AsString and FromString call overwrites the
        ''' matching one, and its contents remain from the last call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region 'Variables

#Region "public Functions"

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' As in AsString and FromString, the name is trimmed and upper-cased first, so "qdbi" or
            ' "QDBI " gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' QDBIStruct is 3+4+30+8+8+8+8 = 69 bytes at one byte per Char.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' Any other name, including an empty one, gives the HP width of 2+4+30+8 = 44
                    ' bytes.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Fills the shared layout buffer for the chosen format from this SITE's fields and returns
        ''' its character image. The result length equals GetSize for the same format name, because
        ''' the layout's AsString emits one character per marshaled byte.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim returnString As String

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try

                        'handle date types
                        With sQDBIInt
                            ' Text fields are right-padded with spaces before conversion, and a
                            ' Nothing field is replaced by spaces, so an unset SITE still reaches
                            ' the helpers with full-width input.
                            If DiNo IsNot Nothing Then
                                ' DiNo goes through InflateString with width 3 here, whereas the
                                ' HP path stores it as 2 characters.
                                .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                .DiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(3), 4)
                            Else
                                .No = VBStrToHPStr(Space(3), 4)
                            End If

                            If Name IsNot Nothing Then
                                ' For example, Name "Main" becomes "Main" followed by 26 spaces
                                ' before conversion into the 30-character field.
                                .Name = VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If

                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If

                            ' AuditDate, AuditTime and AuditId are converted by the numeric
                            ' helpers into the 8-character audit fields, which only this layout
                            ' has.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            .AuditId = VarToHPUnsignedNum(AuditId, 8, 0)

                        End With
                        ' Marshaling runs only after every field above is assigned, so the
                        ' returned image reflects this SITE.
                        returnString = sQDBIInt.AsString()

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI lands here, so an unexpected name produces the
                ' 44-byte HP record without any error.
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(4), 4)
                            Else
                                .No = VBStrToHPStr(Space(4), 4)
                            End If

                            If Name IsNot Nothing Then
                                .Name = VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If

                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If

                        End With
                        returnString = sHPInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' returnString is set in both branches, and any failure has already thrown, so this
            ' always returns a record image.
            AsString = returnString


        End Function

        ''' <summary>
        ''' Parses str into a new SITE. Apart from the shared layout buffers, Me is neither read nor
        ''' changed, so the caller must use the returned value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As SITE


            Try
                ' Built with the one-argument constructor so the returned record has Tag and
                ' ExtraData initialized.
                Dim r As New SITE(Nothing)

                'deserialize into a struct
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into the shared buffer before its
                        ' fields are read.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' DiNo is read from the 3-character QDBI field through DeflateString with
                        ' width 2.
                        r.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0")
                        r.No = HPStrToVBStr((New String(sQDBIInt.No)))
                        r.Name = HPStrToVBStr((New String(sQDBIInt.Name)))
                        r.NameAbbr = HPStrToVBStr((New String(sQDBIInt.NameAbbr)))

                        ' Audit values are parsed from their 8-character text fields back into a
                        ' Date and Integers.
                        r.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        r.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        r.AuditId = HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0)

                    ' The HP layout carries no audit fields, so AuditDate, AuditTime and AuditId
                    ' keep their default values in the result.
                    Case Else
                        sHPInt = sHPInt.FromString(str)

                        ' Example: str "ABC" is padded to 44 characters, giving DiNo "AB", No "C"
                        ' plus three spaces, and a blank Name and NameAbbr before HPStrToVBStr
                        ' converts them.
                        r.DiNo = HPStrToVBStr((New String(sHPInt.DiNo)))
                        r.No = HPStrToVBStr((New String(sHPInt.No)))
                        r.Name = HPStrToVBStr((New String(sHPInt.Name)))
                        r.NameAbbr = HPStrToVBStr((New String(sHPInt.NameAbbr)))

                End Select

                Return r

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' Serializes this instance; the obj argument is not read, so it must be called on the
        ''' record to be written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the SITE built by FromString, boxed as IMasterfileRetriever; this instance is
        ''' not filled in.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


#End Region 'public Functions

        ''' <summary>
        ''' Fixed 44-byte HP record image with four text fields in declaration order. Unlike
        ''' QDBIStruct, it has no audit fields and a 2-character DiNo.
        ''' </summary>
        Private Structure HPStruct


#Region "Variables"

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char

#End Region 'Variables

#Region "Friend Functions"

            ''' <summary>
            ''' Marshals Me into a scratch unmanaged block, copies the 44 bytes back and maps each
            ''' to one character for SITE.AsString.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim totalSize As Integer = Marshal.SizeOf(Me)
                    Dim buffer = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim buffer_Renamed As IntPtr = Marshal.AllocHGlobal(totalSize)

                    Try
                        Marshal.StructureToPtr(Me, buffer_Renamed, True)

                        Marshal.Copy(buffer_Renamed, buffer, 0, totalSize)

                    Finally
                        Marshal.FreeHGlobal(buffer_Renamed)
                    End Try

                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. Text shorter than 44 characters is padded
            ''' with spaces, and characters past the 44th are never read into the structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    Dim buffer_Renamed As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim newObj As HPStruct

                    Dim tempObj As Object = Marshal.PtrToStructure(buffer_Renamed, Me.GetType())
                    If tempObj Is Nothing Then
                        newObj = New HPStruct()
                    Else
                        newObj = DirectCast(tempObj, HPStruct)
                    End If

                    Marshal.FreeHGlobal(buffer_Renamed)

                    FromString = newObj


                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try

            End Function

#End Region 'Friend Functions

#Region "private Functions"

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' Sized from the shared sHPInt, so a Nothing array yields 44 spaces.
                    Dim SizeOfByQDBI = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Chr(32), SizeOfByQDBI)
                    End If

                    Dim buffer As New StringBuilder()

                    For Each dat As Byte In byteArray

                        buffer.Append(Chr(dat))
                    Next dat

                    Return buffer.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, so "AB" becomes four bytes, twice the width the
            ''' marshaled record uses for the same text.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return (New UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

#End Region 'private Functions
        End Structure

        ''' <summary>
        ''' Fixed 69-byte QDBI record image. DiNo is 3 characters here, and three 8-character audit
        ''' fields follow NameAbbr.
        ''' </summary>
        Private Structure QDBIStruct


#Region "Variables"

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            ''' <summary>
            ''' Audit values are held as 8-character text; the SITE methods convert them from and to
            ''' Date and Integer.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char 'Date The date this record was last modified. 0 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char 'Time of day this record was last changed. 0 8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char 'Char User id field linked to this table. 0 8

#End Region 'Variables

#Region "Friend Functions"

            ''' <summary>
            ''' Marshals Me into unmanaged memory and copies the 69 bytes back, one character each,
            ''' for SITE.AsString.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim totalSize As Integer = Marshal.SizeOf(Me)
                    Dim buffer = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim buffer_Renamed As IntPtr = Marshal.AllocHGlobal(totalSize)

                    Try
                        Marshal.StructureToPtr(Me, buffer_Renamed, True)

                        Marshal.Copy(buffer_Renamed, buffer, 0, totalSize)

                    Finally
                        Marshal.FreeHGlobal(buffer_Renamed)
                    End Try

                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses a 69-character record into a new QDBIStruct. The audit characters start at
            ''' zero-based offset 45, after the 3+4+30+8 characters of text fields.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    Dim buffer_Renamed As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim newObj As QDBIStruct

                    Dim tempObj As Object = Marshal.PtrToStructure(buffer_Renamed, Me.GetType())
                    If tempObj Is Nothing Then
                        newObj = New QDBIStruct()
                    Else
                        newObj = DirectCast(tempObj, QDBIStruct)
                    End If

                    Marshal.FreeHGlobal(buffer_Renamed)

                    FromString = newObj


                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)


                End Try

            End Function

#End Region 'Friend Functions
#Region "private Functions"

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' Sized from the shared sQDBIInt, so a Nothing array becomes 69 spaces.
                    Dim SizeOfByQDBI = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Chr(32), SizeOfByQDBI)
                    End If

                    Dim buffer As New StringBuilder()

                    For Each dat As Byte In byteArray

                        buffer.Append(Chr(dat))
                    Next dat

                    Return buffer.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return (New UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

#End Region 'private Functions
        End Structure

    End Structure

End Class

'*******************************************************************
'Data Dictionary


'FAOM                              Odometer
'=====================================


'Keys
'---------------------------------------------
'All Primary and Alternate Keys

' NO.  KEY NAME                    UNIQUE  NULLS  FIELDS IN KEY
' ---  ---------------             ------  -----  ---------------------
' 01   ODOMETER_KEY                 y       n     FaomDiNo, FaomType

'<Structure ODOMETER_REC>
'---------------------------------------------
'  NO.  NAME                       TYPE LEN     Std Min,Max   variants
'  ---  ---------------            ---- ---     ------------  --------
'  01   FaomDiNo                   CA  3            e1 - 1 to 999
'  02   FaomType                   C   2
'  03   FaomNextNo                 BA  10
'  04   FaomAuditDate             DUA  8
'  05   FaomAuditId                DA  8
'  06   FaomAuditTime              IA  8
'End Structure

'end of file
'**********************
