' Converts D_PAY_ADJUSTMENT records between fixed-width text and the structure's typed fields, for
' two record layouts. Each layout is a private structure of fixed-length character arrays whose
' marshaled bytes form one record: HPStruct for the default layout and QDBIStruct for "QDBI".
' Reading runs from string to padded ANSI buffer, then PtrToStructure, then field-by-field
' conversion through QSSHPNET into a new D_PAY_ADJUSTMENT. Writing runs the other way:
' StructureToPtr, then bytes, then one character per byte. The public FromString stores the parsed
' layout in sHPInt or sQDBIInt, so those fields hold the last record read, and every method
' reports errors in a message box before rethrowing.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_PAY_ADJUSTMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Default record layout. Structures marshal their fields in declaration order, so each
        ''' field's position is the sum of the SizeConst values above it. Reordering a field or
        ''' changing one SizeConst shifts every later field in the record.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Two characters here, against three in QDBIStruct. The QDBI branch narrows its value
            ''' with DeflateString, while this one is copied straight through HPStrToVBStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjDiSsn() As Char

            ''' <summary>
            ''' Present only in this layout. When a QDBI record is read, result.PpjSsn0 keeps
            ''' whatever the D_PAY_ADJUSTMENT constructor gave it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjSsn0() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpjSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjYrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjAdjSeqNo() As Char

            ''' <summary>
            ''' The audit date and time take four characters each here and are decoded by
            ''' COMPToVBDate and COMPToVar, while QDBIStruct gives them eight characters and uses
            ''' other converters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjPosition() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjJobCode() As Char

            ''' <summary>
            ''' Rate and Units are four characters each and are decoded with COMP3ToVar, passing 5
            ''' as its second argument.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjUnits() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjRateType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjUnitType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjPayType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjStaDedProfile() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjPaySchedule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjPayrollBeg() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjPayrollEnd() As Char

            ''' <summary>
            ''' Six characters here, decoded with COMP3ToVar using 9 rather than the 5 used for Rate
            ''' and Units. QDBIStruct gives this field twelve characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjRetBase() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjRetCodes() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjDateBegin() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjDateEnd() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjActive() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjDisposition() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjMf() As Char

            ''' <summary>
            ''' Builds the record text. It writes the marshaled image of Me into an unmanaged
            ''' buffer, copies that into a byte array, and maps each byte to one character. The
            ''' result therefore has exactly Marshal.SizeOf(Me) characters.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' len and arr come from the same SizeOf, so Marshal.Copy fills the array
                    ' exactly with no bytes left over or missing.
                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        ' This is in Finally, so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(arr)
                    Exit Function
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The rethrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" _
                        & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " _
                        & "Class>" & "PERPAY" & " and structure>" _
                        & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is used only for its type and size, so the result is a new struct and the
            ''' instance it is called on is unchanged. A shorter str is first padded with spaces
            ''' to the full layout, 104 characters, because PtrToStructure reads that many bytes
            ''' from the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' A Nothing str is passed through without padding. A str longer than len is
                    ' not cut, and PtrToStructure reads only the first len bytes, so the extra
                    ' characters are ignored. For example, a 60-character string gains 44 trailing
                    ' spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' Me.GetType supplies the target type, so the buffer is read with this
                    ' structure's own field widths.
                    Dim mystruct As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return mystruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" _
                    & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character through Chr, so 104 bytes give a 104-character
            ''' string. A Nothing array instead yields a string of spaces as long as the HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' The fallback length always comes from sHPInt's layout, whichever structure
                    ' passed the bytes.
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), len)
                    End If
                    Dim build As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 128 to 255 through the current ANSI code page, as
                        ' StringToHGlobalAnsi does in FromString. Text only survives a round trip
                        ' unchanged if both steps use the same code page.
                        build.Append(Chr(b))
                    Next
                    Return build.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" _
                    & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16, two bytes per character. Its output is therefore not the
            ''' inverse of ByteArrayToString's one-byte-per-character mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try

                    Return New UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" _
                    & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI layout. Its SizeConst values add to 140, and most numeric and date fields are
            ''' wider than in HPStruct. Declaration order fixes each field's position here as well.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpjDiSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpjSsn() As Char

            ''' <summary>
            ''' Four characters here against two in HPStruct. FromString reads this field with
            ''' QDBIYearToVBStr and passes "XX".
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjYrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjAdjSeqNo() As Char

            ''' <summary>
            ''' The date fields are eight characters each here and are decoded by
            ''' HPUnsignedNumToVBDate, not the COMP routines used for the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjPosition() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjJobCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjUnits() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjRateType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjUnitType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpjPayType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjStaDedProfile() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpjPaySchedule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjPayrollBeg() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpjPayrollEnd() As Char

            ''' <summary>
            ''' Twelve characters, read with QDBISignedNumToVar like Rate and Units.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpjRetBase() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjRetCodes() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjDateBegin() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjDateEnd() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjActive() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpjDisposition() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpjMf() As Char

            ''' <summary>
            ''' Same steps as HPStruct.AsString, producing one character per marshaled byte of this
            ''' wider layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(arr)
                    Exit Function
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" _
                        & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " _
                        & "Class>" & "PERPAY" & " and structure>" _
                        & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads str to this structure's own SizeOf, so a short QDBI record is filled out to the
            ''' full 140-character layout before PtrToStructure reads it.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    Dim mystruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return mystruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" _
                    & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


