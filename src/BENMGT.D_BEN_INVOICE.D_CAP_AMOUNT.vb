' Converts a benefit cap amount record between its managed fields and a fixed-width flat string in
' one of two byte layouts, chosen by a format name: "QDBI", or the HP layout for any other name.
' AsString passes each field through a QSSHPNET conversion into a shared marshalling structure,
' copies that structure's bytes out of unmanaged memory and maps each byte to one character.
' FromString runs the reverse: it parses the string into the same shared structure and converts
' each character array back into a field of a new D_CAP_AMOUNT. The two shared structures,
' sQDBIInt and sHPInt, are reused by every value of the type, so each call overwrites what the
' previous call left in them. GetSize reports the byte length of either layout, and the
' IMasterfileRetriever methods forward to AsString and FromString.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlTypes
Imports System.Runtime.InteropServices

Partial Public Class BENMGT

#Region "Structures"

    Partial Public Structure D_BEN_INVOICE
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Marshals this structure into an unmanaged buffer of exactly SizeOf bytes, copies
            ''' those bytes into a managed array and turns each byte into one character, so the
            ''' string is as long as the layout. The buffer is freed in the inner Finally even when
            ''' StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structureByteSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray((Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(structureByteSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, structureByteSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try
                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    ' Every error path in this file first shows a modal message box and then
                    ' throws an ApplicationException. The original message and stack trace are
                    ' kept only as text, so callers see an ApplicationException rather than the
                    ' original exception type.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a flat string into a new QDBIStruct. Me supplies only the size and the
            ''' runtime type, and the structure returned is a separate value from Me.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structureByteSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI
                    ' code page plus a terminating null; PtrToStructure then reads SizeOf(Me)
                    ' bytes, so a shorter str is first padded with spaces to that many
                    ' characters.
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structureByteSize)))
                    ' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy and fills each
                    ' fixed-length field of the new structure in declaration order.
                    Dim retStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps each byte to its character in the current ANSI code page, so the string has
            ''' exactly one character per byte. A Nothing array instead yields spaces as long as the
            ''' QDBI layout, whatever layout called.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim newString As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        newString.Append(Chr(b))
                    Next
                    Return newString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_BEN_INVOICE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure D_CAP_AMOUNT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Not written to either flat layout. FromString gives each result it builds a new empty
        ''' object here.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Extra data kept beside the record. It is never serialized, and after the dummy-argument
        ''' constructor or FromString it is a new empty dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)


        'Properties from Table
        Public IsDirty As Boolean

        'KEY FIELDS FIRST
        Public BcaDiNo As String     ' Data Item number
        Public BcaCode As String     ' Data Item Beneficiary
        ''' <summary>
        ''' Written only by the HP layout, where it is padded to 2 characters.
        ''' </summary>
        Public BcaDist As String
        Public BcaDateStart As Date  ' Effective Start date
        Public BcaDateEnd As Date    ' Effective End date
        'STANDARD FIELDS
        Public BcaCapAmount As Double    ' Amount to go to the employer
        Public BcaBillingBasis As String     ' How do we bill the basis for this
        Public BcaProrateFlag As String  ' Proration Flag
        Public BcaCashOutFlag As String  ' Cash out flag
        'AUDIT FIELDS
        Public BcaAuditDate As Date
        ''' <summary>
        ''' Held as an Integer here and converted at width 6 for the HP layout and width 8 for the
        ''' QDBI layout.
        ''' </summary>
        Public BcaAuditTime As Integer
        Public BcaAuditId As String
        ''' <summary>
        ''' Only the HP layout carries this field, as 50 characters. A QDBI FromString leaves it
        ''' Nothing.
        ''' </summary>
        Public BcaRfu As String


        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field is a fixed-length character array. Under the default ANSI marshalling
            ''' each Char takes one byte, so the layout is 2+6+2+4+4+4+2+1+1+4+4+4+50 = 88 bytes, in
            ''' this field order. StructureToPtr expects every array to hold exactly its SizeConst
            ''' elements.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BcaDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BcaCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BcaDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaDateEnd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaCapAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BcaBillingBasis As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcaProrateFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcaCashOutFlag As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BcaAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend BcaRfu As Char()

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as QDBIStruct.AsString, applied here to the
            ''' 88-byte HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structureByteSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray((Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(structureByteSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, structureByteSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try
                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Shared buffers for the two layouts. AsString fills one field by field, and FromString
        ''' replaces one with the parsed structure. Every D_CAP_AMOUNT value and every call uses the
        ''' same pair, so each call overwrites the contents left by the previous one.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this unused argument lets
        ''' the constructor set Tag and ExtraData. A value created as New D_CAP_AMOUNT() or as a
        ''' default leaves both fields Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()

        End Sub
        ''' <summary>
        ''' Trims and upper-cases the name before matching "QDBI", as AsString and FromString
        ''' do, so "qdbi" here returns the QDBI size, matching the layout they use.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            Else
                ' Any name other than QDBI, after trimming and upper-casing, gets the HP layout
                ' size of 88 bytes.
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Picks the layout from the trimmed, upper-cased format name, copies this record into the
        ''' matching shared structure and then marshals that structure. Any name other than QDBI
        ''' falls to the HP branch.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A field that is Nothing becomes spaces of the field width. Otherwise
                            ' PadRight lengthens a short value to the width but leaves a longer
                            ' value untouched, so the conversion receives it whole.
                            If BcaDiNo IsNot Nothing Then
                                ' The QDBI layout handles the data item number at width 3 with the
                                ' fill character "0". The HP branch gives it width 2.
                                .BcaDiNo = QSSHPNET.InflateString(BcaDiNo.PadRight(3), 3, "0", False)
                            Else
                                .BcaDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If BcaCode IsNot Nothing Then
                                .BcaCode = QSSHPNET.VBStrToHPStr(BcaCode.PadRight(6), 6)
                            Else
                                .BcaCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .BcaDateStart = QSSHPNET.VBDateToHPUnsignedNum(BcaDateStart)
                            .BcaDateEnd = QSSHPNET.VBDateToHPUnsignedNum(BcaDateEnd)
                            ' The QDBI branch converts the amount with its signed-number
                            ' conversion, while the HP branch uses VarToCOMP3 with the same 5 and
                            ' 2.
                            .BcaCapAmount = QSSHPNET.VarToQDBISignedNum(BcaCapAmount, 5, 2)
                            If BcaBillingBasis IsNot Nothing Then
                                .BcaBillingBasis = QSSHPNET.VBStrToHPStr(BcaBillingBasis.PadRight(2), 2)
                            Else
                                .BcaBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BcaProrateFlag IsNot Nothing Then
                                .BcaProrateFlag = QSSHPNET.VBStrToHPStr(BcaProrateFlag.PadRight(1), 1)
                            Else
                                .BcaProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If BcaCashOutFlag IsNot Nothing Then
                                .BcaCashOutFlag = QSSHPNET.VBStrToHPStr(BcaCashOutFlag.PadRight(1), 1)
                            Else
                                .BcaCashOutFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .BcaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BcaAuditDate)
                            ' The audit time is converted at width 8 here and at width 6 in the HP
                            ' branch.
                            .BcaAuditTime = QSSHPNET.VarToHPUnsignedNum(BcaAuditTime, 8, 0)
                            If BcaAuditId IsNot Nothing Then
                                .BcaAuditId = QSSHPNET.VBStrToHPStr(BcaAuditId.PadRight(8), 8)
                            Else
                                .BcaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                        End With
                        ' Marshals the shared structure that was just filled. The result is as
                        ' long as GetSize("QDBI") reports.
                        Return (sQDBIInt.AsString)
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' The HP branch writes the district and the 50-character BcaRfu, which the
                        ' QDBI branch does not set.
                        With sHPInt
                            If BcaDiNo IsNot Nothing Then
                                .BcaDiNo = QSSHPNET.VBStrToHPStr(BcaDiNo.PadRight(2), 2)
                            Else
                                .BcaDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BcaCode IsNot Nothing Then
                                .BcaCode = QSSHPNET.VBStrToHPStr(BcaCode.PadRight(6), 6)
                            Else
                                .BcaCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If BcaDist IsNot Nothing Then
                                .BcaDist = QSSHPNET.VBStrToHPStr(BcaDist.PadRight(2), 2)
                            Else
                                .BcaDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .BcaDateStart = QSSHPNET.VBDateToCOMP(BcaDateStart)
                            .BcaDateEnd = QSSHPNET.VBDateToCOMP(BcaDateEnd)
                            .BcaCapAmount = QSSHPNET.VarToCOMP3(BcaCapAmount, 5, 2)
                            If BcaBillingBasis IsNot Nothing Then
                                .BcaBillingBasis = QSSHPNET.VBStrToHPStr(BcaBillingBasis.PadRight(2), 2)
                            Else
                                .BcaBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BcaProrateFlag IsNot Nothing Then
                                .BcaProrateFlag = QSSHPNET.VBStrToHPStr(BcaProrateFlag.PadRight(1), 1)
                            Else
                                .BcaProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If BcaCashOutFlag IsNot Nothing Then
                                .BcaCashOutFlag = QSSHPNET.VBStrToHPStr(BcaCashOutFlag.PadRight(1), 1)
                            Else
                                .BcaCashOutFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The HP branch converts dates with VBDateToCOMP, while the QDBI
                            ' branch uses the unsigned-number date conversion.
                            .BcaAuditDate = QSSHPNET.VBDateToCOMP(BcaAuditDate)
                            .BcaAuditTime = QSSHPNET.VarToCOMP(BcaAuditTime, 6, 0)
                            If BcaAuditId IsNot Nothing Then
                                .BcaAuditId = QSSHPNET.VBStrToHPStr(BcaAuditId.PadRight(4), 4)
                            Else
                                .BcaAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BcaRfu IsNot Nothing Then
                                .BcaRfu = QSSHPNET.VBStrToHPStr(BcaRfu.PadRight(50), 50)
                            Else
                                .BcaRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                        End With
                        ' For any non-QDBI name the returned string is 88 characters, matching
                        ' GetSize for that name.
                        Return (sHPInt.AsString)
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

            End Select
        End Function
        ''' <summary>
        ''' Builds a new record from str and reads none of this instance's fields. The parsed
        ''' structure stays in the shared buffer after the method returns, until the next call
        ''' replaces it.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_CAP_AMOUNT
            Try
                ' The dummy-argument constructor gives the result a fresh Tag and ExtraData.
                Dim thisStruct As D_CAP_AMOUNT = New D_CAP_AMOUNT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Replaces the shared QDBI buffer with the structure parsed from str, then
                        ' reads each field from that buffer.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' The data item number is read back at width 2 with the fill character
                            ' "0", after being written at width 3.
                            thisStruct.BcaDiNo = QSSHPNET.DeflateString(New String(.BcaDiNo), 2, "0", True)
                            thisStruct.BcaCode = QSSHPNET.HPStrToVBStr(New String(.BcaCode))
                            thisStruct.BcaDist = QSSHPNET.DeflateString(New String(.BcaDiNo), 2, "0", True)
                            thisStruct.BcaDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(.BcaDateStart))
                            thisStruct.BcaDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(.BcaDateEnd))
                            ' Only the scale argument 2 is passed when reading the amount back.
                            thisStruct.BcaCapAmount = QSSHPNET.QDBISignedNumToVar(New String(.BcaCapAmount), 2)
                            thisStruct.BcaBillingBasis = QSSHPNET.HPStrToVBStr(New String(.BcaBillingBasis))
                            thisStruct.BcaProrateFlag = QSSHPNET.HPStrToVBStr(New String(.BcaProrateFlag))
                            thisStruct.BcaCashOutFlag = QSSHPNET.HPStrToVBStr(New String(.BcaCashOutFlag))
                            thisStruct.BcaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.BcaAuditDate))
                            thisStruct.BcaAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.BcaAuditTime), 0)
                            thisStruct.BcaAuditId = QSSHPNET.HPStrToVBStr(New String(.BcaAuditId))
                        End With
                    Case Else
                        ' Replaces the shared HP buffer with the parsed structure, then converts
                        ' all 13 arrays, including BcaRfu.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            thisStruct.BcaDiNo = QSSHPNET.HPStrToVBStr(New String(.BcaDiNo))
                            thisStruct.BcaCode = QSSHPNET.HPStrToVBStr(New String(.BcaCode))
                            thisStruct.BcaDist = QSSHPNET.HPStrToVBStr(New String(.BcaDist))
                            thisStruct.BcaDateStart = QSSHPNET.COMPToVBDate(New String(.BcaDateStart))
                            thisStruct.BcaDateEnd = QSSHPNET.COMPToVBDate(New String(.BcaDateEnd))
                            ' The amount is read back with the same 5 and 2 that VarToCOMP3
                            ' received when it was written.
                            thisStruct.BcaCapAmount = QSSHPNET.COMP3ToVar(New String(.BcaCapAmount), 5, 2)
                            thisStruct.BcaBillingBasis = QSSHPNET.HPStrToVBStr(New String(.BcaBillingBasis))
                            thisStruct.BcaProrateFlag = QSSHPNET.HPStrToVBStr(New String(.BcaProrateFlag))
                            thisStruct.BcaCashOutFlag = QSSHPNET.HPStrToVBStr(New String(.BcaCashOutFlag))
                            thisStruct.BcaAuditDate = QSSHPNET.COMPToVBDate(New String(.BcaAuditDate))
                            ' The audit time is read back with the argument 0, and its width comes
                            ' from the 4-character array.
                            thisStruct.BcaAuditTime = QSSHPNET.COMPToVar(New String(.BcaAuditTime), 0)
                            thisStruct.BcaAuditId = QSSHPNET.HPStrToVBStr(New String(.BcaAuditId))
                            thisStruct.BcaRfu = QSSHPNET.HPStrToVBStr(New String(.BcaRfu))
                        End With
                End Select
                Return thisStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_CAP_AMOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this record itself in the named format by forwarding to AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the new record boxed as IMasterfileRetriever, so callers must cast it back to
        ''' D_CAP_AMOUNT to reach its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
