' Converts D_PF_HEADER's typed fields to and from a fixed-width character record in one of two
' layouts, picked by a format name: "QDBI" selects an 83-char layout and any other name selects a
' 66-char one. AsString pads each field, encodes it with QSSHPNET helpers into a Shared scratch
' structure, and marshals that structure to a string with one char per byte. FromString runs the
' reverse: it parses into the same scratch structure and decodes into a new record. Because the
' scratch structures are Shared, every D_PF_HEADER in the process reads and writes the same pair.
' Each failure is shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure D_PF_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Encodes with UnicodeEncoding (UTF-16 little-endian), so each char becomes two bytes,
            ''' for example "AB" becomes 4 bytes. This differs from the one-byte-per-char ANSI form
            ''' the record marshaling uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' The message box is modal, so the throw below runs only after the user
                    ' dismisses it.
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" +
                   ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The new exception carries only the text of the original message and stack
                    ' trace. The original exception is not attached as InnerException.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" +
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_PF_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are allocated only by the Sub New below. A record made with New
        ''' D_PF_HEADER() or by default initialization has both left as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The string fields hold decoded values without their padding. AsString pads them back out
        ''' to the layout widths, and a Nothing value is written as spaces.
        ''' </summary>
        Public PfhDiNo As String
        Public PfhCode As String
        Public PfhNo As String
        Public PfhDist As String
        Public PfhTransCode As String
        Public PfhDesc As String
        Public PfhType As String
        ''' <summary>
        ''' The three dates are encoded differently by layout: as unsigned numbers in 8-char fields
        ''' for QDBI, and as COMP in 4-char fields for HP.
        ''' </summary>
        Public PfhDateChanged As DateTime
        Public PfhDateUsed As DateTime
        Public PfhAuditDate As DateTime
        Public PfhAuditId As String
        Public PfhAuditTime As Integer

        ''' <summary>
        ''' This shared scratch buffer is overwritten by every AsString and FromString call on any
        ''' D_PF_HEADER. After a call, it holds the last record converted.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        ''' <summary>
        ''' This is the QDBI counterpart of sHPInt and has the same sharing. GetSize also passes it
        ''' to Marshal.SizeOf.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The argument is never read. A VB structure cannot declare a parameterless Sub New, so
        ''' this overload exists to allocate Tag and ExtraData. FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
        ''' also selects the database layout here. SizeOf on a value uses its type, so the size
        ''' comes from the field declarations alone.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For the QDBI layout: 3+2+6+30+2 chars plus five 8-char fields, each
                    ' marshaled as one ANSI byte per char, gives 83.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' For the HP layout: 2+2+6+2+2+30+2 chars plus five 4-char fields gives 66.
                    ' This matches the padding width used in HPStruct.FromString.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The name is normalized the same way as in GetSize. Any value other than "QDBI",
        ''' including an empty one, takes the HP branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    ' The With block writes straight into the Shared sQDBIInt, so the string
                    ' returned reflects this record only until the next conversion.
                    With sQDBIInt
                        If PfhDiNo IsNot Nothing Then
                            ' Only PfhDiNo is widened here, from 3 padded chars with "0" as the
                            ' fill argument. FromString deflates it back to 2 chars.
                            .PfhDiNo = QSSHPNET.InflateString(PfhDiNo.PadRight(3), 3, "0", False)
                        Else
                            .PfhDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If PfhCode IsNot Nothing Then
                            ' PadRight only lengthens a value: "A" becomes "A " for a width of 2,
                            ' but a value longer than the width is passed through at its full
                            ' length.
                            .PfhCode = QSSHPNET.VBStrToHPStr(PfhCode.PadRight(2), 2)
                        Else
                            .PfhCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PfhNo IsNot Nothing Then
                            .PfhNo = QSSHPNET.VBStrToHPStr(PfhNo.PadRight(6), 6)
                        Else
                            .PfhNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PfhDesc IsNot Nothing Then
                            .PfhDesc = QSSHPNET.VBStrToHPStr(PfhDesc.PadRight(30), 30)
                        Else
                            .PfhDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PfhType IsNot Nothing Then
                            .PfhType = QSSHPNET.VBStrToHPStr(PfhType.PadRight(2), 2)
                        Else
                            .PfhType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Default DateTime values are encoded the same way as any other date,
                        ' since no empty check is made.
                        .PfhDateChanged = QSSHPNET.VBDateToHPUnsignedNum(PfhDateChanged)
                        .PfhDateUsed = QSSHPNET.VBDateToHPUnsignedNum(PfhDateUsed)
                        .PfhAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PfhAuditDate)
                        If PfhAuditId IsNot Nothing Then
                            .PfhAuditId = QSSHPNET.VBStrToHPStr(PfhAuditId.PadRight(8), 8)
                        Else
                            .PfhAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditTime is passed to the encoder with 8 and 0 as its size arguments,
                        ' giving an 8-char unsigned-number field.
                        .PfhAuditTime = QSSHPNET.VarToHPUnsignedNum(PfhAuditTime, 8, 0)
                    End With
                    ' The fields set above fill every part of the QDBI layout. PfhDist and
                    ' PfhTransCode have no slot in it and are not written.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout has slots for all twelve fields, including PfhDist and
                    ' PfhTransCode.
                    With sHPInt
                        If PfhDiNo IsNot Nothing Then
                            ' Unlike the QDBI branch, PfhDiNo is kept at 2 chars here with no
                            ' inflation.
                            .PfhDiNo = QSSHPNET.VBStrToHPStr(PfhDiNo.PadRight(2), 2)
                        Else
                            .PfhDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PfhCode IsNot Nothing Then
                            .PfhCode = QSSHPNET.VBStrToHPStr(PfhCode.PadRight(2), 2)
                        Else
                            .PfhCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PfhNo IsNot Nothing Then
                            .PfhNo = QSSHPNET.VBStrToHPStr(PfhNo.PadRight(6), 6)
                        Else
                            .PfhNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PfhDist IsNot Nothing Then
                            .PfhDist = QSSHPNET.VBStrToHPStr(PfhDist.PadRight(2), 2)
                        Else
                            .PfhDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PfhTransCode IsNot Nothing Then
                            .PfhTransCode = QSSHPNET.VBStrToHPStr(PfhTransCode.PadRight(2), 2)
                        Else
                            .PfhTransCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PfhDesc IsNot Nothing Then
                            .PfhDesc = QSSHPNET.VBStrToHPStr(PfhDesc.PadRight(30), 30)
                        Else
                            .PfhDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PfhType IsNot Nothing Then
                            .PfhType = QSSHPNET.VBStrToHPStr(PfhType.PadRight(2), 2)
                        Else
                            .PfhType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' COMP encodings fit each date into the 4-char slots of HPStruct.
                        .PfhDateChanged = QSSHPNET.VBDateToCOMP(PfhDateChanged)
                        .PfhDateUsed = QSSHPNET.VBDateToCOMP(PfhDateUsed)
                        .PfhAuditDate = QSSHPNET.VBDateToCOMP(PfhAuditDate)
                        If PfhAuditId IsNot Nothing Then
                            ' The audit id is padded to 4 here, compared with 8 in the QDBI
                            ' branch, matching the 4-char PfhAuditId slot of HPStruct.
                            .PfhAuditId = QSSHPNET.VBStrToHPStr(PfhAuditId.PadRight(4), 4)
                        Else
                            .PfhAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The same 8, 0 arguments as the QDBI branch are used, but the encoding is
                        ' COMP into a 4-char slot.
                        .PfhAuditTime = QSSHPNET.VarToCOMP(PfhAuditTime, 8, 0)
                    End With
                    ' The result is 66 chars long, with one char per marshaled byte.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' This method never reads the instance's fields. It builds and returns a new record, so
        ''' the record it is called on stays unchanged apart from the shared scratch buffers.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PF_HEADER
            Try
                ' Using the one-argument constructor gives the result a fresh Tag and an empty
                ' ExtraData. IsDirty starts False.
                Dim rec As D_PF_HEADER = New D_PF_HEADER(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout replaces the shared scratch value before any field is
                    ' decoded.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' This reverses the 3-char inflation done in AsString, giving back a 2-char
                    ' value.
                    rec.PfhDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PfhDiNo), 2, "0", True)
                    rec.PfhCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhCode))
                    rec.PfhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhNo))
                    ' The QDBI layout has no Dist or TransCode slots. These two lines fill PfhDist
                    ' from the PfhDiNo chars and PfhTransCode from the PfhCode chars.
                    rec.PfhDist = QSSHPNET.DeflateString(New String(sQDBIInt.PfhDiNo), 2, "0", True)
                    rec.PfhTransCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhCode))
                    rec.PfhDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhDesc))
                    rec.PfhType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhType))
                    rec.PfhDateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PfhDateChanged))
                    rec.PfhDateUsed = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PfhDateUsed))
                    rec.PfhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PfhAuditDate))
                    rec.PfhAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PfhAuditId))
                    ' CInt throws if the decoded value is outside the Integer range. The Catch
                    ' below reports that like any other failure.
                    rec.PfhAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PfhAuditTime), 0))
                Else
                    ' The HP branch decodes each slot into the field of the same name.
                    sHPInt = sHPInt.FromString(str)
                    rec.PfhDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhDiNo))
                    rec.PfhCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhCode))
                    rec.PfhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhNo))
                    rec.PfhDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhDist))
                    rec.PfhTransCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhTransCode))
                    rec.PfhDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhDesc))
                    rec.PfhType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhType))
                    rec.PfhDateChanged = QSSHPNET.COMPToVBDate(New String(sHPInt.PfhDateChanged))
                    rec.PfhDateUsed = QSSHPNET.COMPToVBDate(New String(sHPInt.PfhDateUsed))
                    rec.PfhAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PfhAuditDate))
                    rec.PfhAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PfhAuditId))
                    ' COMPToVar is given 0 as its second argument here, mirroring the 0 passed to
                    ' VarToCOMP in AsString.
                    rec.PfhAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.PfhAuditTime), 0))
                End If
                Return rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                    ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The result is always this record's own AsString for the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned value is a new boxed D_PF_HEADER from FromString. This instance is left as
        ''' it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The default sequential layout with ANSI chars marshals each Char array as one byte per
        ''' element, so the SizeConst values add up to the 66-byte record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PfhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhTransCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PfhDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PfhDateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PfhDateUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PfhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PfhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PfhAuditTime() As Char

            Friend Function AsString() As String
                Try
                    ' The size comes from the type's declarations, so it is 66 whatever the arrays
                    ' currently hold.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' Unmanaged memory is needed because StructureToPtr writes the marshaled form
                    ' there. The Finally block releases it even if the marshal or copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one char, so the string length equals the 66-byte record
                    ' size.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' str is copied as ANSI bytes, one per char, and the struct is read from the start of
            ''' that buffer. A shorter string is padded with spaces to the 66-char record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' A string that is already 66 chars or longer is not changed. PtrToStructure
                    ' reads only the first 66 bytes of the ANSI buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Passing Me.GetType() gives the HPStruct layout, and the CType unboxes the
                    ' copy that PtrToStructure returns.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps bytes 0 to 127 directly. For 128 to 255 it goes through the current ANSI
            ''' code page, which pairs with the ANSI conversion in FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This size is used only when the input is Nothing. In that case the result is
                    ' 66 spaces, the width of an empty HP record.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 gives two bytes per char. For example, a 66-char record would become
                    ' 132 bytes, not the 66 used by the marshaled layout.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_HEADER.  message>" +
                        ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI structure is used for retrieving data from the datbase.  QDBI stands
        ''' for "TELTANOR Database Interface".
        ''' </summary>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The fields sum to 83 chars: PfhDiNo is 3 wide, there are no Dist or TransCode slots,
            ''' and the three dates, audit id and audit time each take 8 chars, where HPStruct gives
            ''' them 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PfhDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PfhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PfhDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PfhType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PfhDateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PfhDateUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PfhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PfhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PfhAuditTime() As Char
        End Structure
    End Structure
End Class