#Region "Operators"

        ''' <summary>
        ''' Parses one record into a new D_PAY_ADJUSTMENT and leaves Me's public fields unchanged.
        ''' It picks the layout from DataFormatString, reads the text into that layout's private
        ''' structure, and converts each field to its typed form through QSSHPNET. Callers must use
        ''' the returned value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_PAY_ADJUSTMENT
            Try

                ' Fields that the chosen branch does not assign keep what this constructor set.
                ' That applies to PpjSsn0 when the format is QDBI.
                Dim result As New D_PAY_ADJUSTMENT(Nothing)

                ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI layout.
                ' Any other value, including an empty or Nothing format, falls to the HP layout in
                ' Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in sQDBIInt before its fields are read, so
                        ' each call overwrites what the previous call left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character source field is passed to DeflateString with 2, "0" and
                        ' True to produce result.PpjDiSsn.
                        result.PpjDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PpjDiSsn), 2, "0", True)

                        result.PpjSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjSsn), 0)

                        ' The 4-character year goes through QDBIYearToVBStr with "XX", whereas the
                        ' HP branch copies its 2-character year through HPStrToVBStr.
                        result.PpjYrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PpjYrNo), "XX")

                        result.PpjSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjSeqNo), 0)

                        result.PpjAdjSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjAdjSeqNo), 0)

                        result.PpjAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpjAuditDate))

                        result.PpjAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjAuditTime), 0)

                        result.PpjAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjAuditId))

                        result.PpjPosition = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjPosition), 0)

                        result.PpjJobCode = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpjJobCode), 0)

                        ' Rate, Units and RetBase all go through QDBISignedNumToVar with 2 in this
                        ' branch. The HP branch uses COMP3ToVar for the same three fields.
                        result.PpjRate = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpjRate), 2)

                        result.PpjUnits = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpjUnits), 2)

                        result.PpjRateType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjRateType))

                        result.PpjUnitType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjUnitType))

                        result.PpjPayType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjPayType))

                        result.PpjStaDedProfile = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjStaDedProfile))

                        result.PpjPaySchedule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjPaySchedule))

                        result.PpjPayrollBeg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjPayrollBeg))

                        result.PpjPayrollEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjPayrollEnd))

                        result.PpjRetBase = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PpjRetBase), 2)

                        result.PpjRetCodes = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjRetCodes))

                        result.PpjDateBegin = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpjDateBegin))

                        result.PpjDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpjDateEnd))

                        result.PpjActive = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjActive))

                        result.PpjDisposition = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjDisposition))

                        result.PpjMf = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpjMf))

                    Case Else
                        ' The default branch stores its parse in sHPInt, overwritten on each call,
                        ' and fills every field of result, including PpjSsn0.
                        sHPInt = sHPInt.FromString(str)
                        result.PpjDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjDiSsn))

                        result.PpjSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjSsn0), 0)

                        result.PpjSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjSsn), 0)

                        result.PpjYrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjYrNo))

                        result.PpjSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjSeqNo), 0)

                        result.PpjAdjSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjAdjSeqNo), 0)

                        ' The binary-width date and time fields go through COMPToVBDate and
                        ' COMPToVar here, in place of the HPUnsignedNum converters used by the
                        ' QDBI branch.
                        result.PpjAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpjAuditDate))

                        result.PpjAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PpjAuditTime), 0)

                        result.PpjAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjAuditId))

                        result.PpjPosition = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjPosition), 0)

                        result.PpjJobCode = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpjJobCode), 0)

                        result.PpjRate = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PpjRate), 5, 2)

                        result.PpjUnits = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PpjUnits), 5, 2)

                        result.PpjRateType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjRateType))

                        result.PpjUnitType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjUnitType))

                        result.PpjPayType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjPayType))

                        result.PpjStaDedProfile = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjStaDedProfile))

                        result.PpjPaySchedule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjPaySchedule))

                        result.PpjPayrollBeg = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjPayrollBeg))

                        result.PpjPayrollEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjPayrollEnd))

                        ' RetBase passes 9 to COMP3ToVar where Rate and Units pass 5, alongside
                        ' its 6-character width against their 4.
                        result.PpjRetBase = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.PpjRetBase), 9, 2)

                        result.PpjRetCodes = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjRetCodes))

                        result.PpjDateBegin = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpjDateBegin))

                        result.PpjDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpjDateEnd))

                        result.PpjActive = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjActive))

                        result.PpjDisposition = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjDisposition))

                        result.PpjMf = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpjMf))

                End Select

                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" _
                & " and structure>" & "D_PAY_ADJUSTMENT" & ".  message>" _
                & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Any failure in the layout parse or in a QSSHPNET converter ends up here. No
                ' partly filled result is returned.
                Throw New ApplicationException("Error in Public FromString.  " _
                & "Class>" & "PERPAY" & " and structure>" & "D_PAY_ADJUSTMENT" _
                & ".  message>" & ex.Message.ToString & "<stacktrace>" _
                & ex.StackTrace.ToString)
            End Try

        End Function

#End Region

#Region "Interface"
        ''' <summary>
        ''' The obj argument is not read. The current instance is what gets serialized, through
        ''' AsString with the same format string.
        ''' </summary>
        Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever _
                                , DataFormatString As String) As String _
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new instance built by FromString. The instance this is called on changes
        ''' only through the sHPInt or sQDBIInt assignment inside FromString.
        ''' </summary>
        Function StringToObject(str As String _
                                , DataFormatString As String) _
        As LorroZo.TELTANORNetBase.IMasterfileRetriever _
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

    End Structure

End Class
