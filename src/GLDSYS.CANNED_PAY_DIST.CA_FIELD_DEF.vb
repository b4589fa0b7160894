' Converts records to and from fixed-width character strings whose layout is the byte image of a
' sequential structure. CA_FIELD_DEF holds a record in ordinary .NET fields. Its AsString picks a
' layout from a format name, copies each field at a fixed width into a shared private layout
' structure through the QSSHPNET converters, and then asks that structure for its string. Each
' layout structure renders itself by marshalling its bytes to unmanaged memory and mapping each
' byte to one character; FromString goes the other way by marshalling an ANSI copy of a string
' back into the structure. GetSize reports the byte size of whichever layout a format name
' selects, so callers can size buffers for AsString output.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETShared
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports System.Resources
Imports System.Reflection

Partial Public Class GLDSYS

#Region " Data Access Methods and Structures"

#Region " POINTER METHODS "


#End Region


#Region " REQUIRED STRUCTURES"

#Region "Data Typing Template"
#Region ""
#End Region
#End Region

#Region ""


    Partial Public Structure CANNED_PAY_DIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " POINTER METHODS "

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Produces one character per marshalled byte, so the result's length equals
            ''' Marshal.SizeOf of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Size is the unmanaged (marshalled) size, not the managed size, so it follows
                    ' the MarshalAs widths of the fields.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim managedArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' Writes the fields into the unmanaged buffer in declared order, producing
                        ' the byte image that becomes the string.
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, managedArray, 0, size)
                    Finally
                        ' The buffer is freed in Finally so it is released even when marshalling
                        ' or copying throws.
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    ' The conversion happens after the buffer is freed, because it only needs the
                    ' managed copy.
                    Return ByteArrayToString(managedArray)
                Catch ex As Exception
                    ' The user sees a message box before the exception is rethrown. The original
                    ' exception is not attached as an inner exception; its message and stack trace
                    ' survive only as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure built from str and leaves this instance unchanged; callers
            ''' must use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI with a trailing null, and PtrToStructure reads
                    ' sz bytes from it, so a shorter str is first padded with spaces to sz
                    ' characters.
                    Dim start As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' PtrToStructure reads exactly sz bytes from the ANSI buffer, so characters
                    ' past sz in a longer str are ignored.
                    Dim ret As HPStruct = DirectCast(Marshal.PtrToStructure(start, Me.GetType), HPStruct)

                    ' Runs only when PtrToStructure succeeds, since it is not in a Finally block.
                    Marshal.FreeHGlobal(start)

                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to Chr of its value. For a Nothing array it returns a string of
            ''' spaces as long as the shared instance's marshalled size, so callers still get a
            ''' full-width record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is read from the shared instance because this method is Shared and
                    ' has no Me to measure.
                    Dim memSize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), memSize)
                        Exit Function
                    End If
                    Dim oResult As New StringBuilder
                    ' Each byte is turned into exactly one character, keeping character offsets
                    ' equal to byte offsets in the layout.
                    For Each bt As Byte In byteArray
                        oResult.Append(Chr(CInt(bt)))
                    Next
                    Return oResult.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so this is not the byte-for-byte
            ''' inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Pack 1 removes padding between fields, and CharSet.Ansi makes each Char marshal as one
        ''' byte, so the record is 8+2+4+4+8+8+8 = 42 bytes with fields at fixed offsets.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
        Private Structure QDBIStruct

            ''' <summary>
            ''' The field occupies offsets 0 to 7; each ByValArray field is marshalled as exactly
            ''' SizeConst bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CpdWrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CpdFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CpdClass() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CpdRfuFy() As Char

            ''' <summary>
            ''' The three audit fields take offsets 18 to 41 in the order date, id, time, which
            ''' differs from the order used by CA_FIELD_DEF's fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CpdAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CpdAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CpdAuditTime() As Char


            ''' <summary>
            ''' Same marshal-to-bytes path as HPStruct.AsString, so for this layout the result is
            ''' always 42 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim managedArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, managedArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    Return ByteArrayToString(managedArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The result comes back as a new value; the instance it is called on is not modified.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    Dim start As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' As in HPStruct.FromString, a shorter str is padded with spaces to 42
                    ' characters.
                    Dim ret As QDBIStruct = DirectCast(Marshal.PtrToStructure(start, Me.GetType), QDBIStruct)

                    ' The ANSI buffer from StringToHGlobalAnsi must be released with FreeHGlobal,
                    ' which is done here after the copy into ret.
                    Marshal.FreeHGlobal(start)

                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Falls back to a blank string of the shared QDBI instance's size when given Nothing,
            ''' otherwise maps bytes to characters one to one.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim memSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), memSize)
                        Exit Function
                    End If

                    Dim oResult As New StringBuilder

                    ' One character per byte, so a 42-byte image yields a 42-character string.
                    For Each bt As Byte In byteArray
                        oResult.Append(Chr(CInt(bt)))
                    Next

                    Return oResult.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, so a string of n characters yields 2n bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding

                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region  'End of " POINTER METHODS "

    End Structure

#End Region

