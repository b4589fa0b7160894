' Converts a printer record between its public fields and a fixed-width string, in one of two
' layouts chosen by a format name: "QDBI" selects QDBIStruct and any other text selects HPStruct.
' AsString pads or blanks each field, encodes it with QSSHPNET helpers into the matching shared
' scratch structure, and then serializes that structure. FromString decodes a string into the
' scratch structure and copies its fields into a new D_PRINTER. GetSize reports the record length
' for either layout, and ObjectToString and StringToObject expose the two conversions through
' IMasterfileRetriever. Every failure shows a message box and then throws ApplicationException.
Imports LorroZo.DatabaseAccessLayer
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL
    Partial Public Structure D_PRINTER
        Implements IMasterfileRetriever
        'QDBI Data Description Language
        'CLASS SYSCTL
        'STRUCT D_PRINTER
        'REMARK ************************************************************
        'REMARK ************************************************************
        'REMARK **                                                        **
        'REMARK **  MODIFICATIONS HISTORY:                                **                
        'REMARK **                                                        **
        'REMARK **  02/05/09      ADD GLOBALFLAG                          **
        'REMARK **                                                        **
        'REMARK ************************************************************    
        'ENTRY DPR_load PRINTER_BY_DPR_PRINTER_ID 
        'FIELD DprPrinterId TYPE STRING(16)	 LABEL "DprPrinterId"
        'FIELD DprPrinterClass TYPE STRING(30)	 LABEL "DprPrinterClass"
        'FIELD DprAuditId TYPE STRING(8)	 LABEL "DprAuditId"
        'FIELD DprAuditDate TYPE DATE	 LABEL "DprAuditDate"
        'FIELD DprAuditTime TYPE TIME	 LABEL "DprAuditTime"
        'FIELD DprDesc TYPE STRING(60)	 LABEL "DprDesc"
        'FIELD DprDefaultFormatFile TYPE STRING(30)	 LABEL "DprDefaultFormatFile"
        'FIELD DprDisabledFlag TYPE STRING(1)	 LABEL "DprDisabledFlag"
        'FIELD DprGlobalFlag TYPE STRING(1)	 LABEL "DprGlobalFlag"
        'FIELD DprFiller TYPE STRING(18)	 LABEL "DprFiller"
        'FIELD Pic TYPE STRING(18)	 LABEL "Pic"
        'END
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are allocated only by the one-argument constructor, and a D_PRINTER
        ''' declared without it leaves both Nothing. Neither is part of either serialized layout.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not set or read by the conversions here, and not written into either layout.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' Public values exchanged with the layouts: AsString reads them, and FromString fills a
        ''' new D_PRINTER with them. A Nothing string is written as blanks.
        ''' </summary>
        Public DprPrinterId As String
        Public DprPrinterClass As String
        Public DprAuditId As String
        ''' <summary>
        ''' Numeric in both layouts: the unsigned-number helpers convert them for QDBI, and the COMP
        ''' helpers convert them otherwise.
        ''' </summary>
        Public DprAuditDate As Date
        Public DprAuditTime As Integer
        Public DprDesc As String
        Public DprDefaultFormatFile As String
        Public DprDisabledFlag As String
        Public DprGlobalFlag As String
        ''' <summary>
        ''' DprFiller exists only in the HP layout and Pic only in the QDBI one, so each is written
        ''' and read by a single branch. After FromString, the field that does not belong to the
        ''' chosen format is Nothing.
        ''' </summary>
        Public DprFiller As String
        Public Pic As String
        ''' <summary>
        ''' The argument is ignored. A Structure cannot declare its own parameterless constructor,
        ''' so this one exists to allocate Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The format is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
        ''' or " QDBI" also selects the QDBI size. Any other text returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf boxes the shared instance, but the size depends only on the
                    ' layout, not on the values held in its fields.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' HPStruct sizes add up to 16+30+4+4+4+60+30+1+1+18 = 168 bytes, at one byte
                    ' per Char under ANSI marshaling.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' A Nothing or empty format does not match "QDBI" and falls to Case Else, producing
            ' the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Writes into the Shared sQDBIInt, so all D_PRINTER values use one scratch
                        ' record and each call overwrites the previous contents.
                        With sQDBIInt
                            ' Each string is padded to its field width before conversion, and
                            ' Nothing becomes that many spaces, so the helper always receives
                            ' input at least as long as the width. For example, DprPrinterId "LP1"
                            ' is passed as "LP1" plus 13 spaces with width 16.
                            If DprPrinterId IsNot Nothing Then
                                .DprPrinterId = QSSHPNET.VBStrToHPStr(DprPrinterId.PadRight(16), 16)
                            Else
                                .DprPrinterId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If DprPrinterClass IsNot Nothing Then
                                .DprPrinterClass = QSSHPNET.VBStrToHPStr(DprPrinterClass.PadRight(30), 30)
                            Else
                                .DprPrinterClass = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If DprAuditId IsNot Nothing Then
                                .DprAuditId = QSSHPNET.VBStrToHPStr(DprAuditId.PadRight(8), 8)
                            Else
                                .DprAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .DprAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DprAuditDate)
                            .DprAuditTime = QSSHPNET.VarToHPUnsignedNum(DprAuditTime, 8, 0)
                            If DprDesc IsNot Nothing Then
                                .DprDesc = QSSHPNET.VBStrToHPStr(DprDesc.PadRight(60), 60)
                            Else
                                .DprDesc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If DprDefaultFormatFile IsNot Nothing Then
                                .DprDefaultFormatFile = QSSHPNET.VBStrToHPStr(DprDefaultFormatFile.PadRight(30), 30)
                            Else
                                .DprDefaultFormatFile = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If DprDisabledFlag IsNot Nothing Then
                                .DprDisabledFlag = QSSHPNET.VBStrToHPStr(DprDisabledFlag.PadRight(1), 1)
                            Else
                                .DprDisabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DprGlobalFlag IsNot Nothing Then
                                .DprGlobalFlag = QSSHPNET.VBStrToHPStr(DprGlobalFlag.PadRight(1), 1)
                            Else
                                .DprGlobalFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Pic IsNot Nothing Then
                                .Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
                            Else
                                .Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                        End With
                        ' Serialization reads the fields just assigned, so the With block must
                        ' finish before this call.
                        AsString = sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If DprPrinterId IsNot Nothing Then
                                .DprPrinterId = QSSHPNET.VBStrToHPStr(DprPrinterId.PadRight(16), 16)
                            Else
                                .DprPrinterId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If DprPrinterClass IsNot Nothing Then
                                .DprPrinterClass = QSSHPNET.VBStrToHPStr(DprPrinterClass.PadRight(30), 30)
                            Else
                                .DprPrinterClass = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If DprAuditId IsNot Nothing Then
                                ' The HP layout reserves 4 positions for DprAuditId against 8 in
                                ' QDBI, so the width passed here is 4.
                                .DprAuditId = QSSHPNET.VBStrToHPStr(DprAuditId.PadRight(4), 4)
                            Else
                                .DprAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Date and time each take 4 positions in HPStruct and are encoded with
                            ' the COMP helpers, not the unsigned-number ones.
                            .DprAuditDate = QSSHPNET.VBDateToCOMP(DprAuditDate)
                            .DprAuditTime = QSSHPNET.VarToCOMP(DprAuditTime, 8, 0)
                            If DprDesc IsNot Nothing Then
                                .DprDesc = QSSHPNET.VBStrToHPStr(DprDesc.PadRight(60), 60)
                            Else
                                .DprDesc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If DprDefaultFormatFile IsNot Nothing Then
                                .DprDefaultFormatFile = QSSHPNET.VBStrToHPStr(DprDefaultFormatFile.PadRight(30), 30)
                            Else
                                .DprDefaultFormatFile = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If DprDisabledFlag IsNot Nothing Then
                                .DprDisabledFlag = QSSHPNET.VBStrToHPStr(DprDisabledFlag.PadRight(1), 1)
                            Else
                                .DprDisabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DprGlobalFlag IsNot Nothing Then
                                .DprGlobalFlag = QSSHPNET.VBStrToHPStr(DprGlobalFlag.PadRight(1), 1)
                            Else
                                .DprGlobalFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DprFiller IsNot Nothing Then
                                .DprFiller = QSSHPNET.VBStrToHPStr(DprFiller.PadRight(18), 18)
                            Else
                                .DprFiller = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                        End With
                        ' The branch above assigns all ten HPStruct fields, so this string depends
                        ' only on the current instance and not on what earlier calls left in
                        ' sHPInt.
                        AsString = sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Returns a new D_PRINTER built through the one-argument constructor, so Tag and ExtraData
        ''' are allocated. The instance this is called on keeps its field values, but the shared
        ''' scratch structure is replaced.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PRINTER
            Try
                Dim temp As New D_PRINTER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Assigned back to the shared field before any field is read, so the lines
                        ' below read the decoded record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each char array becomes a String and is decoded with the counterpart of
                        ' its encoder in AsString: HPStrToVBStr for text, and the HPUnsignedNum
                        ' decoders for the date and the time.
                        temp.DprPrinterId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprPrinterId))
                        temp.DprPrinterClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprPrinterClass))
                        temp.DprAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprAuditId))
                        temp.DprAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DprAuditDate))
                        temp.DprAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DprAuditTime), 0)
                        temp.DprDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprDesc))
                        temp.DprDefaultFormatFile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprDefaultFormatFile))
                        temp.DprDisabledFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprDisabledFlag))
                        temp.DprGlobalFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DprGlobalFlag))
                        temp.Pic = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Pic))
                    Case Else
                        ' The HP branch uses the COMP decoders for date and time and has no Pic,
                        ' which stays Nothing in the result.
                        sHPInt = sHPInt.FromString(str)
                        temp.DprPrinterId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprPrinterId))
                        temp.DprPrinterClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprPrinterClass))
                        temp.DprAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprAuditId))
                        temp.DprAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DprAuditDate))
                        temp.DprAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DprAuditTime), 0)
                        temp.DprDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprDesc))
                        temp.DprDefaultFormatFile = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprDefaultFormatFile))
                        temp.DprDisabledFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprDisabledFlag))
                        temp.DprGlobalFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprGlobalFlag))
                        temp.DprFiller = QSSHPNET.HPStrToVBStr(New String(sHPInt.DprFiller))
                End Select
                FromString = temp
            Catch ex As Exception
                ' The new exception carries the original message and stack trace as text inside
                ' its own message.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read: the string always comes from this instance, encoded in the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The D_PRINTER result is boxed as IMasterfileRetriever, so later changes to it do not
            ' affect this instance.
            Return FromString(str, DataFormatString)
        End Function

#Region "Variable Declarations"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Field order and SizeConst values fix the HP record offsets. DprDesc, for example,
            ''' starts at byte 58, after 16+30+4+4+4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend DprPrinterId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DprPrinterClass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DprAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DprAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DprAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend DprDesc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DprDefaultFormatFile As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DprDisabledFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DprGlobalFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend DprFiller As Char()
            ''' <summary>
            ''' Copies the structure into unmanaged memory, reads back its n bytes, and passes them
            ''' to ByteArrayToString to get one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim n As Integer
                Dim bArr() As Byte
                Dim ptr As IntPtr
                Try
                    n = Marshal.SizeOf(Me)
                    ReDim bArr(Marshal.SizeOf(Me) - 1)
                    ptr = Marshal.AllocHGlobal(n)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bArr, 0, n)
                    Finally
                        ' Freed in Finally so the block is released even when marshaling fails,
                        ' for instance when a char array is not exactly its SizeConst long.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PRINTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Shared scratch buffers for every D_PRINTER value: AsString fills one and serializes it,
        ''' FromString decodes into one, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

    End Structure
End Class
