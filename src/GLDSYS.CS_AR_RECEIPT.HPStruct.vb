' Parses fixed-width receipt record strings into CS_AR_RECEIPT values using one of two character
' layouts chosen by a format name: "QDBI" selects QDBIStruct, and any other name selects HPStruct.
' Each nested layout maps a string onto its Char-array fields by marshaling it through unmanaged
' memory (FromString). It can also turn itself back into a string with one character per byte
' (AsString). The public FromString stores the parsed layout in sQDBIInt or sHPInt, then passes
' each raw field through a QSSHPNET converter into the receipt's typed members. The
' IMasterfileRetriever methods forward to AsString and FromString with the same format name.
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure CS_AR_RECEIPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Each Char array is marshaled inline as SizeConst one-byte characters, so declaration
        ''' order and sizes fix the character offsets of a record. For example, CsrNo occupies
        ''' positions 4 to 9 (zero-based), after the two 2-character fields.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend CsrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend CsrRcptNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrDateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrPostType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend CsrCheckNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend CsrDescRcpt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAwaitDepObj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrPostAwaitDep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrAddlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend CsrAcctclass() As Char
            ''' <summary>
            ''' Eight characters in this layout; the HP branch of the public FromString decodes it
            ''' with COMP3ToVar, passing 13 and 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend CsrGlAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrReconAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend CsrReconAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrAuditTime() As Char
            ''' <summary>
            ''' The 50-character filler brings the layout to its full 296 characters, and the HP
            ''' branch copies its text into CsrFiller.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CsrFiller() As Char
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) boxes the structure and returns its unmanaged byte width,
                    ' which is 296 here because each Char element takes one byte under the
                    ' structure's default ANSI character set.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' The inner Try/Finally frees the unmanaged block even when StructureToPtr or
                    ' Copy throws; the outer handler then reports the error.
                    Try
                        ' Fields are written in declaration order, so the byte offsets follow the
                        ' field list above.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the result has exactly size characters
                    ' (296 here), matching what the positional FromString reads back.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every failure is shown in a message box and then rethrown as
                    ' ApplicationException, with the original message and stack trace embedded in
                    ' its text. The original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString


            ''' <summary>
            ''' PtrToStructure reads the full layout width, 296 characters, from the ANSI copy of
            ''' str, so a shorter str is first padded with spaces to that length. Fields are
            ''' taken by position only, so one missing or extra character shifts every later
            ''' field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A Nothing str is passed on unpadded. Longer strings are not cut, but
                    ' PtrToStructure reads only size bytes, so characters past the layout width
                    ' are ignored. The zero byte that StringToHGlobalAnsi appends lands after the
                    ' last field once the string is padded.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a fresh HPStruct from the block; Me supplies only the
                    ' type and width, and its own field values are not read.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString( _
                    ByVal byteArray() As [Byte]) As String

                Try
                    ' sHPInt is used only for its width.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of 296 spaces instead of an error.
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)

                    Dim stringBuilder As New StringBuilder()
                    For Each b As [Byte] In byteArray
                        ' Chr maps each byte through the current ANSI code page, so bytes 0 to 127
                        ' come back as the same character codes, while higher values depend on
                        ' that code page.
                        stringBuilder.Append(Chr(b))
                    Next
                    Return stringBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' UnicodeEncoding produces little-endian UTF-16, two bytes per character, so a
            ''' 296-character record becomes 592 bytes rather than the one byte per character used
            ''' by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As [Byte]()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' This layout is selected by the QDBI format name and is 311 characters wide. Compared
        ''' with HPStruct, its district, year, date, amount, account-class and audit fields are
        ''' wider. It has no CsrDiNo, CsrYrNo, CsrAddlFlag or CsrFiller, and it carries a
        ''' CsrApprovedFlag instead.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets differ from HPStruct from the first field on: CsrRefDist takes 3 characters
            ''' and CsrRefYear 4, so CsrNo starts at position 7 rather than 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend CsrRefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CsrRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend CsrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend CsrRcptNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CsrSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrDateEnt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrPostType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend CsrCheckNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend CsrDescRcpt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAwaitDepObj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrPostAwaitDep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend CsrApprovedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CsrAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend CsrAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CsrGlAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend CsrReconAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CsrReconAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAuditId() As Char
            ''' <summary>
            ''' Last field; there is no filler, so the record ends at character 311.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CsrAuditTime() As Char
            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString and yields 311 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString

            ''' <summary>
            ''' A shorter str is padded with spaces to the QDBI width of 311 characters; fields are
            ''' taken by position.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Nothing and over-long strings behave as in HPStruct.FromString, with 311 as
                    ' the width.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString( _
                    ByVal byteArray() As [Byte]) As String
                Try
                    ' The width comes from sQDBIInt, so a Nothing array gives 311 spaces rather
                    ' than the 296 of the HP layout.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)

                    Dim stringBuilder As New StringBuilder()
                    For Each b As [Byte] In byteArray
                        stringBuilder.Append(Chr(b))
                    Next
                    Return stringBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function StringToByteArray(ByVal str As String) As [Byte]()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Converts one record string into a new CS_AR_RECEIPT, choosing the layout from
        ''' DataFormatString and decoding each field that the layout holds.
        ''' </summary>
        Public Function FromString(ByVal str As String,ByVal DataFormatString As String) As CS_AR_RECEIPT
            Try
                ' Fields that the chosen branch does not assign keep the values given by the
                ' one-argument constructor called with Nothing.
                Dim CS_AR_RECEIPTInst As New CS_AR_RECEIPT(Nothing)

                ' Trim and UCase make the match ignore case and surrounding spaces: " qdbi "
                ' becomes "QDBI" and takes the QDBI branch, while "HP", an empty string or any
                ' other text goes to Case Else and the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' The parsed layout replaces the contents of sQDBIInt, and the assignments
                        ' below read from it; calling FromString on the old value only borrows its
                        ' type and width.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With CS_AR_RECEIPTInst
                            ' Each raw field becomes a string through New String and then goes
                            ' through a QSSHPNET converter. The 3-character district passes
                            ' through DeflateString with width 2 and fill "0", and 2 is the width
                            ' of HPStruct's CsrRefDist.
                            .CsrRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.CsrRefDist), 2, "0", True)
                            .CsrRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.CsrRefYear), "XX")
                            .CsrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrNo))
                            ' The QDBI layout has no district or year number of its own, so
                            ' CsrDiNo and CsrYrNo are computed from CsrRefDist and CsrRefYear with
                            ' the same calls used for those two fields.
                            .CsrDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.CsrRefDist), 2, "0", True)
                            .CsrYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.CsrRefYear), "XX")
                            .CsrRcptNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrRcptNo))
                            .CsrSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrSeqNo))
                            ' QDBI dates are 8 characters wide and are decoded with
                            ' HPUnsignedNumToVBDate, whereas the HP branch reads 4-character dates
                            ' with COMPToVBDate.
                            .CsrDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CsrDate))
                            .CsrDateEnt = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CsrDateEnt))
                            .CsrType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrType))
                            .CsrPostType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrPostType))
                            .CsrCheckNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrCheckNo))
                            .CsrDescRcpt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrDescRcpt))
                            .CsrAwaitDepObj = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrAwaitDepObj))
                            .CsrPostAwaitDep = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrPostAwaitDep))
                            .CsrAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrAcctclass))
                            ' The 16-character QDBI amounts are decoded by QDBISignedNumToVar with
                            ' 2, unlike the 8-character COMP3ToVar decoding in the HP branch.
                            .CsrAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CsrAmount), 2)
                            .CsrGlAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrGlAcctclass))
                            .CsrReconAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CsrReconAmount), 2)
                            .CsrReconAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrReconAcctclass))
                            .CsrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CsrAuditDate))
                            .CsrAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrAuditId))
                            ' Audit time is decoded by HPUnsignedNumToVar with 0 over 8 characters
                            ' here, and by COMPToVar with 0 over 4 characters in the HP branch.
                            .CsrAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CsrAuditTime), 0)
                            ' Only this branch sets CsrApprovedFlag; CsrAddlFlag and CsrFiller are
                            ' not assigned here.
                            .CsrApprovedFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CsrApprovedFlag))
                        End With
                    Case Else
                        ' The newly parsed HP layout overwrites sHPInt, and every field below is
                        ' read from it.
                        sHPInt = sHPInt.FromString(str)
                        With CS_AR_RECEIPTInst
                            .CsrRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrRefDist))
                            .CsrRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrRefYear))
                            .CsrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrNo))
                            .CsrDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrDiNo))
                            .CsrYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrYrNo))
                            .CsrRcptNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrRcptNo))
                            .CsrSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrSeqNo))
                            .CsrDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CsrDate))
                            .CsrDateEnt = QSSHPNET.COMPToVBDate(New String(sHPInt.CsrDateEnt))
                            .CsrType = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrType))
                            .CsrPostType = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrPostType))
                            .CsrCheckNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrCheckNo))
                            .CsrDescRcpt = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrDescRcpt))
                            .CsrAwaitDepObj = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrAwaitDepObj))
                            .CsrPostAwaitDep = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrPostAwaitDep))
                            ' CsrAddlFlag and CsrFiller exist only in the HP layout, and this is
                            ' the only branch that sets them.
                            .CsrAddlFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrAddlFlag))
                            .CsrAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrAcctclass))
                            .CsrAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.CsrAmount), 13, 2)
                            .CsrGlAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrGlAcctclass))
                            .CsrReconAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.CsrReconAmount), 13, 2)
                            .CsrReconAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrReconAcctclass))
                            .CsrAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CsrAuditDate))
                            .CsrAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrAuditId))
                            .CsrAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.CsrAuditTime), 0)
                            .CsrFiller = QSSHPNET.HPStrToVBStr(New String(sHPInt.CsrFiller))
                        End With
                End Select
                ' The result is the new instance; this method assigns none of the receipt fields
                ' of Me.
                FromString = CS_AR_RECEIPTInst
            Catch ex As Exception
                ' Errors already reported by a nested FromString arrive here as
                ' ApplicationException, so they are shown in a second message box and wrapped a
                ' second time.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Formats this instance through AsString with the given format name; the obj argument is
        ''' not read, so the text describes the receiver.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new receipt from the public FromString, boxed into the interface type, so the
        ''' caller never gets this instance itself.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
