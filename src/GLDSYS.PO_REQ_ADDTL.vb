' Converts PO_REQ_ADDTL records between fixed-width text and field values in one of two layouts,
' QDBI or HP. The layout is chosen by a format name that is trimmed and upper-cased, and every
' name other than QDBI is treated as HP. FromString hands the text to the matching nested
' structure, whose own FromString marshals it into fixed-size character arrays, and then converts
' each array into a field of a new record. StringToObject routes the interface call through
' FromString, and ObjectToString routes it through AsString. Each parse stores its layout in the
' shared sQDBIInt or sHPInt before reading it, so that shared value is replaced on every call.
Option Strict Off
Imports TELTANOR.Utilities
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Messaging
Imports TELTANOR.QCS20
Imports TELTANOR.DataSources
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data.SqlClient

Partial Public Class GLDSYS
    Partial Public Structure PO_REQ_ADDTL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '_______________________________________________
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_ADDTL
            Try
                ' NewRecord is built apart from this instance, so this instance's own fields are
                ' neither read nor changed; only the shared parse buffer is.
                Dim NewRecord As New PO_REQ_ADDTL(Nothing)
                ' Only a trimmed, upper-cased match takes the first branch: " qdbi " matches,
                ' while "HP", an empty string or a misspelling falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is written back into the shared sQDBIInt before its
                        ' arrays are read, so after the call that field holds the last record
                        ' parsed.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI district is three characters wide against two in the HP layout,
                        ' and it goes through DeflateString with 2 and "0" instead of the plain
                        ' HPStrToVBStr that the HP branch uses.
                        NewRecord.GlplRefDist = DeflateString(New String(sQDBIInt.GlplRefDist), 2, "0", True)
                        ' The QDBI year is four characters wide against two in the HP layout, and
                        ' it is decoded by QDBIYearToVBStr with "XX" instead of being copied as
                        ' text.
                        NewRecord.GlplRefYear = QDBIYearToVBStr(New String(sQDBIInt.GlplRefYear), "XX")
                        NewRecord.GlplNo = HPStrToVBStr(New String(sQDBIInt.GlplNo))
                        ' GlplDateRequired here is eight characters decoded as an unsigned number,
                        ' whereas the HP branch reads a four-character field with COMPToVBDate.
                        NewRecord.GlplDateRequired = HPUnsignedNumToVBDate(New String(sQDBIInt.GlplDateRequired))
                        NewRecord.GlplMultiDateFlag = HPStrToVBStr(New String(sQDBIInt.GlplMultiDateFlag))
                        NewRecord.GlplEmergency = HPStrToVBStr(New String(sQDBIInt.GlplEmergency))
                        NewRecord.GlplExtraCopy = HPStrToVBStr(New String(sQDBIInt.GlplExtraCopy))
                        NewRecord.GlplTerms = HPStrToVBStr(New String(sQDBIInt.GlplTerms))
                        NewRecord.GlplFob = HPStrToVBStr(New String(sQDBIInt.GlplFob))
                        NewRecord.GlplGroup = HPStrToVBStr(New String(sQDBIInt.GlplGroup))
                        NewRecord.GlplUser = HPStrToVBStr(New String(sQDBIInt.GlplUser))
                        NewRecord.GlplVendorPerf = HPStrToVBStr(New String(sQDBIInt.GlplVendorPerf))
                        NewRecord.GlplMiscDate = HPUnsignedNumToVBDate(New String(sQDBIInt.GlplMiscDate))
                        NewRecord.GlplMisc = HPStrToVBStr(New String(sQDBIInt.GlplMisc))
                        NewRecord.GlplRfu = HPStrToVBStr(New String(sQDBIInt.GlplRfu))
                        NewRecord.GlplAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.GlplAuditDate))
                        NewRecord.GlplAuditId = HPStrToVBStr(New String(sQDBIInt.GlplAuditId))
                        ' The audit fields exist only in the QDBI layout. CInt raises
                        ' OverflowException for a value outside Integer range, and the Catch below
                        ' turns that into an ApplicationException.
                        NewRecord.GlplAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.GlplAuditTime), 0))
                    Case Else
                        ' The HP layout has no audit fields, so this branch leaves NewRecord's
                        ' GlplAuditDate, GlplAuditId and GlplAuditTime as the constructor left
                        ' them.
                        sHPInt = sHPInt.FromString(str)
                        NewRecord.GlplRefDist = HPStrToVBStr(New String(sHPInt.GlplRefDist))
                        NewRecord.GlplRefYear = HPStrToVBStr(New String(sHPInt.GlplRefYear))
                        NewRecord.GlplNo = HPStrToVBStr(New String(sHPInt.GlplNo))
                        ' Only GlplDateRequired changes its decoding between layouts; GlplMiscDate
                        ' is eight characters read with HPUnsignedNumToVBDate in both branches.
                        NewRecord.GlplDateRequired = COMPToVBDate(New String(sHPInt.GlplDateRequired))
                        NewRecord.GlplMultiDateFlag = HPStrToVBStr(New String(sHPInt.GlplMultiDateFlag))
                        NewRecord.GlplEmergency = HPStrToVBStr(New String(sHPInt.GlplEmergency))
                        NewRecord.GlplExtraCopy = HPStrToVBStr(New String(sHPInt.GlplExtraCopy))
                        NewRecord.GlplTerms = HPStrToVBStr(New String(sHPInt.GlplTerms))
                        NewRecord.GlplFob = HPStrToVBStr(New String(sHPInt.GlplFob))
                        NewRecord.GlplGroup = HPStrToVBStr(New String(sHPInt.GlplGroup))
                        NewRecord.GlplUser = HPStrToVBStr(New String(sHPInt.GlplUser))
                        NewRecord.GlplVendorPerf = HPStrToVBStr(New String(sHPInt.GlplVendorPerf))
                        NewRecord.GlplMiscDate = HPUnsignedNumToVBDate(New String(sHPInt.GlplMiscDate))
                        NewRecord.GlplMisc = HPStrToVBStr(New String(sHPInt.GlplMisc))
                        NewRecord.GlplRfu = HPStrToVBStr(New String(sHPInt.GlplRfu))
                End Select
                Return NewRecord
            Catch err As Exception
                ' Any failure is first shown in a blocking message box and then rethrown as an
                ' ApplicationException whose text carries the original message and stack trace;
                ' the original exception is not attached as its InnerException.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
            End Try
        End Function
        '_______________________________________________
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The format name passes through unchanged, so the same trimming and QDBI-or-HP choice
            ' applies when writing as when reading through StringToObject.
            Return AsString(DataFormatString)
        End Function
        '_______________________________________________
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns a new record built from the text and leaves this instance as it was, so
            ' callers must use the returned value.
            Return FromString(str, DataFormatString)
        End Function
        '_______________________________________________
        ''' <summary>
        ''' HP record layout: 15 fields, 100 characters in all. Fields are marshalled in declaration
        ''' order and PtrToStructure reads them in sequence. Changing a SizeConst or the order moves
        ''' every later field and changes the record length.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend GlplNo() As Char
            ''' <summary>
            ''' GlplDateRequired is four characters here, and GlplRefDist and GlplRefYear are two
            ''' each, against 8, 3 and 4 in QDBIStruct; every field after them therefore sits at a
            ''' different offset in the two layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplDateRequired() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplMultiDateFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplEmergency() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplExtraCopy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend GlplTerms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend GlplFob() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend GlplGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplVendorPerf() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplMiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplMisc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplRfu() As Char

            '_______________________________________________
            Friend Function AsString() As String
                Try
                    ' The buffer and the output are sized from the marshalled size, so the output
                    ' length is fixed by the SizeConst values and not by how many characters the
                    ' arrays hold.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr
                    pStr = Marshal.AllocHGlobal(structSize)
                    Try
                        ' StructureToPtr writes each character array at its declared offset, and
                        ' Marshal.Copy then pulls the whole record back out as bytes.
                        Marshal.StructureToPtr(Me, pStr, True)
                        Marshal.Copy(pStr, byteArray, 0, structSize)
                    Finally
                        ' Finally frees the unmanaged buffer even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(pStr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch err As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
            '_______________________________________________
            Friend Function FromString(ByVal str As String) As HPStruct
                ' str shorter than a full record is padded with spaces. StringToHGlobalAnsi copies it one byte per
                ' character in the system ANSI code page, and PtrToStructure then reads
                ' Marshal.SizeOf(Me) bytes from that copy. Characters outside that code page do
                ' not come back unchanged.
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(structSize))
                    ' PtrToStructure reads only the first structSize bytes, so text past the end
                    ' of the record is ignored. Its Object result is assigned to HPStruct without
                    ' a cast, which Option Strict Off permits.
                    Dim functionReturnValue As HPStruct = Marshal.PtrToStructure(pStr, Me.[GetType]())
                    Marshal.FreeHGlobal(pStr)
                    Return functionReturnValue
                Catch err As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
            '_______________________________________________
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' reqLen is used only when the array is Nothing.
                    Dim reqLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields reqLen spaces, 100 for the HP layout. Space(1) is
                        ' a one-character string that Option Strict Off narrows to the Char this
                        ' String constructor expects.
                        Return New [String](Microsoft.VisualBasic.Space(1), reqLen)
                    End If
                    Dim ToReturn As New System.Text.StringBuilder
                    For i As Integer = 0 To byteArray.Length - 1
                        ' Chr turns each byte into exactly one character, so the result has as
                        ' many characters as the array has bytes; values above 127 are mapped
                        ' through the current thread's code page.
                        ToReturn.Append(Microsoft.VisualBasic.Chr(byteArray(i)))
                    Next
                    Return ToReturn.ToString
                Catch err As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function

            '_______________________________________________
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding yields two little-endian bytes per character, so a
                    ' 100-character string becomes 200 bytes rather than one byte per character as
                    ' in the marshalling methods.
                    Dim enc As New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch err As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
             '_______________________________________________
        End Structure '(HPStruct)
        ''' <summary>
        ''' QDBI record layout with the same fields in the same order as HPStruct. GlplRefDist,
        ''' GlplRefYear and GlplDateRequired are widened to 3, 4 and 8 characters, and three
        ''' 8-character audit fields are appended, for 131 characters in all. As in HPStruct, the
        ''' order and the SizeConst values set every offset; for example, GlplNo starts at offset 7
        ''' here against offset 4 in the HP layout.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend GlplRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend GlplNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplDateRequired() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplMultiDateFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplEmergency() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlplExtraCopy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend GlplTerms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend GlplFob() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend GlplGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplUser() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplVendorPerf() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplMiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplMisc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend GlplRfu() As Char
            ''' <summary>
            ''' The three audit fields fill offsets 107 to 130, after GlplRfu ends, and are read by
            ''' the QDBI branch of PO_REQ_ADDTL.FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlplAuditTime() As Char

            '_______________________________________________
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' This takes the same steps as HPStruct.AsString, but the buffer, and so the
                    ' returned string, is 131 characters for this layout.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr
                    pStr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, pStr, True)
                        Marshal.Copy(pStr, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(pStr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch err As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
            '_______________________________________________
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Same as HPStruct.FromString: str shorter than the QDBI record is padded with spaces.
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(structSize))
                    ' A 100-character HP record passed here is padded with 31 spaces, so its text
                    ' is split at QDBI offsets and the audit arrays come back as blanks.
                    Dim functionReturnValue As QDBIStruct = Marshal.PtrToStructure(pStr, Me.[GetType]())
                    Marshal.FreeHGlobal(pStr)
                    Return functionReturnValue
                Catch err As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
            '_______________________________________________
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' reqLen comes from the shared QDBI layout, so a Nothing array yields 131
                    ' spaces instead of the 100 the HP version returns.
                    Dim reqLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](Microsoft.VisualBasic.Space(1), reqLen)
                    End If
                    Dim ToReturn As New System.Text.StringBuilder
                    For i As Integer = 0 To byteArray.Length - 1
                        ToReturn.Append(Microsoft.VisualBasic.Chr(byteArray(i)))
                    Next
                    Return ToReturn.ToString
                Catch err As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function

            '_______________________________________________
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' At two bytes per character, a 131-character QDBI record would encode to 262
                    ' bytes.
                    StringToByteArray = enc.GetBytes(str)
                Catch err As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & (err.Message.ToString + ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End Function
             '_______________________________________________
        End Structure '(QDBIStruct)
    End Structure '(PO_REQ_ADDTL)
End Class '(GLDSYS)
