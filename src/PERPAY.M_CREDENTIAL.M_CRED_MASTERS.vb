' Converts a credential master record between the public M_CRED_MASTERS fields and a fixed-width
' text record in one of two layouts, QDBI or HP. The layout is chosen by a format string that is
' trimmed and upper-cased. AsString pads each field and converts it into a shared private record,
' marshals that record into unmanaged memory and reads the bytes back as one character per byte.
' FromString reverses the path: it marshals the text into a record and converts each fixed-width
' field back to a VB string, date or integer. GetSize reports the marshaled size of the chosen
' layout, and the IMasterfileRetriever members forward to AsString and FromString.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNET.Shared
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_CREDENTIAL
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
#Region "Private support functions"
            ''' <summary>
            ''' Turns marshaled bytes into a string of the same length, one character per byte via
            ''' Chr, so a byte of value 65 becomes "A". A Nothing array yields a string of spaces as
            ''' long as the marshaled size of sQDBIInt. Errors are shown and rethrown as an
            ''' ApplicationException that keeps only the text of the original exception, not the
            ''' exception itself.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim iStructsize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is the single space character, repeated
                        ' iStructsize times.
                        Return New String(CType(Space(1), Char), iStructsize)
                    Else
                        Dim sb As StringBuilder = New StringBuilder()
                        For Each byt As Byte In byteArray
                            sb.Append(Chr(byt))
                        Next byt

                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    ' MsgBox is modal, so the ApplicationException is thrown only after the user
                    ' dismisses the box; every Catch in this file follows this same
                    ' show-then-throw pattern.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives two bytes per character in little-endian
            ''' UTF-16, so "AB" becomes four bytes; this is not the reverse of ByteArrayToString's
            ''' one-byte-per-character mapping. A Nothing str makes GetBytes throw, which ends in
            ''' the message box and ApplicationException below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
#End Region
        End Structure
    End Structure

    Partial Public Structure M_CRED_MASTERS
        Implements IMasterfileRetriever

        'user-defined keys, if any.
        'must assure that ToString includes them, and
        '  FromString populates them
        'use of the .Tag property is facultative
        Public Tag As Object

        ''' <summary>
        ''' Only the String constructor creates ExtraData and Tag; a value made with the default
        ''' structure constructor has both as Nothing. Neither AsString nor FromString reads them,
        ''' so their contents do not travel through a text record.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        'keys
        'non-key data fields
        Public IsDirty As Boolean

        ''' <summary>
        ''' Each descriptive comment in this block sits below the field it describes, as in
        ''' HPStruct; for example the note about the 8-character padded code belongs to CrmCode,
        ''' which AsString pads to 8. CrmType is written as 2 characters in both layouts.
        ''' </summary>
        Public CrmType As String

        ' a valid type code of CR-TYPE-TABLE
        Public CrmCode As String

        ' the padded to 8 credential code,  e.g "VISA    " or "MASTERC "
        Public CrmName As String

        ' e.g.  "VISA CARD"                           parameter
        Public CrmNameAbbr As String

        ' e.g.  "VISA"                                parameter
        Public CrmAutoLoadFlag As String

        ' "N" do not auto-load, "Y" always auto-load
        Public CrmLockNameFlag As String

        ' name cannot be changed in Credential if "Y"
        Public CrmRfuFlag As String

        ''' <summary>
        ''' QDBI pads this to 8 characters while HP pads it to 4, and the HP record has only a
        ''' 4-character slot for it.
        ''' </summary>
        Public CrmAuditId As String

        ''' <summary>
        ''' Written through VBDateToHPUnsignedNum for QDBI or VBDateToCOMP into a 4-character slot
        ''' for HP, and read back with HPUnsignedNumToVBDate or COMPToVBDate.
        ''' </summary>
        Public CrmAuditDate As Date

        ''' <summary>
        ''' Written through VarToHPUnsignedNum for QDBI or VarToCOMP into a 4-character slot for HP,
        ''' with the same arguments in both, and read back with HPUnsignedNumToVar or COMPToVar.
        ''' </summary>
        Public CrmAuditTime As Integer


        '.Net structures don't support initializers, so let's at least
        'support marking when a field has changed and initialization of
        'user-defined objects to stored in .Tag
        Public Sub New(ByVal dummy As String)

            ' The dummy argument is ignored; calling New M_CRED_MASTERS(Nothing), as FromString
            ' does, is what allocates Tag and ExtraData.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

        End Sub

