' Converts D_REQ_COPY values to and from a fixed-width character record, and reports the marshaled
' size of D_REQ_ENC's layouts. On the way out, the public AsString pads each string field and
' converts every field through QSSHPNET into the shared sHPInt. HPStruct then marshals sHPInt to
' unmanaged memory and copies it back as one character per byte. FromString runs the reverse path:
' HPStruct reads the string at fixed offsets, and each field goes back through QSSHPNET into a new
' D_REQ_COPY. The "QDBI" format is refused in both directions, and the IMasterfileRetriever
' methods forward to AsString and FromString.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_COPY
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Holds only the Dummy string, so it carries none of the record's fields. Its helpers use
        ''' the same marshal, copy and free route as HPStruct's, but the public methods refuse the
        ''' QDBI format before ever reaching it.
        ''' </summary>
        Private Structure QDBIStruct
            Private Dummy As String
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshaled layout rather than the managed one, so the
                    ' byte count matches what StructureToPtr writes.
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStruct As IntPtr = Marshal.AllocHGlobal(iLen)
                    ' The unmanaged buffer is freed in Finally, so an exception from
                    ' StructureToPtr or Copy still releases it.
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        Marshal.Copy(pStruct, byteArray, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    ' Each byte becomes one character, so the returned string's length equals the
                    ' marshaled size.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As GLDSYS.D_REQ_COPY.QDBIStruct
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is right-padded with spaces to the full layout size, so the
                    ' ANSI buffer is at least as long as the layout PtrToStructure reads; a longer
                    ' str is copied whole, but only its first iLen bytes are read.
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim ostruct As QDBIStruct = Marshal.PtrToStructure(pStruct, Me.GetType)
                    Marshal.FreeHGlobal(pStruct)
                    Return ostruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' Given Nothing, returns a blank record of iSize spaces, where iSize is the
                    ' marshaled size of the shared sQDBIInt.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)
                    Dim encoding As New System.Text.StringBuilder
                    For Each aByte As Byte In byteArray
                        ' Chr maps each byte value to one character; values above 127 depend on
                        ' the current ANSI code page.
                        encoding.Append(Chr(aByte))
                    Next
                    Return encoding.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As System.Text.Encoding
                Try
                    encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Fixed-width layout whose SizeConst counts add to 28 characters. The fields sit at
        ''' character offsets RqcDist 0, RqcYear 2, RqcNo 4, RqcReqNo 10, RqcAuditDate 16,
        ''' RqcAuditId 20 and RqcAuditTime 24. Declaration order is the record layout, so reordering
        ''' or resizing one field shifts every later field.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst is written as last minus first plus one, so 2 - 1 + 1 is a width of
            ''' 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2 - 1 + 1)> Friend RqcDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2 - 1 + 1)> Friend RqcYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6 - 1 + 1)> Friend RqcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6 - 1 + 1)> Friend RqcReqNo() As Char
            ''' <summary>
            ''' RqcAuditDate and RqcAuditTime hold the output of VBDateToCOMP and VarToCOMP rather
            ''' than padded text, yet still get four slots each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4 - 1 + 1)> Friend RqcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4 - 1 + 1)> Friend RqcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4 - 1 + 1)> Friend RqcAuditTime() As Char
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStruct As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        Marshal.Copy(pStruct, byteArray, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads the fields back at the same fixed offsets that AsString wrote them at; a
            ''' shorter str is first padded with spaces to a whole record in this layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As GLDSYS.D_REQ_COPY.HPStruct
                ' For example, a str of "0124" is padded to 28 characters, giving RqcDist "01",
                ' RqcYear "24" and spaces in every later field.
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim ostruct As HPStruct = Marshal.PtrToStructure(pStruct, Me.GetType)
                    Marshal.FreeHGlobal(pStruct)
                    Return ostruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    ' Given Nothing, falls back to a blank record of iSize spaces, sized from the
                    ' shared sHPInt.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)
                    Dim encoding As New System.Text.StringBuilder
                    For Each aByte As Byte In byteArray
                        encoding.Append(Chr(aByte))
                    Next
                    Return encoding.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As System.Text.Encoding
                Try
                    encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The throw for QDBI sits outside the Try, so that request reaches the caller as a
            ' plain ApplicationException without a message box, unlike the FromString path.
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))
            If sDataFormatString = "QDBI" Then
                Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            Try
                ' Fields are written into the shared sHPInt, so every D_REQ_COPY value reuses one
                ' record, and each call overwrites whatever the previous AsString or FromString
                ' left there.
                With sHPInt
                    ' Nothing is replaced by blanks of the field's width. A non-Nothing value is
                    ' padded, but PadRight never shortens, so a value longer than the width
                    ' reaches VBStrToHPStr whole, along with the width.
                    If Not Me.RqcDist Is Nothing Then
                        .RqcDist = QSSHPNET.VBStrToHPStr(Me.RqcDist.PadRight(2), 2)
                    Else
                        .RqcDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.RqcYear Is Nothing Then
                        .RqcYear = QSSHPNET.VBStrToHPStr(Me.RqcYear.PadRight(2), 2)
                    Else
                        .RqcYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.RqcNo Is Nothing Then
                        .RqcNo = QSSHPNET.VBStrToHPStr(Me.RqcNo.PadRight(6), 6)
                    Else
                        .RqcNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If Not Me.RqcReqNo Is Nothing Then
                        .RqcReqNo = QSSHPNET.VBStrToHPStr(Me.RqcReqNo.PadRight(6), 6)
                    Else
                        .RqcReqNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    ' The audit date and time skip the padding step and go through QSSHPNET's date
                    ' and variant conversions instead.
                    .RqcAuditDate = QSSHPNET.VBDateToCOMP(Me.RqcAuditDate)
                    If Not Me.RqcAuditId Is Nothing Then
                        .RqcAuditId = QSSHPNET.VBStrToHPStr(Me.RqcAuditId.PadRight(4), 4)
                    Else
                        .RqcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    .RqcAuditTime = QSSHPNET.VarToCOMP(CObj(Me.RqcAuditTime), 8, 0)
                End With

                ' The final record text comes from HPStruct's marshal and copy, one character per
                ' byte.
                Return sHPInt.AsString()
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Builds a new D_REQ_COPY from str and does not read the current value's fields; the
        ''' shared sHPInt is the only state it changes.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_REQ_COPY
            Try
                Dim retVal As New D_REQ_COPY(Nothing)
                Dim sDataFormatString As String = UCase(Trim(DataFormatString))
                ' This check is inside the Try, so a QDBI request is shown in a message box and
                ' then rethrown as a wrapped ApplicationException.
                If sDataFormatString = "QDBI" Then
                    Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                End If
                ' Parsing replaces the shared sHPInt, and the following lines read its fields
                ' straight after, so no other AsString or FromString call may run between them.
                sHPInt = sHPInt.FromString(str)
                ' CStr turns each fixed Char array back into a string of exactly its field width
                ' before QSSHPNET converts it.
                retVal.RqcDist = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RqcDist))
                retVal.RqcYear = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RqcYear))
                retVal.RqcNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RqcNo))
                retVal.RqcReqNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RqcReqNo))
                retVal.RqcAuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.RqcAuditDate))
                retVal.RqcAuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RqcAuditId))
                ' COMPToVar's second argument is 0, matching the final 0 passed to VarToCOMP on
                ' the way out.
                retVal.RqcAuditTime = QSSHPNET.COMPToVar(CStr(sHPInt.RqcAuditTime), 0)

                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_COPY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not consulted; the current value is the one serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new D_REQ_COPY boxed as IMasterfileRetriever, leaving the current value's
        ''' fields unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

    Partial Public Structure D_REQ_ENC
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor below, so a D_REQ_ENC made by
        ''' default initialization has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Only this constructor gives Tag and ExtraData fresh instances, so each value built here
        ''' gets its own dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString, this comparison trims and upper-cases first, so "qdbi" or " QDBI"
            ' gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size is measured on the shared instances, so no D_REQ_ENC value is
                    ' needed.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format, including an empty string or Nothing, gets the sHPInt
                    ' layout size.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' One shared instance of each layout serves every D_REQ_ENC value. GetSize measures these
        ''' instances, so their types fix the sizes it reports.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' The string fields default to Nothing, while the Date, Double and Integer fields default
        ''' to their zero values, so an unset D_REQ_ENC carries both kinds of default.
        ''' </summary>
        Public IsDirty As Boolean
        Public RqeDist As String
        Public RqeYear As String
        Public RqeNo As String
        Public RqeDiNo As String
        Public RqeYrNo As String
        Public RqeDate As Date
        Public RqeAcctclass As String
        Public RqeDesc As String
        Public RqeAmount As Double
        Public RqeRqFlag As String
        Public RqeAuditDate As Date
        Public RqeAuditId As String
        Public RqeAuditTime As Integer
        Public RqeRfu As String
        Public RqeSeqNo As Integer
    End Structure


End Class
