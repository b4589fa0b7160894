' Converts two masterfile record structures between their in-memory field values and fixed-width
' text record images in one of two layouts, chosen by a format name: "QDBI" after trimming and
' upper-casing, or anything else for the default layout. For M_REPORT_CODE, the public AsString
' encodes and pads each field into a shared scratch structure, then marshals that structure's
' fixed-size character arrays into a string at one character per byte. FromString runs the other
' way: it marshals a padded ANSI copy of the text back into the scratch structure and decodes each
' array into a new record. The IMasterfileRetriever members only forward to these two methods.
' Because the scratch structures are shared, all conversions of the same structure type write into
' the same buffer. M_RET_SYSTEM keeps its own shared scratch structures and reports the record
' length for either layout through GetSize.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Linq

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.General
Imports LorroZo.Databases.QSSV2.H.M
Imports LorroZo.Databases.QSSV2.H.T

Partial Public Class PERPAY
#Region "Masterfiles"

    Partial Public Structure M_REPORT_CODE
        Implements IMasterfileRetriever
#Region "Required code for coversion, shouldn't have to be modified"
        ''' <summary>
        ''' Default-layout record image made of seven fixed-width character arrays in declaration
        ''' order. When marshalled it takes 2+2+30+8+4+4+4 = 54 bytes, which is the size the
        ''' FromString padding relies on. AuditDate and AuditTime hold the output of QSSHPNET's COMP
        ''' encoders.
        ''' </summary>
        Private Structure HPStruct
            ' 2 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char           ' Dist
            ' 2 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char           ' Code
            '30 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char          ' Name
            ' 8 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char       ' NameAbbr
            ' 4 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char        ' AuditId
            ' 4 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char      ' AuditDate
            ' 4 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char      ' AuditTime

            ''' <summary>
            ''' Serialises the structure by marshalling it into a block of unmanaged memory exactly
            ''' Marshal.SizeOf bytes long. The bytes are copied into a managed array and each byte
            ''' becomes one character, so the result has one character per marshalled byte, 54 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim buf1_size As Integer = Marshal.SizeOf(Me)
                    Dim buf1(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf3 As IntPtr = Marshal.AllocHGlobal(buf1_size)

                    Try
                        ' StructureToPtr writes each fixed-size array into its slot. The block is
                        ' freed in the Finally because it is unmanaged memory and either the
                        ' marshal or the copy step can throw.
                        Marshal.StructureToPtr(Me, buf3, True)
                        Marshal.Copy(buf3, buf1, 0, buf1_size)
                    Finally
                        Marshal.FreeHGlobal(buf3)
                    End Try

                    Return PERPAY.M_REPORT_CODE.HPStruct.ByteArrayToString(buf1)

                Catch ex As Exception
                    ' Every failure in these methods is shown in a message box and then rethrown
                    ' as an ApplicationException with the same text. The original exception is not
                    ' attached as the inner exception.
                    Call MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one record image. The text is copied into unmanaged memory as ANSI bytes, one
            ''' byte per character, and a new structure is rebuilt from those bytes. The receiver
            ''' itself is not changed, so the caller must assign the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_REPORT_CODE.HPStruct
                Try
                    Dim iDataSize As Integer = Marshal.SizeOf(Me)
                    Dim pDataBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iDataSize)))
                    ' PtrToStructure reads Marshal.SizeOf bytes (54 here) from the ANSI copy of
                    ' str, so a shorter str was padded with spaces to that many characters. Only
                    ' the leading 54 are mapped, and anything after them is ignored.
                    Dim Result As HPStruct = CType(Marshal.PtrToStructure(pDataBuffer, Me.GetType()), HPStruct)

                    Marshal.FreeHGlobal(pDataBuffer)
                    Return Result

                Catch ex As Exception
                    Call MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, in order, so a 54-byte array gives a
            ''' 54-character string. A Nothing array instead yields spaces as long as the shared
            ''' default-layout scratch structure, which is 54 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iDataSize As Integer = Marshal.SizeOf(M_REPORT_CODE.sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), iDataSize)
                    End If

                    Dim sb As New StringBuilder()
                    For Each theByte As Byte In byteArray
                        sb.Append(Chr(theByte))
                    Next

                    Return sb.ToString()

                Catch ex As Exception
                    Call MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" gives four bytes.
            ''' This width differs from the one byte per character used by ByteArrayToString and
            ''' FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    Call MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record image with the same seven fields. Dist is 3 wide instead of 2, and AuditId,
        ''' AuditDate and AuditTime are 8 wide each, giving 3+2+30+8+8+8+8 = 67 bytes. AuditDate and
        ''' AuditTime hold the output of QSSHPNET's unsigned-number encoders.
        ''' </summary>
        Private Structure QDBIStruct
            ' 3 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char           ' Dist
            ' 2 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char           ' Code
            '30 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char          ' Name
            ' 8 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char       ' NameAbbr
            ' 8 bytes   : 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char        ' AuditId
            ' 8 bytes   : Unsigned
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char      ' AuditDate
            ' 8 bytes   : Unsigned
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char      ' AuditTime

            ''' <summary>
            ''' Follows the same marshalling path as the default layout's AsString and produces a
            ''' 67-character string from the 67 marshalled bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim buf1_size As Integer = Marshal.SizeOf(Me)
                    Dim buf1(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf3 As IntPtr = Marshal.AllocHGlobal(buf1_size)

                    Try
                        Marshal.StructureToPtr(Me, buf3, True)
                        Marshal.Copy(buf3, buf1, 0, buf1_size)
                    Finally
                        Marshal.FreeHGlobal(buf3)
                    End Try

                    Return PERPAY.M_REPORT_CODE.QDBIStruct.ByteArrayToString(buf1)

                Catch ex As Exception
                    Call MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As PERPAY.M_REPORT_CODE.QDBIStruct
                Try
                    Dim iDataSize As Integer = Marshal.SizeOf(Me)
                    ' Shorter text is padded with spaces to 67 characters so PtrToStructure has
                    ' enough bytes to read. Longer text is kept whole, and only its first 67
                    ' characters land in the fields.
                    Dim pDataBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iDataSize)))
                    Dim Result As QDBIStruct = CType(Marshal.PtrToStructure(pDataBuffer, Me.GetType()), QDBIStruct)

                    Marshal.FreeHGlobal(pDataBuffer)
                    Return Result

                Catch ex As Exception
                    Call MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The all-spaces fallback is sized from the shared QDBI scratch structure, so
                    ' a Nothing array gives 67 spaces.
                    Dim iDataSize As Integer = Marshal.SizeOf(M_REPORT_CODE.sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), iDataSize)
                    End If

                    Dim sb As New StringBuilder()
                    For Each theByte As Byte In byteArray
                        sb.Append(Chr(theByte))
                    Next

                    Return sb.ToString()

                Catch ex As Exception
                    Call MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    Call MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region
