' Converts M_TRANS_CTL records between their managed fields and fixed-width string images in one
' of two layouts, chosen by a format string: "QDBI" (after trimming and upper-casing) selects
' QDBIStruct, and any other value selects the nested HPStruct. AsString copies each public Mtc
' field into the shared scratch struct of the chosen layout through QSSHPNET converters, then
' marshals that struct to a string. FromString goes the other way: it parses a string into the
' same shared struct and converts each field back into a new M_TRANS_CTL. The two scratch structs
' are Shared, so every instance uses the same buffers. ObjectToString and StringToObject route the
' IMasterfileRetriever interface to these two methods, and the converting methods report failure
' with a message box followed by an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class RETSYS
    Partial Public Structure M_TRANS_CTL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData get values only in the String constructor. A structure made with New
        ''' M_TRANS_CTL() or left at its default keeps both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Any of the string fields may be Nothing, which AsString writes as spaces of the field's
        ''' width. The Date fields are value types and hold Date.MinValue until set.
        ''' </summary>
        Public MtcRetSystem As String
        Public MtcRepYear As String
        Public MtcRepMonth As String
        Public MtcStatus As String
        Public MtcDateOpened As Date
        Public MtcDateClosed As Date
        Public MtcDateReopened As Date
        Public MtcAuditId As String
        Public MtcAuditDate As Date
        ''' <summary>
        ''' AsString encodes this with arguments 8 and 0. FromString reads it back through CInt,
        ''' which throws OverflowException for a decoded value outside Int32, and that surfaces as
        ''' an ApplicationException.
        ''' </summary>
        Public MtcAuditTime As Int32
        ''' <summary>
        ''' These are single scratch buffers shared by all instances. Each AsString call assigns
        ''' every field before marshaling, and each FromString call replaces the whole struct, so
        ''' nothing from an earlier call leaks into the result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so a dummy argument is needed to
        ''' get a constructor that initializes Tag and ExtraData. Its value is ignored, and
        ''' FromString passes Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format is trimmed and upper-cased first, as AsString and FromString do, so "qdbi"
        ''' or " QDBI" returns the QDBI size. The HP layout declares four 2-char strings plus six
        ''' 4-char fields, 8 + 24 = 32 chars in all.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' Any format other than QDBI, including Nothing or an empty string, falls through to
            ' the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size in bytes. Under the default ANSI
                    ' character set each marshaled Char takes one byte, so the byte count equals
                    ' the char count.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box appears before the throw. The new ApplicationException does
                    ' not carry the caught exception as InnerException, so its details survive
                    ' only in the message text. Every handler below follows this pattern.
                    MsgBox("Error in GetSizeQDBI." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in GetSizeQDBI." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in GetSizeMPE." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is normalized once here, so "qdbi " and "QDBI" take the same branch.
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    With sQDBIInt
                        ' PadRight only lengthens, so "A" becomes "A " while a value longer than 2
                        ' chars is passed on at its full length. A Nothing value is replaced by
                        ' Space(2) instead of being padded.
                        If MtcRetSystem IsNot Nothing Then
                            .MtcRetSystem = CType(QSSHPNET.VBStrToHPStr(MtcRetSystem.PadRight(2), 2), Char())
                        Else
                            .MtcRetSystem = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MtcRepYear IsNot Nothing Then
                            ' In QDBI the year is 4 chars and goes through VBStrToQDBIYear with
                            ' the pattern "XXXX". The HP branch keeps a plain 2-char string.
                            .MtcRepYear = CType(QSSHPNET.VBStrToQDBIYear(MtcRepYear.PadRight(4), "XXXX"), Char())
                        Else
                            .MtcRepYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If MtcRepMonth IsNot Nothing Then
                            .MtcRepMonth = CType(QSSHPNET.VBStrToHPStr(MtcRepMonth.PadRight(2), 2), Char())
                        Else
                            .MtcRepMonth = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MtcStatus IsNot Nothing Then
                            .MtcStatus = CType(QSSHPNET.VBStrToHPStr(MtcStatus.PadRight(2), 2), Char())
                        Else
                            .MtcStatus = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The Date fields need no Nothing check because Date is a value type. QDBI
                        ' uses VBDateToHPUnsignedNum where the HP branch uses VBDateToCOMP.
                        .MtcDateOpened = CType(QSSHPNET.VBDateToHPUnsignedNum(MtcDateOpened), Char())
                        .MtcDateClosed = CType(QSSHPNET.VBDateToHPUnsignedNum(MtcDateClosed), Char())
                        .MtcDateReopened = CType(QSSHPNET.VBDateToHPUnsignedNum(MtcDateReopened), Char())
                        If MtcAuditId IsNot Nothing Then
                            ' The audit id is 8 chars in QDBI but 4 in HP, so for example "AB12"
                            ' pads to "AB12    " here.
                            .MtcAuditId = CType(QSSHPNET.VBStrToHPStr(MtcAuditId.PadRight(8), 8), Char())
                        Else
                            .MtcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .MtcAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(MtcAuditDate), Char())
                        .MtcAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(MtcAuditTime, 8, 0), Char())
                    End With
                    ' sQDBIInt now holds this instance's values in every field, and its own
                    ' AsString marshals them into the record string.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in public AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If MtcRetSystem IsNot Nothing Then
                            .MtcRetSystem = CType(QSSHPNET.VBStrToHPStr(MtcRetSystem.PadRight(2), 2), Char())
                        Else
                            .MtcRetSystem = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MtcRepYear IsNot Nothing Then
                            .MtcRepYear = CType(QSSHPNET.VBStrToHPStr(MtcRepYear.PadRight(2), 2), Char())
                        Else
                            .MtcRepYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MtcRepMonth IsNot Nothing Then
                            .MtcRepMonth = CType(QSSHPNET.VBStrToHPStr(MtcRepMonth.PadRight(2), 2), Char())
                        Else
                            .MtcRepMonth = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MtcStatus IsNot Nothing Then
                            .MtcStatus = CType(QSSHPNET.VBStrToHPStr(MtcStatus.PadRight(2), 2), Char())
                        Else
                            .MtcStatus = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The HP layout stores each date, the audit date and the audit time in a
                        ' 4-char field via the COMP converters.
                        .MtcDateOpened = CType(QSSHPNET.VBDateToCOMP(MtcDateOpened), Char())
                        .MtcDateClosed = CType(QSSHPNET.VBDateToCOMP(MtcDateClosed), Char())
                        .MtcDateReopened = CType(QSSHPNET.VBDateToCOMP(MtcDateReopened), Char())
                        If MtcAuditId IsNot Nothing Then
                            .MtcAuditId = CType(QSSHPNET.VBStrToHPStr(MtcAuditId.PadRight(4), 4), Char())
                        Else
                            .MtcAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .MtcAuditDate = CType(QSSHPNET.VBDateToCOMP(MtcAuditDate), Char())
                        ' The audit time is converted with arguments 8 and 0, as in the QDBI
                        ' branch, but through VarToCOMP.
                        .MtcAuditTime = CType(QSSHPNET.VarToCOMP(MtcAuditTime, 8, 0), Char())
                    End With
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in public AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fields of Me are never read. The result is always a new M_TRANS_CTL, and the shared
        ''' scratch struct for the chosen format is replaced as a side effect.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_TRANS_CTL
            Try
                ' Creating the result through the String constructor gives the returned record a
                ' non-Nothing Tag and ExtraData.
                Dim retObj As New M_TRANS_CTL(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The inner FromString returns a new struct parsed from str, and it is stored
                    ' back into the shared field before its arrays are read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    retObj.MtcRetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MtcRetSystem))
                    ' Decoding the year uses the pattern "XX", while encoding in AsString uses
                    ' "XXXX".
                    retObj.MtcRepYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.MtcRepYear), "XX")
                    retObj.MtcRepMonth = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MtcRepMonth))
                    retObj.MtcStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MtcStatus))
                    retObj.MtcDateOpened = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MtcDateOpened))
                    retObj.MtcDateClosed = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MtcDateClosed))
                    retObj.MtcDateReopened = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MtcDateReopened))
                    retObj.MtcAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MtcAuditId))
                    retObj.MtcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MtcAuditDate))
                    ' CInt throws OverflowException if the decoded number does not fit in Int32.
                    retObj.MtcAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MtcAuditTime), 0))
                Else
                    ' The HP branch mirrors the QDBI one, using COMPToVBDate and COMPToVar for the
                    ' numeric fields.
                    sHPInt = sHPInt.FromString(str)
                    retObj.MtcRetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.MtcRetSystem))
                    retObj.MtcRepYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.MtcRepYear))
                    retObj.MtcRepMonth = QSSHPNET.HPStrToVBStr(New String(sHPInt.MtcRepMonth))
                    retObj.MtcStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.MtcStatus))
                    retObj.MtcDateOpened = QSSHPNET.COMPToVBDate(New String(sHPInt.MtcDateOpened))
                    retObj.MtcDateClosed = QSSHPNET.COMPToVBDate(New String(sHPInt.MtcDateClosed))
                    retObj.MtcDateReopened = QSSHPNET.COMPToVBDate(New String(sHPInt.MtcDateReopened))
                    retObj.MtcAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MtcAuditId))
                    retObj.MtcAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MtcAuditDate))
                    retObj.MtcAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.MtcAuditTime), 0))
                End If
                FromString = retObj
            Catch ex As Exception
                MsgBox("Error in Public FromString." & _
                       "  Class>RETSYS and structure>M_TRANS_CTL." & _
                       "  message>" & ex.Message.ToString & _
                       "<stacktrace>" & ex.StackTrace.ToString)
                Throw New _
                   System.ApplicationException("Error in Public FromString." & _
                       "  Class>RETSYS and structure>M_TRANS_CTL." & _
                       "  message>" & ex.Message.ToString & _
                       "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. This instance is serialized with the given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returning the structure as the interface type boxes it, so the caller receives a
            ' copy.
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Field order here is the order of bytes in the record: four 2-char text fields, then
            ''' six 4-char fields for the dates, audit id, audit date and audit time.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend MtcRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend MtcRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend MtcRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend MtcStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcDateOpened() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcDateClosed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcDateReopened() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend MtcAuditTime() As Char
            ''' <summary>
            ''' Marshals the struct into unmanaged memory, copies those bytes into a managed array
            ''' and turns them into the record string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim iBuffer As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr reads every char array. The outer AsString assigns all
                        ' ten arrays before calling this.
                        Marshal.StructureToPtr(Me, iBuffer, True)
                        Marshal.Copy(iBuffer, byteArray, 0, size)
                    Finally
                        ' Freeing the buffer in Finally releases it even when marshaling or
                        ' copying fails.
                        Marshal.FreeHGlobal(iBuffer)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in Internal AsString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct and does not change Me. The caller assigns the result where
            ''' it is needed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_TRANS_CTL.HPStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts str to ANSI bytes, and PtrToStructure then
                    ' reads one full record width from that buffer, so a shorter str is first padded
                    ' with spaces to that length.
                    Dim iBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = _
                                  Marshal.PtrToStructure(iBuffer, Me.GetType())
                    ' PtrToStructure returns the value type boxed as Object, so it is unboxed here
                    ' into the HPStruct that is returned.
                    Dim box As HPStruct = If(obj Is Nothing, Nothing, _
                                               CType(obj, HPStruct))
                    ' The fields have already been copied into managed arrays, so the unmanaged
                    ' buffer can be freed before returning.
                    Marshal.FreeHGlobal(iBuffer)
                    FromString = box
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in Internal FromString." & _
                           "  Class>RETSYS and structure>M_TRANS_CTL." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