#Region "Generic Framework"

        ''' <summary>
        ''' Scratch records for the two layouts, shared by every M_CRED_MASTERS value rather than
        ''' held per value: each AsString and FromString call overwrites the one for its layout, and
        ''' nothing here locks around them, so calls on several threads at once use the same record.
        ''' Starting as Nothing leaves the arrays empty but does not change Marshal.SizeOf, since
        ''' array sizes come from SizeConst.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' DataFormatString is trimmed and upper-cased before it is compared to "QDBI", as AsString
        ''' and FromString do. So "qdbi" or " QDBI" is converted as QDBI and also sized here as
        ''' QDBI. Any other value selects HP.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Function should be independant of any instance and for that reason I created as Shared.
            'This way I can always call the function without worrying wether or not the structure was
            'already instansiated.

            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                Try
                    ' For HP the ten fields add up to 2+8+30+8+2+2+2+4+4+4 = 66 bytes, each Char
                    ' marshaled as one byte. A Nothing or empty format string also lands here.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Fills the shared record for the chosen layout field by field and returns its text form.
        ''' String fields are right-padded to their width, and a Nothing field becomes that many
        ''' spaces; e.g. CrmCode "VISA" becomes "VISA    " and a Nothing CrmType becomes two spaces.
        ''' PadRight never shortens, so a value longer than its width reaches VBStrToHPStr
        ''' unchanged.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.CrmType IsNot Nothing Then
                            .CrmType = (VBStrToHPStr(Me.CrmType.PadRight(2), 2))
                        Else
                            .CrmType = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmCode IsNot Nothing Then
                            .CrmCode = (VBStrToHPStr(Me.CrmCode.PadRight(8), 8))
                        Else
                            .CrmCode = (VBStrToHPStr(Space(8), 8))
                        End If
                        If Me.CrmName IsNot Nothing Then
                            .CrmName = (VBStrToHPStr(Me.CrmName.PadRight(30), 30))
                        Else
                            .CrmName = (VBStrToHPStr(Space(30), 30))
                        End If
                        If Me.CrmNameAbbr IsNot Nothing Then
                            .CrmNameAbbr = (VBStrToHPStr(Me.CrmNameAbbr.PadRight(8), 8))
                        Else
                            .CrmNameAbbr = (VBStrToHPStr(Space(8), 8))
                        End If
                        If Me.CrmAutoLoadFlag IsNot Nothing Then
                            .CrmAutoLoadFlag = (VBStrToHPStr(Me.CrmAutoLoadFlag.PadRight(2), 2))
                        Else
                            .CrmAutoLoadFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmLockNameFlag IsNot Nothing Then
                            .CrmLockNameFlag = (VBStrToHPStr(Me.CrmLockNameFlag.PadRight(2), 2))
                        Else
                            .CrmLockNameFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmRfuFlag IsNot Nothing Then
                            .CrmRfuFlag = (VBStrToHPStr(Me.CrmRfuFlag.PadRight(2), 2))
                        Else
                            .CrmRfuFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmAuditId IsNot Nothing Then
                            .CrmAuditId = (VBStrToHPStr(Me.CrmAuditId.PadRight(8), 8))
                        Else
                            .CrmAuditId = (VBStrToHPStr(Space(8), 8))
                        End If
                        ' CrmAuditDate and CrmAuditTime are value types, so they need no Nothing
                        ' branch; the text their converters return is cast to a Char array for the
                        ' record.
                        .CrmAuditDate = CType(VBDateToHPUnsignedNum(Me.CrmAuditDate), Char())
                        .CrmAuditTime = CType(VarToHPUnsignedNum(Me.CrmAuditTime, 8, 0), Char())
                    End With
                    ' The text comes from QDBIStruct.AsString on the shared record, which keeps
                    ' these values after the call returns.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                ' Follows the same steps with the HP widths; only CrmAuditId (4 instead of 8) and
                ' the COMP converters for date and time differ from the QDBI branch.
                Try
                    With sHPInt
                        If Me.CrmType IsNot Nothing Then
                            .CrmType = (VBStrToHPStr(Me.CrmType.PadRight(2), 2))
                        Else
                            .CrmType = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmCode IsNot Nothing Then
                            .CrmCode = (VBStrToHPStr(Me.CrmCode.PadRight(8), 8))
                        Else
                            .CrmCode = (VBStrToHPStr(Space(8), 8))
                        End If
                        If Me.CrmName IsNot Nothing Then
                            .CrmName = (VBStrToHPStr(Me.CrmName.PadRight(30), 30))
                        Else
                            .CrmName = (VBStrToHPStr(Space(30), 30))
                        End If
                        If Me.CrmNameAbbr IsNot Nothing Then
                            .CrmNameAbbr = (VBStrToHPStr(Me.CrmNameAbbr.PadRight(8), 8))
                        Else
                            .CrmNameAbbr = (VBStrToHPStr(Space(8), 8))
                        End If
                        If Me.CrmAutoLoadFlag IsNot Nothing Then
                            .CrmAutoLoadFlag = (VBStrToHPStr(Me.CrmAutoLoadFlag.PadRight(2), 2))
                        Else
                            .CrmAutoLoadFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmLockNameFlag IsNot Nothing Then
                            .CrmLockNameFlag = (VBStrToHPStr(Me.CrmLockNameFlag.PadRight(2), 2))
                        Else
                            .CrmLockNameFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmRfuFlag IsNot Nothing Then
                            .CrmRfuFlag = (VBStrToHPStr(Me.CrmRfuFlag.PadRight(2), 2))
                        Else
                            .CrmRfuFlag = (VBStrToHPStr(Space(2), 2))
                        End If
                        If Me.CrmAuditId IsNot Nothing Then
                            .CrmAuditId = (VBStrToHPStr(Me.CrmAuditId.PadRight(4), 4))
                        Else
                            .CrmAuditId = (VBStrToHPStr(Space(4), 4))
                        End If
                        .CrmAuditDate = CType(VBDateToCOMP(Me.CrmAuditDate), Char())
                        .CrmAuditTime = CType(VarToCOMP(Me.CrmAuditTime, 8, 0), Char())
                    End With
                    ' Assigning to the function name sets the return value, the same as Return in
                    ' the QDBI branch; the result has 66 characters.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Builds a new value from a text record and leaves Me untouched, so it can be called on
        ''' any instance, including a default one. The text is parsed into the shared record for the
        ''' layout, then each field is converted back: strings with HPStrToVBStr, the date and time
        ''' with the readers matching the layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_CRED_MASTERS

            Try
                Dim aStruct As PERPAY.M_CRED_MASTERS = New PERPAY.M_CRED_MASTERS(Nothing)
                ' Trimmed and upper-cased as in GetSize and AsString, so " qdbi" selects QDBI and
                ' anything else, including Nothing, selects HP.
                Dim FormatString As String = Trim(UCase(DataFormatString))

                If FormatString = "QDBI" Then

                    ' The parsed record replaces the shared one, so afterwards sQDBIInt holds the
                    ' last record read rather than the last one written by AsString.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With aStruct
                        .CrmType = (HPStrToVBStr(New String(sQDBIInt.CrmType)))
                        .CrmCode = (HPStrToVBStr(New String(sQDBIInt.CrmCode)))
                        .CrmName = (HPStrToVBStr(New String(sQDBIInt.CrmName)))
                        .CrmNameAbbr = (HPStrToVBStr(New String(sQDBIInt.CrmNameAbbr)))
                        .CrmAutoLoadFlag = (HPStrToVBStr(New String(sQDBIInt.CrmAutoLoadFlag)))
                        .CrmLockNameFlag = (HPStrToVBStr(New String(sQDBIInt.CrmLockNameFlag)))
                        .CrmRfuFlag = (HPStrToVBStr(New String(sQDBIInt.CrmRfuFlag)))
                        .CrmAuditId = (HPStrToVBStr(New String(sQDBIInt.CrmAuditId)))
                        .CrmAuditDate = (HPUnsignedNumToVBDate(New String(sQDBIInt.CrmAuditDate)))
                        .CrmAuditTime = (HPUnsignedNumToVar(New String(sQDBIInt.CrmAuditTime), 0))
                    End With

                Else

                    ' Likewise, sHPInt now holds the parsed HP record.
                    sHPInt = sHPInt.FromString(str)
                    With aStruct
                        .CrmType = (HPStrToVBStr(New String(sHPInt.CrmType)))
                        .CrmCode = (HPStrToVBStr(New String(sHPInt.CrmCode)))
                        .CrmName = (HPStrToVBStr(New String(sHPInt.CrmName)))
                        .CrmNameAbbr = (HPStrToVBStr(New String(sHPInt.CrmNameAbbr)))
                        .CrmAutoLoadFlag = (HPStrToVBStr(New String(sHPInt.CrmAutoLoadFlag)))
                        .CrmLockNameFlag = (HPStrToVBStr(New String(sHPInt.CrmLockNameFlag)))
                        .CrmRfuFlag = (HPStrToVBStr(New String(sHPInt.CrmRfuFlag)))
                        .CrmAuditId = (HPStrToVBStr(New String(sHPInt.CrmAuditId)))


                        ' Date and time are decoded with the COMP readers that pair with
                        ' VBDateToCOMP and VarToCOMP in AsString.
                        .CrmAuditDate = (COMPToVBDate(New String(sHPInt.CrmAuditDate)))
                        .CrmAuditTime = (COMPToVar(New String(sHPInt.CrmAuditTime), 0))
                    End With
                End If

                ' The caller receives a copy of the structure, with Tag and ExtraData allocated
                ' but empty and IsDirty False.
                Return aStruct

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text always comes from the instance the method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new value boxed as IMasterfileRetriever; the instance called on is not
        ''' changed, so callers must use the return value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Fixed-width HP layout whose field order and SizeConst values define the record's bytes.
        ''' Char fields marshal as ANSI, one byte each, so the record is 66 bytes: CrmType at
        ''' offsets 0-1, CrmCode 2-9, CrmName 10-39, CrmNameAbbr 40-47, the three flags 48-53, then
        ''' CrmAuditId, CrmAuditDate and CrmAuditTime at 54-57, 58-61 and 62-65.
        ''' </summary>
        Private Structure HPStruct

