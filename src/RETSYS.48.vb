Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSVBNet

Partial Public Class RETSYS
#Region "Structure Definitions"
    '
    '  Table: M_RCA_DISTRICT
    '  This table contains information regarding each of the business units that are authorized to sell RC 
    '  insurance as well as the RC agency offices. (ie. Adjuster Office)
    '

    Partial Public Structure M_RCA_DISTRICT
        Implements IMasterfileRetriever

        '  District No
        '  Default Business Unit for this District
        '  Default Office for this District
        '  Default Coverage Place for this District
        '  FOR PREMIUM.  default value "N".  Overtime Flag, not exactly sure 
        '  what it is.
        '  Default Written Month for this District - for Premium Process
        '  Default Written Day for this District - for Premium Process
        '  Default Written Hour for this District - for Premium Process
        '  Company Auto Default Option for this District
        '  Zone MRD - for Zone File
        '  Business Opportunity Percent to be paid to this District
        '  Business Opportunity Percent to be charged against Premium Writing
        '  Master table used directly in batch controls for both file maintenance
        '  and computer edit input file creation
        '  Default ac58_pc for this disctrict
        '  CC_Class for topper rep for this disctrict
        '  Standard audit info

        ''' <summary>
        ''' Builds a new record from one fixed-width row. DataFormatString picks the layout: only
        ''' "QDBI" (any case, surrounding blanks ignored) takes the QDBI branch, and every other
        ''' value takes the HP branch. Both branches fill the same fields in the same order, so a
        ''' field added to one branch must be added to the other.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_DISTRICT
            Try
                Dim strA As New M_RCA_DISTRICT(Nothing)
                ' The two layouts differ in width and position, so a row must be read with the
                ' layout it was written in. The wrong one does not fail here; it shifts every
                ' field after the first difference.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI district field is three characters wide against two in the HP
                    ' layout. That is why it goes through DeflateString with a width of 2 and not
                    ' through HPStrToVBStr as in the HP branch.
                    strA.MrdDiNo = DeflateString(sQDBIInt.MrdDiNo, 2, "0", True)
                    strA.MrdStrsUnitCode = HPStrToVBStr(sQDBIInt.MrdStrsUnitCode)
                    strA.MrdPersUnitCode = HPStrToVBStr(sQDBIInt.MrdPersUnitCode)
                    strA.MrdPersOfficeCode = HPStrToVBStr(sQDBIInt.MrdPersOfficeCode)
                    strA.MrdPersCoverageCode = HPStrToVBStr(sQDBIInt.MrdPersCoverageCode)
                    strA.MrdStrsOvertimeFlag = HPStrToVBStr(sQDBIInt.MrdStrsOvertimeFlag)
                    strA.MrdWscMo = HPStrToVBStr(sQDBIInt.MrdWscMo)
                    strA.MrdWscDa = HPStrToVBStr(sQDBIInt.MrdWscDa)
                    strA.MrdWscHr = HPStrToVBStr(sQDBIInt.MrdWscHr)
                    strA.MrdPersOption = HPStrToVBStr(sQDBIInt.MrdPersOption)
                    strA.MrdStrsOption = HPStrToVBStr(sQDBIInt.MrdStrsOption)
                    ' QDBI stores these percents as eight characters, not four packed bytes, so
                    ' they need QDBISignedNumToVar and not the COMP-3 routine the HP branch uses.
                    strA.MrdPersBoPercent = QDBISignedNumToVar(sQDBIInt.MrdPersBoPercent, 7)
                    strA.MrdStrsBoPercent = QDBISignedNumToVar(sQDBIInt.MrdStrsBoPercent, 7)
                    ' Indices 0 through 9 are written from the ten separate slot fields, so
                    ' MrdControlRs must already hold ten elements when strA is built.
                    strA.MrdControlRs(0) = HPStrToVBStr(sQDBIInt.MrdControlRs_1)
                    strA.MrdControlRs(1) = HPStrToVBStr(sQDBIInt.MrdControlRs_2)
                    strA.MrdControlRs(2) = HPStrToVBStr(sQDBIInt.MrdControlRs_3)
                    strA.MrdControlRs(3) = HPStrToVBStr(sQDBIInt.MrdControlRs_4)
                    strA.MrdControlRs(4) = HPStrToVBStr(sQDBIInt.MrdControlRs_5)
                    strA.MrdControlRs(5) = HPStrToVBStr(sQDBIInt.MrdControlRs_6)
                    strA.MrdControlRs(6) = HPStrToVBStr(sQDBIInt.MrdControlRs_7)
                    strA.MrdControlRs(7) = HPStrToVBStr(sQDBIInt.MrdControlRs_8)
                    strA.MrdControlRs(8) = HPStrToVBStr(sQDBIInt.MrdControlRs_9)
                    strA.MrdControlRs(9) = HPStrToVBStr(sQDBIInt.MrdControlRs_10)
                    strA.MrdStrsAc58Pc = HPStrToVBStr(sQDBIInt.MrdStrsAc58Pc)
                    strA.MrdStrsRepCcClass = HPStrToVBStr(sQDBIInt.MrdStrsRepCcClass)
                    strA.MrdPersDivisionId = HPStrToVBStr(sQDBIInt.MrdPersDivisionId)
                    strA.MrdRfu = HPStrToVBStr(sQDBIInt.MrdRfu)
                    strA.MrdAuditId = HPStrToVBStr(sQDBIInt.MrdAuditId)
                    ' QDBI audit date and time are eight unsigned characters each, so they use the
                    ' HP unsigned converters and not the COMP routines the HP branch uses.
                    strA.MrdAuditDate = HPUnsignedNumToVBDate(sQDBIInt.MrdAuditDate)
                    ' CInt rounds to the nearest whole number and throws OverflowException past
                    ' Integer range; the Catch below turns that into an ApplicationException.
                    ' Seven digits reach at most 9,999,999, well inside 2,147,483,647.
                    strA.MrdAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.MrdAuditTime, 0))  'form.field.precision.0
                Else
                    ' The HP parse writes into the shared sHPInt, and the fields below are then
                    ' copied out of it. Nothing may reparse between these two steps.
                    sHPInt = sHPInt.FromString(str)
                    strA.MrdDiNo = HPStrToVBStr(sHPInt.MrdDiNo)
                    strA.MrdStrsUnitCode = HPStrToVBStr(sHPInt.MrdStrsUnitCode)
                    strA.MrdPersUnitCode = HPStrToVBStr(sHPInt.MrdPersUnitCode)
                    strA.MrdPersOfficeCode = HPStrToVBStr(sHPInt.MrdPersOfficeCode)
                    strA.MrdPersCoverageCode = HPStrToVBStr(sHPInt.MrdPersCoverageCode)
                    strA.MrdStrsOvertimeFlag = HPStrToVBStr(sHPInt.MrdStrsOvertimeFlag)
                    strA.MrdWscMo = HPStrToVBStr(sHPInt.MrdWscMo)
                    strA.MrdWscDa = HPStrToVBStr(sHPInt.MrdWscDa)
                    strA.MrdWscHr = HPStrToVBStr(sHPInt.MrdWscHr)
                    strA.MrdPersOption = HPStrToVBStr(sHPInt.MrdPersOption)
                    strA.MrdStrsOption = HPStrToVBStr(sHPInt.MrdStrsOption)
                    strA.MrdPersBoPercent = COMP3ToVar(sHPInt.MrdPersBoPercent, 0, 7)
                    strA.MrdStrsBoPercent = COMP3ToVar(sHPInt.MrdStrsBoPercent, 0, 7)
                    strA.MrdControlRs(0) = HPStrToVBStr(sHPInt.MrdControlRs_1)
                    strA.MrdControlRs(1) = HPStrToVBStr(sHPInt.MrdControlRs_2)
                    strA.MrdControlRs(2) = HPStrToVBStr(sHPInt.MrdControlRs_3)
                    strA.MrdControlRs(3) = HPStrToVBStr(sHPInt.MrdControlRs_4)
                    strA.MrdControlRs(4) = HPStrToVBStr(sHPInt.MrdControlRs_5)
                    strA.MrdControlRs(5) = HPStrToVBStr(sHPInt.MrdControlRs_6)
                    strA.MrdControlRs(6) = HPStrToVBStr(sHPInt.MrdControlRs_7)
                    strA.MrdControlRs(7) = HPStrToVBStr(sHPInt.MrdControlRs_8)
                    strA.MrdControlRs(8) = HPStrToVBStr(sHPInt.MrdControlRs_9)
                    strA.MrdControlRs(9) = HPStrToVBStr(sHPInt.MrdControlRs_10)
                    strA.MrdStrsAc58Pc = HPStrToVBStr(sHPInt.MrdStrsAc58Pc)
                    strA.MrdStrsRepCcClass = HPStrToVBStr(sHPInt.MrdStrsRepCcClass)
                    strA.MrdPersDivisionId = HPStrToVBStr(sHPInt.MrdPersDivisionId)
                    strA.MrdRfu = HPStrToVBStr(sHPInt.MrdRfu)
                    strA.MrdAuditId = HPStrToVBStr(sHPInt.MrdAuditId)
                    strA.MrdAuditDate = COMPToVBDate(sHPInt.MrdAuditDate)
                    strA.MrdAuditTime = CInt(COMPToVar(sHPInt.MrdAuditTime, 0))  '  form.field.precision.0
                End If
                Return strA
            Catch ex As Exception
                ' Every failure first shows a message box, which waits until dismissed in an
                ' interactive session. The caller then gets an ApplicationException that carries
                ' the original message and stack trace as text, not as InnerException.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' M_RCA_DISTRICT is a structure, so the result is a boxed copy. Changes made through the
        ''' interface do not reach any other copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' Byte image of an HP row. Fields are marshalled in declaration order at one byte per
        ''' character, so each SizeConst is a byte width and the widths add up to 114 bytes.
        ''' Changing or reordering any field moves every field after it.
        ''' </summary>
        Private Structure HPStruct
            '  District No
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdDiNo As Char() '  PIC X(02)
            '  Default Business Unit for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdStrsUnitCode As Char() '  PIC X(04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdPersUnitCode As Char() '  PIC X(04)
            '  Default Office for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdPersOfficeCode As Char() '  PIC X(06)
            '  Default Coverage Place for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdPersCoverageCode As Char() '  PIC X(06)
            '  FOR PREMIUM.  default value "N".  Overtime Flag, not exactly sure 
            '  what it is.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdStrsOvertimeFlag As Char() '  PIC X(02)
            '  Default Written Month for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscMo As Char() '  PIC X(04)
            '  Default Written Day for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscDa As Char() '  PIC X(04)
            '  Default Written Hour for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscHr As Char() '  PIC X(04)
            '  Company Auto Default Option for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdPersOption As Char() '  PIC X(01)
            '  Zone MRD - for Zone File
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsOption As Char() '  PIC X(01)
            '  Business Opportunity Percent to be paid to this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdPersBoPercent As Char() '  PIC S9(08) COMP-3
            '  Business Opportunity Percent to be charged against Premium Writing
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdStrsBoPercent As Char() '  PIC S9(08) COMP-3
            '  Master table used directly in batch controls for both file maintenance
            '  and computer edit input file creation
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_1 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_2 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_3 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_4 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_5 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_6 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_7 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_8 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_9 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_10 As Char() '  PIC X(02)
            '  Default ac58_pc for this disctrict
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsAc58Pc As Char() '  PIC X(01)
            '  CC_Class for topper rep for this disctrict
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsRepCcClass As Char() '  PIC X(01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrdPersDivisionId As Char() '  PIC X(10)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend MrdRfu As Char() '  PIC X(24)
            '  Standard audit info
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdAuditId As Char() '  PIC X(04)
            ''' <summary>
            ''' A packed S9(07) value holds seven digit nibbles plus a sign nibble: 8 nibbles, 4
            ''' bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdAuditDate As Char() '  PIC S9(07) COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdAuditTime As Char() '  PIC S9(07) COMP-3
            '
            '  HP3000 routines
            '
            Friend Function AsString() As String
                Try
                    ' Me is boxed for each Marshal call. The size is the same 114 bytes each time,
                    ' and the buffer is sized to match so Marshal.Copy fills it exactly.
                    Dim StringSize As Integer = Marshal.SizeOf(Me)
                    Dim itmBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    'Allocate unmanaged memory
                    Dim ptrItem As IntPtr = Marshal.AllocHGlobal(StringSize)

                    'Copy structure to allocated memory
                    Try
                        Marshal.StructureToPtr(Me, ptrItem, True)

                        'Copy from allocated memory to structure
                        Marshal.Copy(ptrItem, itmBuffer, 0, StringSize)
                        ' The unmanaged block is freed after Marshal.Copy has taken the bytes out of
                        ' it, or by the Finally when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptrItem)
                    End Try
                    ' Each byte becomes one character, so the returned string has one character
                    ' per byte of the structure.
                    AsString = ByteArrayToString(itmBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function      'AsString

            ''' <summary>
            ''' Parses an HP row into a new HPStruct. A shorter str is first padded with spaces to
            ''' 114 characters, since PtrToStructure reads the full structure size from the converted
            ''' buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim intStructSize As Integer
                    Dim ptr As IntPtr
                    Dim retval As HPStruct

                    intStructSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi turns each character back into one byte through the
                    ' system ANSI code page. That is the same mapping Chr uses in
                    ' ByteArrayToString, so packed bytes above 127 come back unchanged only when
                    ' both ends run with the same code page.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))
                    retval = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)

                    ' PtrToStructure copies the data into new managed char arrays, so retval stays
                    ' valid after the buffer is freed.
                    Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function      'FromString

            ''' <summary>
            ''' Turns a marshalled byte image back into text, one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a row of blanks the width of the HP structure
                        ' (114 characters), not an empty string.
                        ByteArrayToString = New String(CChar(Space(1)), intStructSize)

                        Return ByteArrayToString
                    End If

                    Dim retval As String = ""
                    Dim b As Byte

                    ' Chr maps 0 to 127 as ASCII and 128 to 255 through the current ANSI code
                    ' page, which matters for the packed numeric fields.
                    For Each b In byteArray
                        retval &= Chr(b).ToString
                    Next
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As Encoding = New UnicodeEncoding
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

        '
        '  QDBI routines
        '
        Partial Private Structure QDBIStruct
            '
            '  District No
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MrdDiNo As Char() '  PIC X(02)
            '  Default Business Unit for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdStrsUnitCode As Char() '  PIC X(04)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdPersUnitCode As Char() '  PIC X(04)
            '  Default Office for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdPersOfficeCode As Char() '  PIC X(06)
            '  Default Coverage Place for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdPersCoverageCode As Char() '  PIC X(06)
            '  FOR PREMIUM.  default value "N".  Overtime Flag, not exactly sure 
            '  what it is.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdStrsOvertimeFlag As Char() '  PIC X(02)
            '  Default Written Month for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscMo As Char() '  PIC X(04)
            '  Default Written Day for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscDa As Char() '  PIC X(04)
            '  Default Written Hour for this District - for Premium Process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdWscHr As Char() '  PIC X(04)
            '  Company Auto Default Option for this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdPersOption As Char() '  PIC X(01)
            '  Zone MRD - for Zone File
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsOption As Char() '  PIC X(01)
            '  Business Opportunity Percent to be paid to this District
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdPersBoPercent As Char() '  PIC S9(08) COMP-3
            '  Business Opportunity Percent to be charged against Premium Writing
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdStrsBoPercent As Char() '  PIC S9(08) COMP-3
            '  Master table used directly in batch controls for both file maintenance
            '  and computer edit input file creation
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_1 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_2 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_3 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_4 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_5 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_6 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_7 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_8 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_9 As Char() '  PIC X(02)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdControlRs_10 As Char() '  PIC X(02)
            '  Default ac58_pc for this disctrict
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsAc58Pc As Char() '  PIC X(01)
            '  CC_Class for topper rep for this disctrict
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdStrsRepCcClass As Char() '  PIC X(01)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrdPersDivisionId As Char() '  PIC X(10)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend MrdRfu As Char() '  PIC X(24)
            '  Standard audit info
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdAuditId As Char() '  PIC X(04)
            ''' <summary>
            ''' QDBI audit id, date and time are eight characters each against four in the HP
            ''' layout. With the three-character district number and the eight-character percents,
            ''' the QDBI row totals 135 bytes, and every later offset depends on these widths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdAuditDate As Char() '  PIC S9(07) COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdAuditTime As Char() '  PIC S9(07) COMP-3

            ''' <summary>
            ''' Same marshalling steps as the HP AsString, applied to the 135-byte QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StringSize As Integer = Marshal.SizeOf(Me)
                    Dim itmBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    'Allocate unmanaged memory
                    Dim ptrItem As IntPtr = Marshal.AllocHGlobal(StringSize)

                    'Copy structure to allocated memory
                    Try
                        Marshal.StructureToPtr(Me, ptrItem, True)

                        'Copy from allocated memory to structure
                        Marshal.Copy(ptrItem, itmBuffer, 0, StringSize)

                    Finally
                        Marshal.FreeHGlobal(ptrItem)
                    End Try
                    AsString = ByteArrayToString(itmBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function      'AsString

        End Structure 'QDBIStruct

    End Structure 'M_RCA_DISTRICT
#End Region


End Class 'RETSYS
