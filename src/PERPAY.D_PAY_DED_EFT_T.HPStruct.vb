' Converts one fixed-width record between a flat character string and the D_PAY_DED_EFT_T
' structure, in either of two layouts chosen by a format string. HPStruct and QDBIStruct describe
' the two layouts as runs of fixed-length character arrays that the interop marshaller places back
' to back, so a string of the right length can be laid over them and split into fields with no
' offset arithmetic. The public FromString picks the layout and lets the nested FromString cut the
' string into raw fields. It keeps that raw structure in sQDBIInt or sHPInt, then converts each
' raw field with a TELTANORNetBase.QSSHPNET helper into the matching member of a new
' D_PAY_DED_EFT_T. StringToObject and ObjectToString expose the conversion through
' IMasterfileRetriever.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase._DisplayPair
Imports LorroZo.TELTANORNetBase._TELTANORFunctions

Partial Public Class PERPAY
    ''' <summary>
    '''    There is no definition available or that definition is not date specific.
    '''    D_PAY_DED_EFT_T
    ''' </summary>
    Partial Public Structure D_PAY_DED_EFT_T
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Raw image of one record in the HP layout. Declaration order and SizeConst together fix
        ''' every field's position in the 268-character string. Inserting, removing, reordering or
        ''' resizing a member shifts every later field and changes the length that FromString pads
        ''' to and AsString produces.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Occupies characters 0-1. The public FromString converts this field, like every
            ''' numeric identifier up to PdetWrNo, with HPUnsignedNumToVar and 0.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdetDiSsnVd() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetSsn0() As Char

            ''' <summary>
            ''' Characters 3-11. PdetSsn2 at 19-27 and PdetVdNo2 at 30-33 repeat the widths of
            ''' PdetSsn and PdetVdNo but are separate positions, each read on its own.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdetSsn() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetVdNo() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdetDiSsn() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetSsn20() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdetSsn2() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdetDiVd() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetVdNo2() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PdetDiNo() As Char

            ''' <summary>
            ''' PdetWrNo spans 36-43. The five one-character flags after it sit at 44-48, and
            ''' PdetFlagRfu sits at 49-53.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetWrNo() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetIgnoreFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetDataSourceFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetCannedWrFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetTransmittedFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetAdjustFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)> Friend PdetFlagRfu() As Char

            ''' <summary>
            ''' The three dates start at 54, 58 and 62, four characters each, and go through
            ''' COMPToVBDate rather than a text conversion.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetDatePaid() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetDatePeriodEnd() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetDateRfu() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PdetPayName() As Char

            ''' <summary>
            ''' PdetCaseAmount sits at 72-77, PdetCasePercent at 78-81 and PdetVdAmount at 82-87.
            ''' All three go through COMP3ToVar, with 9 and 2 for the amounts and 3 and 4 for the
            ''' percent.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PdetCaseAmount() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetCasePercent() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PdetVdAmount() As Char

            ''' <summary>
            ''' The text fields PdetCaseIdentifier (88-117), PdetEftTraceNo (118-133), PdetComment
            ''' (134-193) and PdetRfu (194-243) are passed to HPStrToVBStr unchanged in width.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend PdetCaseIdentifier() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend PdetEftTraceNo() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=60)> Friend PdetComment() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> Friend PdetRfu() As Char

            ''' <summary>
            ''' The last six members take four characters each, from 244 to 267. The two IDs are
            ''' read as text, the dates with COMPToVBDate and the times with COMPToVar.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAuditId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAuditDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAuditTime() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAchId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAchDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetAchTime() As Char

            ''' <summary>
            ''' Returns the structure as a string
            ''' </summary>
            Friend Function AsString() As String
                ' Renders the structure as its marshalled byte image, one character per byte, so
                ' the result has the length SizeOf(Me) reports and can be fed back to FromString.
                Try

                    ' SizeOf reports the unmanaged size, not the managed one. The byte array and
                    ' the buffer both take their size from it, so the copy below fills the array
                    ' exactly.
                    Dim iLen As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each character array into the buffer at its layout
                        ' position. Marshal.Copy then moves those iLen bytes into arr.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        ' Sitting in Finally, the buffer is released even when StructureToPtr or
                        ' Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    ' Every method here shows a modal message box with the message and stack trace
                    ' before throwing, so the throw happens only after the box is dismissed. The
                    ' ApplicationException text repeats the same details.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Receives a string whose characters match our structure and returns the filled structure or throws an error.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Me supplies only the size and type and is left unchanged. The filled structure
                ' comes back as the return value, which the public FromString stores in sHPInt.
                Try

                    Dim iLen As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi turns each character into one byte through the
                    ' system ANSI code page and adds a terminating zero. PtrToStructure then
                    ' reads exactly SizeOf(Me) bytes, so str is first padded with spaces to that
                    ' many characters: 268 for HPStruct and 300 for QDBIStruct. A shorter string
                    ' leaves the later fields filled with spaces.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim p1 As HPStruct
                    ' PtrToStructure builds the structure from the first iLen bytes only. PadRight
                    ' never shortens, so any characters beyond 268 in a longer str are ignored.
                    p1 = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' unmanaged buffer is no longer needed once it returns.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return p1

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr. Values 0-127 map straight to ASCII
            ''' characters; higher values depend on the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A Shared method reads sHPInt, so sHPInt is a shared field. Only its size is
                    ' used here.
                    Dim iLen As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Space(1) converts to the character ' ', so a Nothing array yields 268
                    ' spaces, the HPStruct length, whichever structure made the call.
                    If byteArray Is Nothing Then Return New String(Strings.Space(1), iLen)
                    Dim s As String = ""
                    ' Iterating Byte values as Int32 widens each byte, so ch stays within 0-255
                    ' and Chr never receives a negative code.
                    For Each ch As Int32 In byteArray
                        s += Chr(ch).ToString
                    Next ch
                    Return s


                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so a 268-character string gives
            ''' 536 bytes. That output does not match the one-byte-per-character image AsString
            ''' works from.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return New System.Text.UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

        ''' <summary>
        ''' The format is trimmed and uppercased first, so "qdbi" or " QDBI " selects the QDBI
        ''' layout, and any other value, such as "HP" or "", selects the HP layout. An error in the
        ''' nested FromString already shows a box and throws, so this catch shows a second box and
        ''' wraps the message again.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As LorroZo.Databases.PERPAY.D_PAY_DED_EFT_T
            Try
                ' obj starts from the constructor's values, and any member a branch does not
                ' assign keeps them.
                Dim obj As New PERPAY.D_PAY_DED_EFT_T(Nothing)
                Select Case Strings.Trim(Strings.UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw QDBI image stays in sQDBIInt after the call, until the next QDBI
                        ' conversion replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBIStruct has one PdetDiSsnVd field where HPStruct has four.
                        ' PdetDiSsnVd, PdetDiSsn, PdetDiVd and PdetDiNo are therefore all filled
                        ' from the same three characters through DeflateString with 2, "0" and
                        ' True. PdetSsn2 and PdetVdNo2 reuse PdetSsn and PdetVdNo, and PdetSsn0
                        ' and PdetSsn20 are not assigned here.
                        obj.PdetDiSsnVd = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PdetDiSsnVd), 2, "0", True)
                        obj.PdetSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetSsn), 0)
                        obj.PdetVdNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetVdNo), 0)
                        obj.PdetDiSsn = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PdetDiSsnVd), 2, "0", True)
                        obj.PdetSsn2 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetSsn), 0)
                        obj.PdetDiVd = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PdetDiSsnVd), 2, "0", True)
                        obj.PdetVdNo2 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetVdNo), 0)
                        obj.PdetDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PdetDiSsnVd), 2, "0", True)
                        obj.PdetWrNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetWrNo), 0)
                        obj.PdetIgnoreFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetIgnoreFlag))
                        obj.PdetDataSourceFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetDataSourceFlag))
                        obj.PdetCannedWrFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetCannedWrFlag))
                        obj.PdetTransmittedFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetTransmittedFlag))
                        obj.PdetAdjustFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetAdjustFlag))
                        obj.PdetFlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetFlagRfu))
                        ' The QDBI dates are eight characters wide and go through
                        ' HPUnsignedNumToVBDate instead of the HP branch's COMPToVBDate.
                        obj.PdetDatePaid = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdetDatePaid))
                        obj.PdetDatePeriodEnd = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdetDatePeriodEnd))
                        obj.PdetDateRfu = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdetDateRfu))
                        obj.PdetPayName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetPayName))
                        ' The amounts are 12 characters and the percent is 8. They are read with
                        ' QDBISignedNumToVar using 2 and 4, the same numbers the HP branch passes
                        ' as the third argument to COMP3ToVar.
                        obj.PdetCaseAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdetCaseAmount), 2)
                        obj.PdetCasePercent = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdetCasePercent), 4)
                        obj.PdetVdAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdetVdAmount), 2)
                        obj.PdetCaseIdentifier = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetCaseIdentifier))
                        obj.PdetEftTraceNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetEftTraceNo))
                        obj.PdetComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetComment))
                        obj.PdetRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetRfu))
                        obj.PdetAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetAuditId))
                        obj.PdetAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdetAuditDate))
                        ' The audit and ACH times use HPUnsignedNumToVar with 0 here, where the HP
                        ' branch uses COMPToVar.
                        obj.PdetAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetAuditTime), 0)
                        obj.PdetAchId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdetAchId))
                        obj.PdetAchDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdetAchDate))
                        obj.PdetAchTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdetAchTime), 0)
                    Case Else
                        ' Every format other than QDBI lands here, blank included. sHPInt is a
                        ' shared field, so every instance and thread writes its raw image into the
                        ' same place.
                        sHPInt = sHPInt.FromString(str)
                        ' Unlike the QDBI branch, each HP member is read from its own position,
                        ' including PdetSsn0, PdetSsn20 and the second copies of the SSN and
                        ' voucher numbers.
                        obj.PdetDiSsnVd = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetDiSsnVd), 0)
                        obj.PdetSsn0 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetSsn0), 0)
                        obj.PdetSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetSsn), 0)
                        obj.PdetVdNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetVdNo), 0)
                        obj.PdetDiSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetDiSsn), 0)
                        obj.PdetSsn20 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetSsn20), 0)
                        obj.PdetSsn2 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetSsn2), 0)
                        obj.PdetDiVd = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetDiVd), 0)
                        obj.PdetVdNo2 = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetVdNo2), 0)
                        obj.PdetDiNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetDiNo), 0)
                        obj.PdetWrNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdetWrNo), 0)
                        obj.PdetIgnoreFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetIgnoreFlag))
                        obj.PdetDataSourceFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetDataSourceFlag))
                        obj.PdetCannedWrFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetCannedWrFlag))
                        obj.PdetTransmittedFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetTransmittedFlag))
                        obj.PdetAdjustFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetAdjustFlag))
                        obj.PdetFlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetFlagRfu))
                        ' The four-character dates go through COMPToVBDate. Changing a converter
                        ' here without changing the layout width would misread every later date.
                        obj.PdetDatePaid = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PdetDatePaid))
                        obj.PdetDatePeriodEnd = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PdetDatePeriodEnd))
                        obj.PdetDateRfu = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PdetDateRfu))
                        obj.PdetPayName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetPayName))
                        ' The six-character amounts use 9 and 2, and the four-character percent
                        ' uses 3 and 4.
                        obj.PdetCaseAmount = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PdetCaseAmount), 9, 2)
                        obj.PdetCasePercent = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PdetCasePercent), 3, 4)
                        obj.PdetVdAmount = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PdetVdAmount), 9, 2)
                        obj.PdetCaseIdentifier = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetCaseIdentifier))
                        obj.PdetEftTraceNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetEftTraceNo))
                        obj.PdetComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetComment))
                        obj.PdetRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetRfu))
                        obj.PdetAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetAuditId))
                        obj.PdetAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PdetAuditDate))
                        obj.PdetAuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PdetAuditTime), 0)
                        obj.PdetAchId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PdetAchId))
                        obj.PdetAchDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PdetAchDate))
                        obj.PdetAchTime = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PdetAchTime), 0)
                End Select

                ' The caller receives a new structure. Me itself is not altered, so the result
                ' must be kept.
                Return obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                       & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" _
                       & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored. The containing structure's AsString renders Me in the given
        ''' format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the new structure built by FromString, leaving Me unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Raw image in the 300-character QDBI layout. Its wider fields feed the same
            ''' D_PAY_DED_EFT_T members as the narrower HP ones, and it has no PdetSsn0, PdetSsn20
            ''' or second copies. This field spans characters 0-2.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend PdetDiSsnVd() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)> Friend PdetSsn() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PdetVdNo() As Char

            ''' <summary>
            ''' PdetWrNo spans 16-23. The five flags follow at 24-28, and PdetFlagRfu sits at 29-33.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetWrNo() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetIgnoreFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetDataSourceFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetCannedWrFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetTransmittedFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)> Friend PdetAdjustFlag() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=5)> Friend PdetFlagRfu() As Char

            ''' <summary>
            ''' The dates are eight characters each, starting at 34, 42 and 50.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetDatePaid() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetDatePeriodEnd() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetDateRfu() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PdetPayName() As Char

            ''' <summary>
            ''' PdetCaseAmount spans 64-75, PdetCasePercent 76-83 and PdetVdAmount 84-95.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend PdetCaseAmount() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetCasePercent() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend PdetVdAmount() As Char

            ''' <summary>
            ''' The four text fields keep their HP widths but sit eight characters later: 96-125,
            ''' 126-141, 142-201 and 202-251.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend PdetCaseIdentifier() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> Friend PdetEftTraceNo() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=60)> Friend PdetComment() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)> Friend PdetRfu() As Char

            ''' <summary>
            ''' The last six members take eight characters each, from 252 to 299. PdetAuditId and
            ''' PdetAchId are twice their HP width but are still read with HPStrToVBStr.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAuditId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAuditDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAuditTime() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAchId() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAchDate() As Char

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PdetAchTime() As Char

        End Structure


    End Structure 'D_PAY_DED_EFT_T


End Class
