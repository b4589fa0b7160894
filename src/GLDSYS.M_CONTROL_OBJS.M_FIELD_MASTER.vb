' Converts GLDSYS control-object records between field values and fixed-width record strings in
' two layouts: a 105-character QDBI layout and a 90-character HP layout, chosen by a format
' string. The public AsString and FromString convert each field through QSSHPNET helpers into or
' out of a nested fixed-layout structure. That structure's own AsString and FromString move it to
' and from a string by marshalling through unmanaged memory, one character per byte. Each layout
' uses one shared buffer per structure type, so every conversion reuses and overwrites the same
' instance. Errors are shown in a message box and then rethrown as ApplicationException.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "Structure M_CONTROL_OBJS"
    Partial Public Structure M_CONTROL_OBJS : Implements IMasterfileRetriever

        ''' <summary>
        ''' Serializes the current field values into one record string. The format test ignores case
        ''' and surrounding blanks, so " qdbi " selects the QDBI layout, while any other value,
        ''' including an empty one, selects the HP layout. Fields left as Nothing are replaced by
        ''' spaces of the slot width, so every slot of the record is filled.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sTmp As String = Trim(UCase(DataFormatString))
            If sTmp = "QDBI" Then
                Try
                    ' Fills the shared QDBI buffer. The values stay there after the call until the
                    ' next conversion replaces them.
                    With sQDBIInt
                        ' The division number is padded to the 3-character QDBI slot before
                        ' InflateString. PadRight only lengthens, so a longer value reaches the
                        ' helper unchanged.
                        If GlobjDiNo IsNot Nothing Then .GlobjDiNo = QSSHPNET.InflateString(GlobjDiNo.PadRight(3), 3, "0", False) Else .GlobjDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The year is padded to the 4-character QDBI slot and passed with the
                        ' "XXXX" pattern to the QDBI year conversion.
                        If GlobjYrNo IsNot Nothing Then .GlobjYrNo = QSSHPNET.VBStrToQDBIYear(GlobjYrNo.PadRight(4), "XXXX") Else .GlobjYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        If GlobjFundType IsNot Nothing Then .GlobjFundType = QSSHPNET.VBStrToHPStr(GlobjFundType.PadRight(8), 8) Else .GlobjFundType = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If GlobjObjectAlias IsNot Nothing Then .GlobjObjectAlias = QSSHPNET.VBStrToHPStr(GlobjObjectAlias.PadRight(8), 8) Else .GlobjObjectAlias = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If GlobjObjectValue IsNot Nothing Then .GlobjObjectValue = QSSHPNET.VBStrToHPStr(GlobjObjectValue.PadRight(8), 8) Else .GlobjObjectValue = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Filler IsNot Nothing Then .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(50), 50) Else .Filler = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' The audit date is converted without a Nothing check, unlike the string
                        ' fields around it.
                        .GlobjAuditDate = QSSHPNET.VBDateToHPUnsignedNum(GlobjAuditDate)
                        If GlobjAuditId IsNot Nothing Then .GlobjAuditId = QSSHPNET.VBStrToHPStr(GlobjAuditId.PadRight(8), 8) Else .GlobjAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .GlobjAuditTime = QSSHPNET.VarToHPUnsignedNum(GlobjAuditTime, 8, 0)
                        ' Marshals the filled buffer to a 105-character string:
                        ' 3+4+8+8+8+50+8+8+8.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox blocks until it is closed. The rethrown ApplicationException carries
                    ' the message and stack trace as text only; the original exception is not
                    ' attached as an inner exception. An error raised in the nested AsString has
                    ' already shown its own box, so the user sees two.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' The HP layout holds only 2 characters each for the division number and
                        ' the year, against 3 and 4 in QDBI. It stores them as plain text, without
                        ' the inflate or year conversion.
                        If GlobjDiNo IsNot Nothing Then .GlobjDiNo = QSSHPNET.VBStrToHPStr(GlobjDiNo.PadRight(2), 2) Else .GlobjDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If GlobjYrNo IsNot Nothing Then .GlobjYrNo = QSSHPNET.VBStrToHPStr(GlobjYrNo.PadRight(2), 2) Else .GlobjYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If GlobjFundType IsNot Nothing Then .GlobjFundType = QSSHPNET.VBStrToHPStr(GlobjFundType.PadRight(8), 8) Else .GlobjFundType = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If GlobjObjectAlias IsNot Nothing Then .GlobjObjectAlias = QSSHPNET.VBStrToHPStr(GlobjObjectAlias.PadRight(8), 8) Else .GlobjObjectAlias = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If GlobjObjectValue IsNot Nothing Then .GlobjObjectValue = QSSHPNET.VBStrToHPStr(GlobjObjectValue.PadRight(8), 8) Else .GlobjObjectValue = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Filler IsNot Nothing Then .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(50), 50) Else .Filler = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' Date and time use the COMP helpers here instead of the unsigned-number
                        ' helpers, and the audit ID slot is 4 characters instead of 8.
                        .GlobjAuditDate = QSSHPNET.VBDateToCOMP(GlobjAuditDate)
                        If GlobjAuditId IsNot Nothing Then .GlobjAuditId = QSSHPNET.VBStrToHPStr(GlobjAuditId.PadRight(4), 4) Else .GlobjAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .GlobjAuditTime = QSSHPNET.VarToCOMP(GlobjAuditTime, 8, 0)
                        ' Marshals to a 90-character string: 2+2+8+8+8+50+4+4+4.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a record string into a new structure and applies the same format rule as
        ''' AsString. Me's fields are not changed; only the shared buffer for the chosen layout is.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CONTROL_OBJS
            Try
                Dim retVal As New GLDSYS.M_CONTROL_OBJS(Nothing)
                Dim sTmp As String = Trim(UCase(DataFormatString))
                If sTmp = "QDBI" Then
                    ' The text is first marshalled into the shared QDBI buffer. Each slot is then
                    ' copied out as a new String and converted.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString reduces the 3-character QDBI division number to 2 characters,
                    ' and the year comes back through a 2-character "XX" pattern. Both therefore
                    ' end up at the widths the HP layout stores.
                    retVal.GlobjDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.GlobjDiNo), 2, "0", True)
                    retVal.GlobjYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.GlobjYrNo), "XX")
                    retVal.GlobjFundType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlobjFundType))
                    retVal.GlobjObjectAlias = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlobjObjectAlias))
                    retVal.GlobjObjectValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlobjObjectValue))
                    retVal.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                    ' Date and time go through the unsigned-number helpers, the counterparts of
                    ' the ones AsString uses for QDBI.
                    retVal.GlobjAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.GlobjAuditDate))
                    retVal.GlobjAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlobjAuditId))
                    retVal.GlobjAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.GlobjAuditTime), 0)
                Else
                    ' In the HP branch every character slot is read as plain text, and date and
                    ' time go through the COMP helpers.
                    sHPInt = sHPInt.FromString(str)
                    retVal.GlobjDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjDiNo))
                    retVal.GlobjYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjYrNo))
                    retVal.GlobjFundType = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjFundType))
                    retVal.GlobjObjectAlias = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjObjectAlias))
                    retVal.GlobjObjectValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjObjectValue))
                    retVal.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                    retVal.GlobjAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.GlobjAuditDate))
                    retVal.GlobjAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlobjAuditId))
                    retVal.GlobjAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.GlobjAuditTime), 0)
                End If
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Fixed 90-character HP record image. Each Char array is marshalled inline with exactly
        ''' SizeConst elements, in declaration order, so reordering or resizing a field changes the
        ''' record layout.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlobjDiNo As Char()   'Char[2]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlobjYrNo As Char()   'Char[2]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjFundType As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjObjectAlias As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjObjectValue As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Filler As Char() 'Char[50]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlobjAuditDate As Char() 'Char[4]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlobjAuditId As Char() 'Char[4]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlobjAuditTime As Char() 'Char[4]

            Friend Function AsString() As String
                Try
                    ' The unmanaged size of the layout sizes both the native block and the byte
                    ' array, so the copy covers the whole record.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim TmpByte(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    Try
                        ' StructureToPtr writes every slot in declaration order, and Copy then
                        ' brings those bytes back into managed memory.
                        Marshal.StructureToPtr(Me, hptr, True)
                        Marshal.Copy(hptr, TmpByte, 0, iSize)
                    Finally
                        ' Runs in Finally so the unmanaged block is released even when marshalling
                        ' throws.
                        Marshal.FreeHGlobal(hptr)
                    End Try

                    ' Each byte becomes one character through Chr, so the string length equals the
                    ' structure size.
                    Return ByteArrayToString(TmpByte)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds an HPStruct from a record string. The text is padded with spaces to the
            ''' structure size so the read stays within it. A short record such as "01" is read as
            ''' "01" followed by 88 spaces, and characters past the size are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_CONTROL_OBJS.HPStruct
                Try
                    Dim rtrnStruct As M_CONTROL_OBJS.HPStruct
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text as ANSI, one byte per character for
                    ' single-byte code pages, matching the byte-per-character form that AsString
                    ' produces.
                    Dim hptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    rtrnStruct = CType(Marshal.PtrToStructure(hptr, Me.GetType), M_CONTROL_OBJS.HPStruct)
                    Marshal.FreeHGlobal(hptr)
                    Return rtrnStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte through Chr. A Nothing
            ''' array yields spaces as long as the HP layout, so the result still has record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(M_CONTROL_OBJS.sHPInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)
                    Dim strbuf As New StringBuilder
                    For Each b As Byte In byteArray
                        strbuf.Append(Chr(b))
                    Next
                    Return strbuf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, two bytes per character, so its output is not the
            ''' one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed 105-character QDBI record image. Its division number, year, audit date, audit ID
        ''' and audit time slots are wider than in HPStruct; the other slots match.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend GlobjDiNo As Char() 'Char[3]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlobjYrNo As Char() 'Char[4]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjFundType As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjObjectAlias As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjObjectValue As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Filler As Char() 'Char[50]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjAuditDate As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjAuditId As Char() 'Char[8]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlobjAuditTime As Char() 'Char[8]

            ''' <summary>
            ''' Same marshalling steps as the HP version, sized by this layout, so the result is 105
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim TmpByte(Marshal.SizeOf(Me) - 1) As Byte
                    Dim hptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    Try
                        Marshal.StructureToPtr(Me, hptr, True)
                        Marshal.Copy(hptr, TmpByte, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(hptr)
                    End Try

                    Return ByteArrayToString(TmpByte)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads to the QDBI size before reading, so "01" is read as "01" followed by 103
            ''' spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_CONTROL_OBJS.QDBIStruct
                Try
                    Dim rtrnStruct As M_CONTROL_OBJS.QDBIStruct
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim hptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    rtrnStruct = CType(Marshal.PtrToStructure(hptr, Me.GetType), M_CONTROL_OBJS.QDBIStruct)
                    Marshal.FreeHGlobal(hptr)
                    Return rtrnStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields 105 spaces, the width of the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(M_CONTROL_OBJS.sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)
                    Dim strbuf As New StringBuilder
                    For Each b As Byte In byteArray
                        strbuf.Append(Chr(b))
                    Next
                    Return strbuf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_OBJS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Serializes Me in the given format. The obj argument is not read, so passing another
        ''' record still returns this record's text.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly parsed structure boxed as the interface; Me keeps its own values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
#End Region

#Region "Structure M_FIELD_MASTER"
    Partial Public Structure M_FIELD_MASTER : Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public FieldId As String
        Public FieldName As String
        Public FieldNameShort As String
        Public FieldMnemonic As String
        ''' <summary>
        ''' FieldSize and AuditTime are Integer and AuditDate is a Date, so unlike the String fields
        ''' they cannot be Nothing.
        ''' </summary>
        Public FieldSize As Integer
        Public FieldType As String
        Public Filler As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer
        Public Rfu As String

        ''' <summary>
        ''' One shared buffer per layout for all M_FIELD_MASTER values. Every conversion overwrites
        ''' it, so after a call it holds the most recent conversion made by any instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

    End Structure
#End Region

End Class