#Region "Field definitions"
#End Region
#Region "Required methods for conversion.  Dont't modify unless you have too"
        ''' <summary>
        ''' Encodes this record's fields into the layout named by DataFormatString. A string field
        ''' that is Nothing becomes spaces of its width, and a present one is right-padded to at
        ''' least that width before encoding, so "AB" in the 30-wide Name becomes "AB" plus 28
        ''' spaces. The values are written into the shared scratch structure, which is then
        ''' marshalled, so every slot is refilled on each call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Trimming and upper-casing first means "qdbi" and " QDBI " both select the QDBI
            ' layout. Any other value falls to the default layout.
            Dim us As String = Trim(UCase(DataFormatString))

            If us = "QDBI" Then
                Try
                    With sQDBIInt
                        If Dist IsNot Nothing Then
                            ' QDBI widens Dist to 3 through InflateString with a "0" fill, while
                            ' the default layout keeps it 2 wide. FromString reverses this with
                            ' DeflateString back to 2.
                            .Dist = CType(QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' The width passed here must match the SizeConst of AuditId in the
                            ' target structure, 8 for QDBI and 4 for the default layout, because
                            ' marshalling rejects an embedded array whose length differs from its
                            ' declared size.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Date and time use the unsigned-number encoders in this branch and the
                        ' COMP encoders in the other. FromString pairs each branch with the
                        ' matching decoder, so a change to one side must be made to the other.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())

                    End With

                    Return sQDBIInt.AsString()

                Catch ex As Exception
                    Call MsgBox("Error in public AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The COMP output for date and time has to fit the 4-wide AuditDate and
                        ' AuditTime arrays declared in HPStruct.
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With

                    Return sHPInt.AsString()

                Catch ex As Exception
                    Call MsgBox("Error in public AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Decodes a record image into a new M_REPORT_CODE built with the one-argument constructor.
        ''' The receiver's own fields are not changed, but the parse overwrites the shared scratch
        ''' structure for the chosen layout. String fields come back through HPStrToVBStr, and the
        ''' two audit numbers through the decoder that matches the encoder AsString used.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_REPORT_CODE
            Try
                Dim r As New PERPAY.M_REPORT_CODE(Nothing)

                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The result is assigned back into the shared field because the internal
                    ' FromString returns a new value instead of filling its receiver.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' Dist is reduced from its 3-wide QDBI form to 2 characters using a "0" fill,
                    ' mirroring the InflateString call in AsString.
                    r.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    r.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    r.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    r.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    r.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' CType converts whatever the decoder returns to Date or Integer. A value that
                    ' will not convert raises an exception, which the Catch reports and rethrows.
                    r.AuditDate = CType(QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate)), Date)
                    r.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)

                Else
                    sHPInt = sHPInt.FromString(str)

                    r.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    r.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    r.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    r.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    r.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    r.AuditDate = CType(QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate)), Date)
                    r.AuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0), Integer)
                End If

                Return r

            Catch ex As Exception
                Call MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_REPORT_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The text always comes from the instance this is called on,
        ''' so call it on the record to be serialised.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever. Apart from the overwritten shared
        ''' scratch structure, the instance it is called on is left as it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region
    End Structure

#End Region

#Region "Keyed files"

    Partial Public Structure M_RET_SYSTEM
        Implements IMasterfileRetriever
#Region "Required code for coversion, shouldn't have to be modified"

        ''' <summary>
        ''' Tag and ExtraData are Nothing on a default-constructed value. Only the one-argument
        ''' constructor creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These are shared by every M_RET_SYSTEM value rather than held per record. GetSize
        ''' measures them, so it needs no instance.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
#End Region
#Region "Field definitions"
        Public MrsCode As Integer
        Public MrsName As String
        Public MrsNameAbbr As String
        Public MrsCoding As String
        Public MrsAuditId As String
        Public MrsAuditDate As Date
        Public MrsAuditTime As Integer
#End Region
#Region "Required methods for conversion.  Dont't modify unless you have too"
        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this constructor takes an
        ''' argument it never reads. Calling it is how a value gets a non-null Tag and an empty
        ''' ExtraData dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns Marshal.SizeOf of the shared scratch structure for the chosen layout, which is
        ''' the length of one record image in that layout. Any format other than QDBI gets the
        ''' default-layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like M_REPORT_CODE, this comparison trims and upper-cases first: "qdbi" or " QDBI"
            ' returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    Call MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    Call MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_RET_SYSTEM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region
    End Structure

#End Region

End Class
