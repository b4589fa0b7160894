' Converts a PHST_M_DI_FORMAT record between its public string fields and a fixed-width text
' record in one of two layouts, picked per call by a format name: "QDBI" or, for any other name,
' the HP layout. AsString copies each field into the matching private layout buffer, sQDBIInt or
' sHPInt, padding it to that layout's width or blanking it, and asks the buffer for its text.
' FromString goes the other way: it parses into the same buffer and converts each char array back
' into a new PHST_M_DI_FORMAT. Both layouts keep one field order but differ in widths: DiNo is 2
' or 3, audit ids 4 or 8, and audit dates and times 4 or 8 characters. ObjectToString and
' StringToObject forward to these two, and each shown method reports a failure with a message box
' and then an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PHST_M_DI_FORMAT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "Implementation of IMasterfileRetriever"

        ''' <summary>
        ''' Writes every field of the chosen layout buffer before serializing it, so the output
        ''' depends only on this instance's current values and not on earlier calls. A Nothing
        ''' string field becomes blanks of its width, e.g. a null FormatName becomes 30 spaces.
        ''' PadRight only lengthens, so a value longer than its width reaches the conversion call
        ''' unchanged.
        ''' </summary>
        Public Shadows Function AsString(ByVal DataFormatString As String) As String _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DataFormat As String
            ' Case and surrounding blanks are ignored, so " qdbi " selects the QDBI layout; any
            ' other value selects the HP layout.
            DataFormat = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try

                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' DiNo is the one field that goes through InflateString with a "0"
                            ' fill rather than VBStrToHPStr. It is three wide here against two in
                            ' the HP layout, and FromString reads it back through DeflateString
                            ' with a width of 2.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else : .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If FormatId IsNot Nothing Then
                            .FormatId = QSSHPNET.VBStrToHPStr(FormatId.PadRight(6), 6)
                        Else : .FormatId = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If FormatName IsNot Nothing Then
                            .FormatName = QSSHPNET.VBStrToHPStr(FormatName.PadRight(30), 30)
                        Else : .FormatName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If ReportSize IsNot Nothing Then
                            .ReportSize = QSSHPNET.VBStrToHPStr(ReportSize.PadRight(1), 1)
                        Else : .ReportSize = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If ReportType IsNot Nothing Then
                            .ReportType = QSSHPNET.VBStrToHPStr(ReportType.PadRight(1), 1)
                        Else : .ReportType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If ActiveFlag IsNot Nothing Then
                            .ActiveFlag = QSSHPNET.VBStrToHPStr(ActiveFlag.PadRight(1), 1)
                        Else : .ActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RfuFlag IsNot Nothing Then
                            .RfuFlag = QSSHPNET.VBStrToHPStr(RfuFlag.PadRight(1), 1)
                        Else : .RfuFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If AuditAddId IsNot Nothing Then
                            ' Audit ids take 8 characters in this layout but only 4 in the HP one.
                            .AuditAddId = QSSHPNET.VBStrToHPStr(AuditAddId.PadRight(8), 8)
                        Else : .AuditAddId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Dates and times get no Nothing check and go straight to the
                        ' unsigned-number converters, which fill the 8-character date and time
                        ' fields of this layout.
                        .AuditAddDate = QSSHPNET.VBDateToHPUnsignedNum(AuditAddDate)
                        .AuditAddTime = QSSHPNET.VarToHPUnsignedNum(AuditAddTime, 8, 0)
                        If AuditChangeId IsNot Nothing Then
                            .AuditChangeId = QSSHPNET.VBStrToHPStr(AuditChangeId.PadRight(8), 8)
                        Else : .AuditChangeId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditChangeDate = QSSHPNET.VBDateToHPUnsignedNum(AuditChangeDate)
                        .AuditChangeTime = QSSHPNET.VarToHPUnsignedNum(AuditChangeTime, 8, 0)
                    End With
                    ' The text comes from the buffer just filled, so its length follows the
                    ' QDBIStruct sizeconst values, 91 in total.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' The caller gets a new ApplicationException carrying the original message and
                    ' stack trace only as text; the original exception is not attached as its
                    ' InnerException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            ' The HP branch mirrors the QDBI one field for field, but DiNo is two
                            ' wide and is converted like the other strings.
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else : .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If FormatId IsNot Nothing Then
                            .FormatId = QSSHPNET.VBStrToHPStr(FormatId.PadRight(6), 6)
                        Else : .FormatId = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If FormatName IsNot Nothing Then
                            .FormatName = QSSHPNET.VBStrToHPStr(FormatName.PadRight(30), 30)
                        Else : .FormatName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If ReportSize IsNot Nothing Then
                            .ReportSize = QSSHPNET.VBStrToHPStr(ReportSize.PadRight(1), 1)
                        Else : .ReportSize = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If ReportType IsNot Nothing Then
                            .ReportType = QSSHPNET.VBStrToHPStr(ReportType.PadRight(1), 1)
                        Else : .ReportType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If ActiveFlag IsNot Nothing Then
                            .ActiveFlag = QSSHPNET.VBStrToHPStr(ActiveFlag.PadRight(1), 1)
                        Else : .ActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RfuFlag IsNot Nothing Then
                            .RfuFlag = QSSHPNET.VBStrToHPStr(RfuFlag.PadRight(1), 1)
                        Else : .RfuFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If AuditAddId IsNot Nothing Then
                            ' The HP audit ids are half the QDBI width: 4 characters instead of 8.
                            .AuditAddId = QSSHPNET.VBStrToHPStr(AuditAddId.PadRight(4), 4)
                        Else : .AuditAddId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' HP dates and times use the COMP converters and fill 4-character fields,
                        ' against 8 in the QDBI layout.
                        .AuditAddDate = QSSHPNET.VBDateToCOMP(AuditAddDate)
                        .AuditAddTime = QSSHPNET.VarToCOMP(AuditAddTime, 8, 0)
                        If AuditChangeId IsNot Nothing Then
                            .AuditChangeId = QSSHPNET.VBStrToHPStr(AuditChangeId.PadRight(4), 4)
                        Else : .AuditChangeId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditChangeDate = QSSHPNET.VBDateToCOMP(AuditChangeDate)
                        .AuditChangeTime = QSSHPNET.VarToCOMP(AuditChangeTime, 8, 0)
                    End With
                    ' HPStruct.AsString marshals the filled buffer into 66 bytes and returns one
                    ' character per byte.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new record built from str and leaves this instance's public fields as they
        ''' were. Only the private layout buffer is replaced by the parse.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As PHST_M_DI_FORMAT _

            Try
                Dim rtn As New PHST_M_DI_FORMAT
                Dim DataFormat As String
                DataFormat = Trim(UCase(DataFormatString))
                If DataFormat = "QDBI" Then
                    ' The parse overwrites the shared buffer, but any later AsString rewrites
                    ' every field of it, so nothing carries over between calls.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString with width 2 and a "0" fill is the counterpart of the
                    ' three-wide InflateString used when writing.
                    rtn.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
                    rtn.FormatId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FormatId))
                    rtn.FormatName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FormatName))
                    rtn.ReportSize = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReportSize))
                    rtn.ReportType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReportType))
                    rtn.ActiveFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ActiveFlag))
                    rtn.RfuFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RfuFlag))
                    rtn.AuditAddId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditAddId))
                    rtn.AuditAddDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditAddDate))
                    rtn.AuditAddTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditAddTime), 0)
                    rtn.AuditChangeId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditChangeId))
                    rtn.AuditChangeDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditChangeDate))
                    rtn.AuditChangeTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditChangeTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    ' Each char array is wrapped in New String and passed to the inverse of the
                    ' converter AsString used for that field, e.g. COMPToVBDate for dates written
                    ' by VBDateToCOMP.
                    rtn.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    rtn.FormatId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FormatId))
                    rtn.FormatName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FormatName))
                    rtn.ReportSize = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReportSize))
                    rtn.ReportType = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReportType))
                    rtn.ActiveFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ActiveFlag))
                    rtn.RfuFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RfuFlag))
                    rtn.AuditAddId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditAddId))
                    rtn.AuditAddDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditAddDate))
                    rtn.AuditAddTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditAddTime), 0)
                    rtn.AuditChangeId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditChangeId))
                    rtn.AuditChangeDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditChangeDate))
                    rtn.AuditChangeTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditChangeTime), 0)
                End If
                Return rtn
            Catch ex As Exception
                ' Builds the same text as the other handlers, but takes the class and structure
                ' names from GetType rather than literals.
                MsgBox("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & Me.GetType.Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & Me.GetType.Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#End Region 'Implementation of IMasterfileRetriever

        ''' <summary>
        ''' Serializes this instance through AsString, so the result equals calling
        ''' AsString(DataFormatString) directly.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly parsed record from FromString as the interface type; this instance's
        ''' public fields are not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP record layout: each field is a char array marshalled inline with the given count, in
        ''' declaration order. The sizeconst values add up to 66 and must agree with the widths
        ''' passed in AsString and with the padding in FromString.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend FormatId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend FormatName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ReportSize() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ReportType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ActiveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RfuFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditAddId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditAddDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditAddTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditChangeId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditChangeDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditChangeTime() As Char

            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the unmanaged record length, 66 single-byte characters
                    ' here. That length sizes both the managed byte array and the unmanaged block.
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim theArray(Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        ' StructureToPtr writes each char array into its fixed slot of the block,
                        ' so the arrays must already hold their padded values. The copy then
                        ' brings the bytes back into theArray.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, theArray, 0, arraySize)
                    Finally
                        ' Freeing in Finally releases the block even when marshalling or copying
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns the 66 raw bytes into a 66-character string, one
                    ' character per byte.
                    Return ByteArrayToString(theArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' The record length here decides how far a short input is padded before
                    ' parsing.
                    Dim newSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied to unmanaged memory as ANSI bytes and the record is
                    ' read from there, so a shorter str is first padded with spaces to a full record
                    ' of single-byte characters: 66 for this layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(newSize)))
                    ' PtrToStructure reads exactly SizeOf bytes from the block, so characters
                    ' after the 66th are ignored and each field gets its fixed slice.
                    Dim rtn As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rtn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As [Byte]()) As String
                Try
                    ' A Nothing array yields a blank record of the HP length, 66 spaces, rather
                    ' than an empty string.
                    Dim newSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), newSize)
                    End If
                    Dim tmp As String = ""
                    ' Strings are concatenated one byte at a time, building one character for each
                    ' byte in order.
                    For Each by As [Byte] In byteArray
                        ' Chr maps each byte through the current ANSI code page, so bytes above
                        ' 127 come out as whatever that code page assigns.
                        tmp = String.Concat(tmp, Chr(by).ToString())
                    Next by
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Unlike ByteArrayToString, this encodes UTF-16 little-endian with two bytes per
            ''' character, e.g. "AB" gives 4 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The QDBI layout keeps the HP field order with a wider DiNo and wider audit fields;
            ''' its sizeconst values add up to 91 and must agree with the widths used in AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend FormatId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend FormatName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ReportSize() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ReportType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ActiveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RfuFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditAddId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditAddDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditAddTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditChangeId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditChangeDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditChangeTime() As Char
        End Structure 'QDBIStruct

    End Structure 'PHST_M_DI_FORMAT

End Class 'PERPAY
