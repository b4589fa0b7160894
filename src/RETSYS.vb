' Converts retirement detail records between typed fields and a fixed-width 142-character text
' record, and gives the size of the master record. AsString copies each field of D_RET_AZ_DETAIL
' through the QSSHPNET converters into one Shared QDBIStruct. It then marshals that structure to
' unmanaged memory and reads it back as one character per byte. FromString runs the same path
' backwards: text goes into the shared QDBIStruct and each character array is decoded into a new
' detail value. Because every call works through the same Shared buffer, its contents are only
' good until the next AsString or FromString call on the type.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class RETSYS

    'define return detail structure
    'part of private section of master class file 1
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure D_RET_AZ_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever
        '---parts from retriever
        'Create a place for a user's object to be stored with retriever:
        Public Tag As Object
        ''' <summary>
        ''' Left Nothing when the structure is made with its default initializer; only the
        ''' New(dummy) constructor creates the dictionary, and the same holds for Tag.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        'indicates if record should be updated
        Public IsDirty As Boolean

        '----structure data items
        Public AzrdSsn As String '9
        Public AzrdRepYear As String '4
        Public AzrdRepPayroll As String '2
        Public AzrdDiNo As String '3
        Public AzrdDatePeriodEnd As Date
        Public AzrdWrNo As String '8
        Public AzrdSeqNo As Integer
        Public AzrdContractNo As String '8
        Public AzrdPayGross As Double
        Public AzrdEmpeRetAmt As Double
        Public AzrdEmprRetAmt As Double
        Public AzrdEmpeLtdAmt As Double
        Public AzrdEmprLtdAmt As Double
        Public AzrdACRAmt As Double
        Public AzrdRtwType As String '1
        Public AzrdHoursWorked As Double
        Public AzrdPayType As Integer
        Public AzrdEmpType As Integer
        Public AzrdAuditId As String '8
        Public AzrdAuditDate As Date
        Public AzrdAuditTime As Integer

        ''' <summary>
        ''' One buffer per structure type, shared by every D_RET_AZ_DETAIL value in the process;
        ''' both the public AsString and FromString overwrite it on each call.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        'internal structure containing variables that can be passed to the system
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Declaration order and SizeConst fix each field's byte offset in the sequential ANSI
            ''' layout: SSN takes bytes 0 to 8, RepYear 9 to 12, RepPayroll 13 to 14, and so on, so
            ''' reordering or resizing any field changes every later offset and the 142-byte total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend AzrdSsn() As Char '9
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AzrdRepYear() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AzrdRepPayroll() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend AzrdDiNo() As Char '3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdDatePeriodEnd() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdWrNo() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AzrdSeqNo() As Char '4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdContractNo() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
            Friend AzrdPayGross() As Char '11
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AzrdEmpeRetAmt() As Char '10
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AzrdEmprRetAmt() As Char '10
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AzrdEmpeLtdAmt() As Char '10
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AzrdEmprLtdAmt() As Char '10
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AzrdACRAmt() As Char '10
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AzrdRtwType() As Char '1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend AzrdHoursWorked() As Char '6
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AzrdPayType() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AzrdEmpType() As Char '2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdAuditId() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdAuditDate() As Char '8
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AzrdAuditTime() As Char '8

            ''' <summary>
            ''' Gets the record text by copying the structure into unmanaged memory as packed ANSI
            ''' bytes and then turning each byte into one character, so the result is as long as the
            ''' marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim Pntr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, Pntr, True)
                        ' Copies exactly size bytes, so the buffer holds the whole record with no
                        ' terminator.
                        Marshal.Copy(Pntr, Buffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(Pntr)
                    End Try
                    ' The result length equals Buffer.Length, so a 142-byte record becomes a
                    ' 142-character string.
                    Return ByteArrayToString(Buffer)
                Catch ex As Exception
                    ' The error is shown to the user and then rethrown; the original exception
                    ' reaches the caller only as text inside the new message, not as an
                    ' InnerException.
                    MsgBox("Error in Internal " & "AsString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "AsString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct parsed from str and leaves Me unchanged; the caller has to
            ''' assign the result back, as the public FromString does.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the text as ANSI bytes plus a terminator, and
                    ' PtrToStructure reads the full record size from it, so a shorter str is first
                    ' padded with spaces to 142 characters.
                    Dim Pntr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType is QDBIStruct, so PtrToStructure fills each fixed char array from
                    ' consecutive bytes in declaration order.
                    Dim sint As QDBIStruct = CType(Marshal.PtrToStructure(Pntr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(Pntr)
                    Return sint
                Catch ex As Exception
                    MsgBox("Error in Internal " & "FromString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "FromString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'TYPE: UTILITY FUNCTIONS
            'NAME: ByteArrayToString
            'PURPOSE: convert byte array to string
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With no bytes, a blank record of the full structure size is returned,
                        ' for example 142 spaces, so callers still get a fixed-width string.
                        Return New String(Space(1), size)
                    End If
                    Dim str As String = ""
                    For Each ch As Byte In byteArray
                        str += Chr(ch).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'NAME: StringToByteArray
            'PURPOSE: convert string to byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        'PURPOSE: define constructor so that it can be used to set default values
        'NOTE: you cannot define a param-less constructor for a structure
        Public Sub New(ByVal dummy As String)
            ' Runs only when callers use this overload; the argument is ignored and exists only
            ' because a structure cannot declare a parameterless constructor.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The record has the QDBI layout alone, which AsString writes whatever the format, so
        ''' every format gets that size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimming and upper-casing let inputs such as " qdbi " match; both branches return
            ' the same marshaled size of the shared buffer.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
            End If
        End Function

        ''' <summary>
        ''' Each typed field is written into the shared interop buffer through a converter given the
        ''' field's width, and then that buffer is serialized; the format string is passed in but
        ''' not used when building the text.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Try
                'put values into interface structure
                With RETSYS.D_RET_AZ_DETAIL.sQDBIInt

                    ' Text fields are padded to their width before conversion and Nothing becomes
                    ' spaces, so every converter gets at least the field's full width.
                    If AzrdSsn IsNot Nothing Then
                        .AzrdSsn = VarToHPUnsignedNum(AzrdSsn.PadRight(9), 9, 0)
                    Else
                        .AzrdSsn = VarToHPUnsignedNum(Space(9), 9, 0)
                    End If
                    If AzrdRepYear IsNot Nothing Then
                        .AzrdRepYear = VBStrToQDBIYear(AzrdRepYear.PadRight(4), "XXXX")
                    Else
                        .AzrdRepYear = VBStrToQDBIYear(Space(4), "XXXX")
                    End If
                    ' RepPayroll goes in as given, with no padding or Nothing check, unlike the
                    ' other text fields.
                    .AzrdRepPayroll = VarToHPUnsignedNum(AzrdRepPayroll, 2, 0)
                    If AzrdDiNo IsNot Nothing Then
                        .AzrdDiNo = InflateString(AzrdDiNo.PadRight(3), 3, "0", False)
                    Else
                        .AzrdDiNo = InflateString(Space(3), 3, "0", False)
                    End If
                    .AzrdDatePeriodEnd = VBDateToHPUnsignedNum(AzrdDatePeriodEnd)
                    If AzrdWrNo IsNot Nothing Then
                        .AzrdWrNo = VBStrToHPStr(AzrdWrNo.PadRight(8), 8)
                    Else
                        .AzrdWrNo = VBStrToHPStr(Space(8), 8)
                    End If
                    ' Numeric widths match the char arrays here: SeqNo gets width 4 for a
                    ' 4-character field, and SSN and AuditTime use 9 and 8 the same way.
                    .AzrdSeqNo = VarToHPUnsignedNum(AzrdSeqNo, 4, 0)
                    If AzrdContractNo IsNot Nothing Then
                        .AzrdContractNo = VBStrToHPStr(AzrdContractNo.PadRight(8), 8)
                    Else
                        .AzrdContractNo = VBStrToHPStr(Space(8), 8)
                    End If
                    ' Signed amounts pass digit and decimal counts, and each field array is one
                    ' character wider than their sum: 8 plus 2 for an 11-character field, 7 plus 2
                    ' for 10, and 3 plus 2 for 6 for HoursWorked.
                    .AzrdPayGross = VarToQDBISignedNum(AzrdPayGross, 8, 2)
                    .AzrdEmpeRetAmt = VarToQDBISignedNum(AzrdEmpeRetAmt, 7, 2)
                    .AzrdEmprRetAmt = VarToQDBISignedNum(AzrdEmprRetAmt, 7, 2)
                    .AzrdEmpeLtdAmt = VarToQDBISignedNum(AzrdEmpeLtdAmt, 7, 2)
                    .AzrdEmprLtdAmt = VarToQDBISignedNum(AzrdEmprLtdAmt, 7, 2)
                    .AzrdACRAmt = VarToQDBISignedNum(AzrdACRAmt, 7, 2)
                    'making this a string to make it visible
                    If AzrdRtwType IsNot Nothing Then
                        .AzrdRtwType = VBStrToHPStr(AzrdRtwType.PadRight(1), 1)
                    Else
                        .AzrdRtwType = VBStrToHPStr(Space(1), 1)
                    End If
                    .AzrdHoursWorked = VarToQDBISignedNum(AzrdHoursWorked, 3, 2)
                    ' The integer is turned into text and padded to at least two characters before
                    ' InflateString fits it to the 2-character field; for example 5 becomes "5 ".
                    .AzrdPayType = InflateString(AzrdPayType.ToString.PadRight(2), 2, "0", False)
                    .AzrdEmpType = InflateString(AzrdEmpType.ToString.PadRight(2), 2, "0", False)
                    If AzrdAuditId IsNot Nothing Then
                        .AzrdAuditId = VBStrToHPStr(AzrdAuditId.PadRight(8), 8)
                    Else
                        .AzrdAuditId = VBStrToHPStr(Space(8), 8)
                    End If
                    .AzrdAuditDate = VBDateToHPUnsignedNum(AzrdAuditDate)
                    .AzrdAuditTime = VarToHPUnsignedNum(AzrdAuditTime, 8, 0)

                End With

                ' Serializes the buffer just filled; a call on another record between filling and
                ' serializing would change what is returned, because the buffer is shared.
                Return sQDBIInt.AsString
            Catch ex As Exception
                MsgBox("Error in public " & "AsString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public " & "AsString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Builds and returns a new detail value and leaves this instance's fields unchanged;
        ''' IsDirty on the result is False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RET_AZ_DETAIL
            Dim tempStruct As D_RET_AZ_DETAIL


            Try
                'fill structure with current values
                tempStruct = New D_RET_AZ_DETAIL(Nothing)

                ' The parsed record replaces the shared buffer, so later reads in this method, and
                ' any earlier AsString result still held in it, refer to this str.
                sQDBIInt = sQDBIInt.FromString(str)

                ' With Option Strict Off, CStr turns each fixed Char array into a String of
                ' exactly that field's width, which the matching converter then decodes.
                tempStruct.AzrdSsn = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdSsn), 0)
                tempStruct.AzrdRepYear = QDBIYearToVBStr(CStr(sQDBIInt.AzrdRepYear), "XX")
                tempStruct.AzrdRepPayroll = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdRepPayroll), 0)
                tempStruct.AzrdDiNo = DeflateString(CStr(sQDBIInt.AzrdDiNo), 2, "0", True)
                tempStruct.AzrdDatePeriodEnd = HPUnsignedNumToVBDate(CStr(sQDBIInt.AzrdDatePeriodEnd))
                tempStruct.AzrdWrNo = HPStrToVBStr(CStr(sQDBIInt.AzrdWrNo))
                tempStruct.AzrdSeqNo = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdSeqNo), 0)
                tempStruct.AzrdContractNo = HPStrToVBStr(CStr(sQDBIInt.AzrdContractNo))
                ' Each signed amount is decoded with 2 decimal places, matching the 2 decimals
                ' used for these fields in AsString.
                tempStruct.AzrdPayGross = QDBISignedNumToVar(CStr(sQDBIInt.AzrdPayGross), 2)
                tempStruct.AzrdEmpeRetAmt = QDBISignedNumToVar(CStr(sQDBIInt.AzrdEmpeRetAmt), 2)
                tempStruct.AzrdEmprRetAmt = QDBISignedNumToVar(CStr(sQDBIInt.AzrdEmprRetAmt), 2)
                tempStruct.AzrdEmpeLtdAmt = QDBISignedNumToVar(CStr(sQDBIInt.AzrdEmpeLtdAmt), 2)
                tempStruct.AzrdEmprLtdAmt = QDBISignedNumToVar(CStr(sQDBIInt.AzrdEmprLtdAmt), 2)
                tempStruct.AzrdACRAmt = QDBISignedNumToVar(CStr(sQDBIInt.AzrdACRAmt), 2)
                tempStruct.AzrdRtwType = HPStrToVBStr(CStr(sQDBIInt.AzrdRtwType))
                tempStruct.AzrdHoursWorked = QDBISignedNumToVar(CStr(sQDBIInt.AzrdHoursWorked), 2)
                tempStruct.AzrdPayType = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdPayType), 0)
                tempStruct.AzrdEmpType = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdEmpType), 0)
                tempStruct.AzrdAuditId = HPStrToVBStr(CStr(sQDBIInt.AzrdAuditId))
                tempStruct.AzrdAuditDate = HPUnsignedNumToVBDate(CStr(sQDBIInt.AzrdAuditDate))
                tempStruct.AzrdAuditTime = HPUnsignedNumToVar(CStr(sQDBIInt.AzrdAuditTime), 0)
                ' The structure is returned by value, so the caller gets its own copy.
                Return tempStruct


            Catch ex As Exception
                MsgBox("Error in Public " & "FromString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public " & "FromString" & ".  Class>RETSYS and structure>D_UT_RET_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function


        ''' <summary>
        ''' Serializes the current instance through AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Boxing the returned structure as the interface gives the caller a separate copy, so
        ''' later changes through the interface do not touch any other D_RET_AZ_DETAIL value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


    End Structure

    'define return master structure
    Partial Public Structure D_RET_AZ_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever
        '---parts from retriever
        'Create a place for a user's object to be stored with retriever:
        Public Tag As Object
        ''' <summary>
        ''' Like the detail record, this stays Nothing unless the New(dummy) constructor is used.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        'indicates if record should be updated
        Public IsDirty As Boolean

        '----structure data items
        Public DrmSsn As String
        Public DrmDiNo As String
        Public DrmLastName As String
        Public DrmFirstName As String
        Public DrmMidInit As String
        Public DrmAuditId As String
        Public DrmAuditDate As Date
        ''' <summary>
        ''' Master records hold only these identity and audit fields; no money amounts are carried
        ''' here.
        ''' </summary>
        Public DrmAuditTime As Integer

        ''' <summary>
        ''' A single shared instance whose marshaled size is what GetSize reports for every master
        ''' record.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        'PURPOSE: define constructor so that it can be used to set default values
        'NOTE: you cannot define a param-less constructor for a structure
        Public Sub New(ByVal dummy As String)
            ' The argument is ignored; this overload exists so Tag and ExtraData get fresh
            ' objects, which the default initializer leaves as Nothing.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The record has the QDBI layout alone, which AsString writes whatever the format, so
        ''' every format gets that size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Case and surrounding spaces are ignored when matching "QDBI", and every branch
            ' returns the marshaled size of the shared buffer.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
            End If
        End Function

    End Structure

End Class
