' Converts the fields of an XPI_D_BELRERA_RET_D record to and from a fixed-width record string in
' the "MPE" layout, and reports the record width for either layout. AsString copies each public
' field into the nested HPStruct held in sHPInt, turning text into space-padded character arrays
' and dates, packed decimals and binary numbers through QSSHPNET helpers. HPStruct.AsString then
' marshals that structure into unmanaged memory and rebuilds the bytes as one character each.
' FromString runs the same path backwards into a new record. Both directions use the shared sHPInt
' as a working buffer, so each conversion overwrites what the previous one left there. The "QDBI"
' format has a size here, but both conversions throw for it.
Imports LorroZo.QSSNETBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure XPI_D_BELRERA_RET_D
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns the record width, in bytes, for the chosen layout, taken from the marshaled size
        ''' of the shared sHPInt or sQDBIInt instance. The size comes from the SizeConst values of
        ''' the fields, not from the current contents of their arrays. The HPStruct field widths add
        ''' up to 158 characters.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim RetVal As Integer
            ' As in AsString and FromString, the format name is trimmed and upper-cased here, so
            ' lowercase "qdbi" also gets the QDBI size. Any other value gets the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    RetVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The error is shown to the user and then raised again as an
                    ' ApplicationException. The original message and stack trace are copied into
                    ' its text, not attached as an inner exception. Every method here handles
                    ' errors this same way.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Assume MPE
                Try
                    RetVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return RetVal
        End Function

        ''' <summary>
        ''' Serializes this instance into one MPE record string. Any format name other than "QDBI",
        ''' after trimming and upper-casing, is treated as MPE.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim DFS As String = Trim(UCase(DataFormatString))
            Select Case DFS
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    ' Assume MPE
                    Try
                        With sHPInt
                            ' Every text field is first padded to its record width and then passed
                            ' to VBStrToHPStr with that same width, so short values are
                            ' right-filled with spaces: PildDiNo "7" becomes "7 ". A Nothing field
                            ' becomes a blank field of the full width. Each HPStruct array is
                            ' assigned here before it is marshaled.
                            If Me.PildDiNo IsNot Nothing Then .PildDiNo = QSSHPNET.VBStrToHPStr(Me.PildDiNo.PadRight(2), 2) Else .PildDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.PildYrNo IsNot Nothing Then .PildYrNo = QSSHPNET.VBStrToHPStr(Me.PildYrNo.PadRight(2), 2) Else .PildYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.PildIdNo IsNot Nothing Then .PildIdNo = QSSHPNET.VBStrToHPStr(Me.PildIdNo.PadRight(4), 4) Else .PildIdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.PildSsn0 IsNot Nothing Then .PildSsn0 = QSSHPNET.VBStrToHPStr(Me.PildSsn0.PadRight(1), 1) Else .PildSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildSsn IsNot Nothing Then .PildSsn = QSSHPNET.VBStrToHPStr(Me.PildSsn.PadRight(9), 9) Else .PildSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            If Me.PildWrNo IsNot Nothing Then .PildWrNo = QSSHPNET.VBStrToHPStr(Me.PildWrNo.PadRight(8), 8) Else .PildWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Me.PildSeqNo IsNot Nothing Then .PildSeqNo = QSSHPNET.VBStrToHPStr(Me.PildSeqNo.PadRight(2), 2) Else .PildSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Dates are converted by VBDateToCOMP into a 4-character field. The
                            ' field comment gives the logical format as YYYYMMDD. FromString
                            ' reverses this with COMPToVBDate.
                            .PildEffDate = QSSHPNET.VBDateToCOMP(Me.PildEffDate)
                            If Me.PildJobClass IsNot Nothing Then .PildJobClass = QSSHPNET.VBStrToHPStr(Me.PildJobClass.PadRight(6), 6) Else .PildJobClass = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If Me.PildRetPlanCode IsNot Nothing Then .PildRetPlanCode = QSSHPNET.VBStrToHPStr(Me.PildRetPlanCode.PadRight(2), 2) Else .PildRetPlanCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            .PildRetEffDate = QSSHPNET.VBDateToCOMP(Me.PildRetEffDate)
                            If Me.PildJobStatus IsNot Nothing Then .PildJobStatus = QSSHPNET.VBStrToHPStr(Me.PildJobStatus.PadRight(1), 1) Else .PildJobStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildPayBasis IsNot Nothing Then .PildPayBasis = QSSHPNET.VBStrToHPStr(Me.PildPayBasis.PadRight(1), 1) Else .PildPayBasis = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildRetStatus IsNot Nothing Then .PildRetStatus = QSSHPNET.VBStrToHPStr(Me.PildRetStatus.PadRight(1), 1) Else .PildRetStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildRetSpecInd IsNot Nothing Then .PildRetSpecInd = QSSHPNET.VBStrToHPStr(Me.PildRetSpecInd.PadRight(1), 1) Else .PildRetSpecInd = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildRetPersCaseStatus IsNot Nothing Then .PildRetPersCaseStatus = QSSHPNET.VBStrToHPStr(Me.PildRetPersCaseStatus.PadRight(1), 1) Else .PildRetPersCaseStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.PildMiscFlagRfu IsNot Nothing Then .PildMiscFlagRfu = QSSHPNET.VBStrToHPStr(Me.PildMiscFlagRfu.PadRight(5), 5) Else .PildMiscFlagRfu = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            ' Packed-decimal fields pass the same two numeric arguments here and
                            ' to COMP3ToVar in FromString: 5, 2 for PildPercent and 9, 2 for the
                            ' other two. A value should round-trip as long as these pairs stay in
                            ' step.
                            .PildPercent = QSSHPNET.VarToCOMP3(Me.PildPercent, 5, 2)
                            .PildPayRate = QSSHPNET.VarToCOMP3(Me.PildPayRate, 9, 2)
                            .PildRetAnnualBase = QSSHPNET.VarToCOMP3(Me.PildRetAnnualBase, 9, 2)
                            If Me.PildEarningMonths IsNot Nothing Then .PildEarningMonths = QSSHPNET.VBStrToHPStr(Me.PildEarningMonths.PadRight(2), 2) Else .PildEarningMonths = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.PildFiller IsNot Nothing Then .PildFiller = QSSHPNET.VBStrToHPStr(Me.PildFiller.PadRight(24), 24) Else .PildFiller = QSSHPNET.VBStrToHPStr(Space(24), 24)
                            If Me.PildRfu IsNot Nothing Then .PildRfu = QSSHPNET.VBStrToHPStr(Me.PildRfu.PadRight(50), 50) Else .PildRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            If Me.PildAuditId IsNot Nothing Then .PildAuditId = QSSHPNET.VBStrToHPStr(Me.PildAuditId.PadRight(4), 4) Else .PildAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .PildAuditDate = QSSHPNET.VBDateToCOMP(Me.PildAuditDate)
                            ' The audit time is written as a binary COMP field with scale 0.
                            ' FromString reads it back with COMPToVar using the same scale.
                            .PildAuditTime = QSSHPNET.VarToCOMP(Me.PildAuditTime, 8, 0)
                        End With
                        ' The string is produced from the shared sHPInt that was just filled, not
                        ' from a copy. Its length equals the marshaled size of HPStruct.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses an MPE record string into a new instance and leaves Me's own fields untouched. It
        ''' does overwrite the shared sHPInt with the parsed record. For "QDBI" the throw happens
        ''' inside this Try, so it reaches the caller wrapped in a second ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_D
            Try
                Dim Retval As New XPI_D_BELRERA_RET_D(Nothing)
                Dim DFS As String = Trim(UCase(DataFormatString))
                Select Case DFS
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                    Case Else
                        ' Assume MPE
                        sHPInt = sHPInt.FromString(str)
                End Select
                ' Each fixed character array is first turned into a String and then passed to the
                ' matching QSSHPNET converter. Any trailing padding therefore reaches HPStrToVBStr
                ' as part of the value.
                Retval.PildDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildDiNo))
                Retval.PildYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildYrNo))
                Retval.PildIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildIdNo))
                Retval.PildSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildSsn0))
                Retval.PildSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildSsn))
                Retval.PildWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildWrNo))
                Retval.PildSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildSeqNo))
                ' Both date fields and the audit date use COMPToVBDate, the counterpart of
                ' VBDateToCOMP in AsString.
                Retval.PildEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PildEffDate))
                Retval.PildJobClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildJobClass))
                Retval.PildRetPlanCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildRetPlanCode))
                Retval.PildRetEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PildRetEffDate))
                Retval.PildJobStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildJobStatus))
                Retval.PildPayBasis = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildPayBasis))
                Retval.PildRetStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildRetStatus))
                Retval.PildRetSpecInd = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildRetSpecInd))
                Retval.PildRetPersCaseStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildRetPersCaseStatus))
                Retval.PildMiscFlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildMiscFlagRfu))
                ' The digit and scale arguments must match those used by VarToCOMP3 in AsString.
                Retval.PildPercent = QSSHPNET.COMP3ToVar(New String(sHPInt.PildPercent), 5, 2)
                Retval.PildPayRate = QSSHPNET.COMP3ToVar(New String(sHPInt.PildPayRate), 9, 2)
                Retval.PildRetAnnualBase = QSSHPNET.COMP3ToVar(New String(sHPInt.PildRetAnnualBase), 9, 2)
                Retval.PildEarningMonths = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildEarningMonths))
                Retval.PildFiller = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildFiller))
                Retval.PildRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildRfu))
                Retval.PildAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PildAuditId))
                Retval.PildAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PildAuditDate))
                ' COMPToVar takes only the scale here, 0, the same scale AsString passes to
                ' VarToCOMP.
                Retval.PildAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PildAuditTime), 0)
                Return Retval
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The fields marshal in declaration order, so their order and SizeConst values define
            ''' each field's position in the record. For example, PildSsn starts after 2+2+4+1 = 9
            ''' characters. Reordering or resizing a field shifts every later field and changes
            ''' GetSize.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PildDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PildYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PildSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PildWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PildSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildEffDate() As Char     ' YYYYMMDD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PildJobClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PildRetPlanCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildRetEffDate() As Char  ' YYYYMMDD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildJobStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildPayBasis() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildRetStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildRetSpecInd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PildRetPersCaseStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend PildMiscFlagRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildPercent() As Char       ' PIC S99V99 COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PildPayRate() As Char       ' PIC S9(7)V99 COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PildRetAnnualBase() As Char ' PIC S9(7)V99 COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PildEarningMonths() As Char
            ''' <summary>
            ''' PildFiller and PildRfu are copied through in both directions like any other text
            ''' field. Their contents are therefore kept across a read and write.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend PildFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend PildRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildAuditDate() As Char     ' PIC 9(8) COMP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PildAuditTime() As Char     ' PIC S9(6) COMP

            ''' <summary>
            ''' Marshals this structure into a temporary unmanaged block of exactly its marshaled
            ''' size and copies those bytes out. The bytes are then turned into a string of the same
            ''' length. The Finally block frees the block even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim bytePtr = Marshal.AllocHGlobal(MySize)
                    Try
                        Marshal.StructureToPtr(Me, bytePtr, True)
                        Marshal.Copy(bytePtr, byteArray, 0, MySize)
                    Finally
                        Marshal.FreeHGlobal(bytePtr)
                    End Try
                    ' Each byte becomes one character, so the string has exactly MySize
                    ' characters, one per record byte.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Rebuilds an HPStruct from a record string by writing it to unmanaged memory as ANSI
            ''' bytes and reading the structure back over them. The result is returned, and the
            ''' caller assigns it to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As XPI_D_BELRERA_RET_D.HPStruct
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    ' The string goes through the ANSI code page and PtrToStructure reads the full
                    ' record width from it. A shorter string is first padded with spaces to that
                    ' many characters, one per record byte, as AsString produces them.
                    Dim bytePtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' PtrToStructure reads MySize bytes starting at bytePtr and splits them into
                    ' the fixed-size arrays according to the field layout.
                    Dim RetVal = CType(Marshal.PtrToStructure(bytePtr, Me.GetType), XPI_D_BELRERA_RET_D.HPStruct)
                    Marshal.FreeHGlobal(bytePtr)
                    Return RetVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshaled bytes into a string with one character per byte through Chr, which
            ''' maps each byte through the system code page. This mirrors the ANSI conversion that
            ''' FromString uses to read the record back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields an all-space string as wide as the record, so callers
                    ' still get a full-width value.
                    If byteArray Is Nothing Then Return New [String](CChar(Space(1)), mySize)
                    Dim s As String = ""
                    For Each c As Byte In byteArray
                        s = s & Chr(c).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Serializes this instance through AsString with the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly parsed record, boxed as IMasterfileRetriever. This instance keeps its
        ''' own field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

End Class