#Region ""

    Partial Public Structure CA_FIELD_DEF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not written by AsString and so are not part of the
        ''' fixed-width record.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Stays Nothing unless the instance is created through the one-argument constructor.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' DiNo and YrNo are the only text fields whose width and converter depend on the format: 3
        ''' and 4 characters for QDBI, 2 and 2 otherwise.
        ''' </summary>
        Public DiNo As String

        Public YrNo As String

        Public FieldNo As String

        Public FieldLink As String

        Public FieldValue As String

        Public Name As String

        Public NameAbbr As String

        Public Reference As String

        Public Kind As String

        Public GlType As String

        Public Usage As String

        ''' <summary>
        ''' AuditDate and AuditTime are value types, so they are always converted; an unset record
        ''' passes Date's default and 0.
        ''' </summary>
        Public AuditDate As Date

        ''' <summary>
        ''' Passed with arguments 8 and 0 to the numeric converter in both layouts.
        ''' </summary>
        Public AuditTime As Integer

        Public AuditId As String

#Region " SHARED METHODS AND DEFINITIONS "


        ''' <summary>
        ''' Like AsString, this test trims and ignores case, so " qdbi " gets the QDBI size,
        ''' matching the layout AsString writes for it.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Returns the size of the structure.  Used for Allocating arrays of structures
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The layout types are fixed, so each branch returns a constant size for the life
                ' of the process.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other name, including an empty string, gets the HP layout size, matching
                    ' the Case Else branch of AsString.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


#End Region

#Region " POINTER METHODS"


        ''' <summary>
        ''' Shared scratch instances: every call of AsString on any CA_FIELD_DEF fills one of these
        ''' and then serializes it, and GetSize and ByteArrayToString measure them.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing


        ''' <summary>
        ''' Builds the record in the shared layout structure and returns that structure's string.
        ''' Every field it sets is reassigned on each call, so nothing from a previous record is
        ''' carried over in those fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Only "QDBI", ignoring case and surrounding spaces, picks the QDBI layout; Nothing,
            ' an empty string and every other value fall to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' QDBI Compatible
                        With sQDBIInt
                            ' The same pattern is used for every text field: a Nothing field
                            ' becomes the width in spaces, and a shorter value is right-padded to
                            ' the width. PadRight never shortens, so a longer value reaches the
                            ' converter as is, along with the width. For example, DiNo "7" becomes
                            ' "7  " before InflateString with fill "0".
                            If DiNo IsNot Nothing Then .DiNo = TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False) Else .DiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' The year is padded to 4 characters and converted with the "XXXX"
                            ' argument by VBStrToQDBIYear, unlike the plain two-character copy
                            ' used in the HP layout.
                            If YrNo IsNot Nothing Then .YrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            If FieldNo IsNot Nothing Then .FieldNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldNo.PadRight(2), 2) Else .FieldNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If FieldLink IsNot Nothing Then .FieldLink = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldLink.PadRight(8), 8) Else .FieldLink = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If FieldValue IsNot Nothing Then .FieldValue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldValue.PadRight(8), 8) Else .FieldValue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Name IsNot Nothing Then .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Reference IsNot Nothing Then .Reference = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Reference.PadRight(8), 8) Else .Reference = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Kind IsNot Nothing Then .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If GlType IsNot Nothing Then .GlType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(GlType.PadRight(2), 2) Else .GlType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Usage IsNot Nothing Then .Usage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Usage.PadRight(2), 2) Else .Usage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' In the QDBI layout the audit date and time use the unsigned-number
                            ' converters, while the HP branch uses the COMP converters.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' AuditId is 8 characters wide here but 4 in the HP layout.
                            If AuditId IsNot Nothing Then .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)

                        End With
                        ' The string comes from the shared instance just filled, so its length is
                        ' that layout's marshalled size, as reported by GetSize("QDBI").
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for any format other than "QDBI", so a misspelled format name silently
                ' produces the HP layout.
                Case Else
                    Try
                        'HPFiles
                        With sHPInt
                            ' DiNo and YrNo are plain 2-character copies here, with no zero fill
                            ' or year conversion.
                            If DiNo IsNot Nothing Then .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If YrNo IsNot Nothing Then .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If FieldNo IsNot Nothing Then .FieldNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldNo.PadRight(2), 2) Else .FieldNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If FieldLink IsNot Nothing Then .FieldLink = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldLink.PadRight(8), 8) Else .FieldLink = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If FieldValue IsNot Nothing Then .FieldValue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FieldValue.PadRight(8), 8) Else .FieldValue = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Name IsNot Nothing Then .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Reference IsNot Nothing Then .Reference = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Reference.PadRight(8), 8) Else .Reference = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Kind IsNot Nothing Then .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2) Else .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If GlType IsNot Nothing Then .GlType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(GlType.PadRight(2), 2) Else .GlType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Usage IsNot Nothing Then .Usage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Usage.PadRight(2), 2) Else .Usage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The date and time go through VBDateToCOMP and VarToCOMP, with the
                            ' same 8 and 0 arguments for time as the QDBI branch.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' Only 4 characters of room are given for AuditId in this layout, half
                            ' the QDBI width.
                            If AuditId IsNot Nothing Then .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)

                        End With
                        ' The length of the result equals GetSize for any non-QDBI format name.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CA_FIELD_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this constructor takes a
        ''' parameter it never reads. Its only effect is to create Tag and ExtraData, which stay
        ''' Nothing in a default-constructed instance.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub


#End Region  ' End of " POINTER METHODS"

    End Structure



#End Region


#End Region

#End Region 'End of " Data Access Methods and Structures"

End Class