#Region "Private Members"

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CrmType() As Char
            ' a valid type code of CR-TYPE-TABLE
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrmCode() As Char
            ' the padded to 8 credential code,  e.g "VISA    " or "MASTERC "
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend CrmName() As Char
            ' e.g.  "VISA CARD"                           parameter
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend CrmNameAbbr() As Char
            ' e.g.  "VISA"                                parameter
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CrmAutoLoadFlag() As Char
            ' "N" do not auto-load, "Y" always auto-load
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CrmLockNameFlag() As Char
            ' name cannot be changed in Credential if "Y"
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend CrmRfuFlag() As Char
            ''' <summary>
            ''' The last three slots are 4 characters each; CrmAuditDate and CrmAuditTime receive
            ''' the text from VBDateToCOMP and VarToCOMP.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend CrmAuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend CrmAuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend CrmAuditTime() As Char
#End Region

            ''' <summary>
            ''' Marshals the record to bytes and returns them as a string, one character per byte.
            ''' The unmanaged block is freed in the Finally even when StructureToPtr or Copy fails,
            ''' and the error then reaches the outer Catch.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    'We use unmanaged memory instead of managed memory when marshalling
                    Dim iStructsize As Integer = Marshal.SizeOf(Me)
                    ' An upper bound of size minus one gives exactly iStructsize elements, e.g. 0
                    ' to 65 for 66 bytes.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate some unmanaged memory ...
                    Dim pStruct As IntPtr = Marshal.AllocHGlobal(iStructsize)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)

                        ' The whole marshaled block is copied, so the result has iStructsize
                        ' characters whatever lengths the string fields had in AsString.
                        Marshal.Copy(pStruct, byteArray, 0, iStructsize)

                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try

                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Reads a record by writing the text into unmanaged memory as ANSI bytes and letting
            ''' PtrToStructure fill each fixed-width array from SizeOf(Me) bytes. A str longer than
            ''' 66 characters is not cut, and only its first 66 bytes are used; characters outside
            ''' the ANSI code page are altered by that conversion.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                'NOTE: This function returns a new struct instead of the 'Me' one so that the preceding 
                'calls could be chained together

                Try

                    'We use unmanaged memory instead of managed memory when marshalling
                    Dim iStructsize As Integer = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per char plus a terminating null.
                    ' PtrToStructure then reads SizeOf(Me) bytes from that block, so a shorter str
                    ' is first padded with spaces to a full 66-char record.
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructsize)))

                    ' Me is used only for its size and type, so the parsed record is a new value;
                    ' M_CRED_MASTERS.FromString stores it in sHPInt.
                    FromString = CType(Marshal.PtrToStructure(pStruct, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(pStruct)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

#Region "Private support functions"
            ''' <summary>
            ''' Same mapping as the QDBI version, but a Nothing array yields 66 spaces, the
            ''' marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim iStructsize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), iStructsize)
                    Else
                        Dim sb As StringBuilder = New StringBuilder()
                        For Each byt As Byte In byteArray
                            sb.Append(Chr(byt))
                        Next byt

                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as the QDBI version, two bytes per character, so a 66-character
            ''' record would become 132 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CRED_MASTERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
#End Region

        End Structure

#End Region

    End Structure

End Class
