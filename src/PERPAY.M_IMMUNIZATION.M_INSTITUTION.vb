' Converts immunization and institution masterfile records between .NET structures and fixed-width
' record strings in two layouts: QDBI, and MPE, which is used for any other format string.
' M_IMMUNIZATION.FromString marshals the string into a shared nested layout record. It then
' converts each field with the helper routines into a new structure. StringToObject and
' ObjectToString route the IMasterfileRetriever interface to FromString and AsString.
' M_INSTITUTION.AsString works the other way: it fills a shared layout record from its own fields
' and turns that record into a string with one character per byte, while GetSize reports the
' length of the chosen layout.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

#Region "Public Masterfile Structure Declaration"

#Region "Immunization"

    Partial Public Structure M_IMMUNIZATION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new M_IMMUNIZATION from a record string. Trimming and upper-casing the format
        ''' means " qdbi" also selects the QDBI layout. Any other value, including an empty one, is
        ''' read as MPE.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PERPAY.M_IMMUNIZATION
            Try
                Dim myReturn As New PERPAY.M_IMMUNIZATION()
                Select Case UCase(Trim(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored back into the shared sQDBIInt. The fields
                        ' below read it from there, and it keeps this record until the next call
                        ' that writes it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI Dist field is three characters wide and is passed through
                        ' DeflateString with 2. The MPE branch below reads its two-character Dist
                        ' directly.
                        myReturn.Dist = DeflateString(sQDBIInt.Dist, 2)
                        myReturn.Code = HPStrToVBStr(sQDBIInt.Code)
                        myReturn.Name = HPStrToVBStr(sQDBIInt.Name)
                        myReturn.NameAbbr = HPStrToVBStr(sQDBIInt.NameAbbr)
                        myReturn.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' QDBI holds the audit date and time as unsigned numeric text and is read
                        ' with the HPUnsignedNum converters. The MPE branch reads the same values
                        ' from COMP fields.
                        myReturn.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        myReturn.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime)

                    Case Else 'MPE
                        ' As in the QDBI branch, the parse result replaces the shared sHPInt
                        ' before its fields are copied out.
                        sHPInt = sHPInt.FromString(str)
                        myReturn.Dist = HPStrToVBStr(sHPInt.Dist)
                        myReturn.Code = HPStrToVBStr(sHPInt.Code)
                        myReturn.Name = HPStrToVBStr(sHPInt.Name)
                        myReturn.NameAbbr = HPStrToVBStr(sHPInt.NameAbbr)
                        myReturn.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        myReturn.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        myReturn.AuditTime = COMPToVar(sHPInt.AuditTime)
                End Select
                Return myReturn
            Catch ex As System.Exception
                ' The user sees a message box first, and then the failure is raised again as an
                ' ApplicationException. The original message and stack trace are folded into its
                ' text rather than kept as an inner exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function


        ''' <summary>
        ''' Serializes the current instance through AsString in the requested format.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed structure boxed as the interface type. Callers cast it back to
        ''' M_IMMUNIZATION to reach its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        'MPE Version
        Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshaled in declaration order as inline fixed-length character arrays,
            ''' one byte per character under the default ANSI char set. The record is therefore
            ''' 2+4+30+8+4+4+4 = 56 bytes, and changing any SizeConst or the field order moves every
            ''' later field in the string.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char          'NOT WITH CHECKDIGIT
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char 'COMP
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char 'COMP
            ''' <summary>
            ''' Marshals the record into unmanaged memory and copies those bytes out. Each byte then
            ''' becomes one character, so the result is exactly SizeOf characters long, 56 here.
            ''' </summary>
            Friend Function AsString() As String       ' Represents this instance as String.
                Try
                    'Copy the data from the Structure into a Byte Array.
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly myLen bytes, the whole marshaled record, into arr, which
                        ' was sized to the same length.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, myLen)
                    Finally
                        ' Runs in Finally so the unmanaged buffer is released even when marshaling
                        ' or copying throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    'Convert the Byte Array into a String
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record and leaves this instance unchanged. The caller has to assign
            ''' the result, which is why M_IMMUNIZATION.FromString writes it back into the shared
            ''' field.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied as ANSI with a terminating null, and PtrToStructure
                    ' reads SizeOf bytes from that copy. So a shorter str is first padded with
                    ' spaces to a full 56-character record. The unmanaged copy is freed right
                    ' after the structure is read out.
                    Dim ptrdummy As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' Only SizeOf bytes are read, so characters in str past the record length are
                    ' ignored. For example, a 60-character string keeps only its first 56.
                    Dim ret As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrdummy, Me.GetType()), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrdummy)
                    Return ret
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns each marshaled byte into one character through Chr. A Nothing array yields a
            ''' blank record as long as the shared record, made entirely of spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), myLen)
                    Else
                        Dim data As New System.Text.StringBuilder()
                        ' Converting every single byte into a char and append it to the string
                        For Each part As Byte In byteArray
                            ' One character is appended per byte, so the string length always
                            ' equals the byte count, which keeps field offsets lined up with the
                            ' layout.
                            data.Append(Chr(part))
                        Next
                        Return data.ToString()
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character in little-endian UTF-16. A
            ''' 56-character record therefore gives 112 bytes, and a Nothing string fails and is
            ''' rethrown as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        'QDBI Version
        Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout uses the same marshaling rules, but Dist is three characters and the
            ''' audit fields are eight each. That gives 3+4+30+8+8+8+8 = 69 bytes.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char          'NOT WITH CHECKDIGIT
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Works the same way as the MPE AsString, producing a 69-character string for this
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String       ' Represents this instance as String.
                Try
                    'Copy the data from the Structure into a Byte Array.
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, myLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    'Convert the Byte Array into a String
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads SizeOf bytes from the ANSI copy, so a shorter str is first
                    ' padded with spaces to a full 69-character record.
                    Dim ptrdummy As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' As in the MPE version, only the first 69 characters of str reach the record.
                    Dim ret As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrdummy, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrdummy)
                    Return ret
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' The fallback for a Nothing array is measured from sQDBIInt, so it gives 69 spaces
            ''' for this layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim myLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), myLen)
                    Else
                        Dim data As New System.Text.StringBuilder()
                        ' Converting every single byte into a char and append it to the string
                        For Each part As Byte In byteArray
                            data.Append(Chr(part))
                        Next
                        Return data.ToString()
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, just as in the MPE layout.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

#End Region

#Region "Institution"

    Partial Public Structure M_INSTITUTION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are only created by the New(dummy) constructor. A structure made with
        ''' New M_INSTITUTION() or left at its default has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' The trailing numbers give each field's width in the MPE record. AsString pads or blanks
        ''' fields to those widths, except that the QDBI layout uses 3 for Dist and 8 for AuditId.
        ''' </summary>
        Public Dist As String '2
        Public Code As Integer '4
        Public Name As String '30
        Public NameAbbr As String '8
        Public Kind As String '2
        Public AuditId As String '4
        Public AuditDate As Date '8
        Public AuditTime As Integer '8

        ''' <summary>
        ''' The argument is ignored. It exists only so there is a constructor that sets up Tag and
        ''' ExtraData, which a parameterless call cannot do for a structure.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString, the format is trimmed and upper-cased here, so "qdbi" or " QDBI" also
        ''' gets the QDBI size. SizeOf measures the layout of the shared record, not its field
        ''' values.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return SizeOf(sQDBIInt)    'Except Database
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                ' Any format other than QDBI falls here, including an empty or Nothing string,
                ' which VB compares as empty.
                Try
                    Return SizeOf(sHPInt)    'Practically MPE
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Writes each field of this instance into the shared record for the chosen layout, then
        ''' serializes that record. The shared record is overwritten on every call, so its earlier
        ''' contents do not matter.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Strings are padded with PadRight to the field width, and Nothing
                            ' becomes all spaces. For example, Dist "7" becomes "7" plus two
                            ' spaces for QDBI, but "7" plus one space on the MPE path.
                            If Dist IsNot Nothing Then .Dist = InflateString(Dist.PadRight(3), 3) Else .Dist = InflateString(Space(3), 3)
                            ' Code is an Integer, so unlike the string fields it needs no Nothing
                            ' check. Both layouts encode it with width 6.
                            .Code = VarToHPUnsignedNum(Code, 6)
                            If Name IsNot Nothing Then .Name = VBStrToHPStr(Name.PadRight(30), 30) Else .Name = VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = VBStrToHPStr(Space(8), 8)
                            If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = VBStrToHPStr(Space(2), 2)
                            ' The QDBI AuditId is padded to eight characters, while the MPE branch
                            ' pads it to four.
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                            ' AuditDate is a Date value and is never Nothing. An unset date is its
                            ' default value, and it is converted as such.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8)
                        End With
                        Return sQDBIInt.AsString()
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                Case Else 'Or "MPE"
                    Try
                        With sHPInt
                            ' Same padding rule as the QDBI branch but at MPE widths. For example,
                            ' Name "CLINIC" gains 24 trailing spaces to reach 30.
                            If Dist IsNot Nothing Then .Dist = VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = VBStrToHPStr(Space(2), 2)
                            .Code = VarToHPUnsignedNum(Code, 6)
                            If Name IsNot Nothing Then .Name = VBStrToHPStr(Name.PadRight(30), 30) Else .Name = VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = VBStrToHPStr(Space(8), 8)
                            If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = VBStrToHPStr(Space(2), 2)
                            If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                            ' On the MPE path, date and time go through the COMP converters
                            ' instead of the unsigned numeric text used for QDBI.
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8)
                        End With
                        Return sHPInt.AsString()
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Shared scratch records, one per layout, used by every M_INSTITUTION instance. AsString
        ''' fills them before serializing, and GetSize measures their layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

    End Structure

#End Region

#End Region

End Class
