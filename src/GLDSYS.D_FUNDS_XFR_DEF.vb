' Converts a funds-transfer record between its field values and a fixed-width text record in one
' of two layouts, picked by a format string: "QDBI", or the HP layout for any other value.
' AsString pads each field to its width in the chosen layout, writes it into that layout's staging
' structure, and returns the structure's own string form. FromString runs the other way: it parses
' the text into the same staging structure and copies each field into a new record. The Shared
' GetSize reads sQDBIInt and sHPInt, so those two staging structures are shared by all instances,
' and each conversion overwrites the one it uses before reading it back. ObjectToString and
' StringToObject expose the two conversions through IMasterfileRetriever, and any failure shows a
' message box before it is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System


Partial Public Class GLDSYS
    Partial Public Structure D_FUNDS_XFR_DEF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns Marshal.SizeOf of the staging structure for the layout. The size comes from that
        ''' structure's declared field layout, so it does not depend on any record's data.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased here, as AsString and FromString do. Any
            ' value other than "QDBI" gives the HP size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch excep As Exception
                    ' The text names GetSizeQDBI here and GetSizeMPE in the other branch, so the
                    ' message shows which layout's size failed.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text,
                    ' with no InnerException. It is thrown only after the user closes the message
                    ' box.
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)

                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)

                End Try

            End If
        End Function

        ''' <summary>
        ''' Each text field is right-padded with spaces to its layout width, and a field that is
        ''' Nothing is sent as spaces of that width, so the converter always gets at least the full
        ''' width. For example, FxdCtl = Nothing becomes Space(1), and FxdName = "FUND" becomes
        ''' "FUND" followed by 12 spaces. PadRight never shortens a string, so a value longer than
        ''' its width reaches the converter at its full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim myDataFormatString As String = Trim(UCase(DataFormatString))
            If (myDataFormatString = "QDBI") Then
                Try
                    ' Only the reference fields FxdRefDist, FxdRefYear and FxdRefType are written
                    ' in this layout. Nothing is written for FxdDiNo, FxdYrNo or FxdType, and
                    ' FromString rebuilds those three from the reference fields.
                    With sQDBIInt
                        If Not FxdRefDist Is Nothing Then
                            ' FxdRefDist is 3 wide here but 2 wide in the HP layout. It goes
                            ' through InflateString with a "0" fill rather than VBStrToHPStr,
                            ' after "7" has been padded to "7" plus two spaces.
                            .FxdRefDist = QSSHPNET.InflateString(FxdRefDist.PadRight(3), 3, "0", False)
                        Else
                            .FxdRefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not FxdRefYear Is Nothing Then
                            ' The year is padded to 4 and written with the "XXXX" pattern.
                            ' FromString reads it back with the "XX" pattern, which is the
                            ' 2-character width the HP layout gives this field.
                            .FxdRefYear = QSSHPNET.VBStrToQDBIYear(FxdRefYear.PadRight(4), "XXXX")
                        Else
                            .FxdRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not FxdRefType Is Nothing Then
                            .FxdRefType = QSSHPNET.VBStrToHPStr(FxdRefType.PadRight(2), 2)
                        Else
                            .FxdRefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdClass Is Nothing Then
                            .FxdClass = QSSHPNET.VBStrToHPStr(FxdClass.PadRight(4), 4)
                        Else
                            .FxdClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not FxdCtl Is Nothing Then
                            .FxdCtl = QSSHPNET.VBStrToHPStr(FxdCtl.PadRight(1), 1)
                        Else
                            .FxdCtl = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not FxdRfu1 Is Nothing Then
                            .FxdRfu1 = QSSHPNET.VBStrToHPStr(FxdRfu1.PadRight(1), 1)
                        Else
                            .FxdRfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not FxdName Is Nothing Then
                            .FxdName = QSSHPNET.VBStrToHPStr(FxdName.PadRight(16), 16)
                        Else
                            .FxdName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If Not FxdAcctclass Is Nothing Then
                            ' FxdAcctclass is 50 wide in this layout and 40 in the HP layout, so a
                            ' value of up to 50 characters fits here.
                            .FxdAcctclass = QSSHPNET.VBStrToHPStr(FxdAcctclass.PadRight(50), 50)
                        Else
                            .FxdAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        If Not FxdDueFromOb Is Nothing Then
                            .FxdDueFromOb = QSSHPNET.VBStrToHPStr(FxdDueFromOb.PadRight(8), 8)
                        Else
                            .FxdDueFromOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdDueToOb Is Nothing Then
                            .FxdDueToOb = QSSHPNET.VBStrToHPStr(FxdDueToOb.PadRight(8), 8)
                        Else
                            .FxdDueToOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdVdNo Is Nothing Then
                            .FxdVdNo = QSSHPNET.VBStrToHPStr(FxdVdNo.PadRight(4), 4)
                        Else
                            .FxdVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not FxdPaymentOb Is Nothing Then
                            .FxdPaymentOb = QSSHPNET.VBStrToHPStr(FxdPaymentOb.PadRight(8), 8)
                        Else
                            .FxdPaymentOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdRfu2 Is Nothing Then
                            .FxdRfu2 = QSSHPNET.VBStrToHPStr(FxdRfu2.PadRight(50), 50)
                        Else
                            .FxdRfu2 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' The audit date and time get no Nothing check and no padding. They go
                        ' through the QDBI unsigned-number converters, while the HP branch uses
                        ' the COMP converters instead.
                        .FxdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FxdAuditDate)
                        If Not FxdAuditId Is Nothing Then
                            ' FxdAuditId is 8 wide here but only 4 wide in the HP layout.
                            .FxdAuditId = QSSHPNET.VBStrToHPStr(FxdAuditId.PadRight(8), 8)
                        Else
                            .FxdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .FxdAuditTime = QSSHPNET.VarToHPUnsignedNum(FxdAuditTime, 8, 0)

                    End With
                    ' The result is the text of the shared staging structure as just filled.
                    ' Nothing is stored back into this instance.
                    AsString = sQDBIInt.AsString
                Catch excep As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)

                End Try
            Else
                Try
                    ' The HP layout keeps FxdDiNo, FxdYrNo and FxdType as separate 2-wide fields
                    ' next to the 2-wide reference fields. Every text field here goes through
                    ' VBStrToHPStr, with no zero-fill or year pattern.
                    With sHPInt
                        If Not FxdRefDist Is Nothing Then
                            .FxdRefDist = QSSHPNET.VBStrToHPStr(FxdRefDist.PadRight(2), 2)
                        Else
                            .FxdRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdRefYear Is Nothing Then
                            ' Unlike the QDBI branch, the year is treated as plain 2-wide text.
                            ' "2024" is not cut by PadRight, so it reaches VBStrToHPStr with 4
                            ' characters.
                            .FxdRefYear = QSSHPNET.VBStrToHPStr(FxdRefYear.PadRight(2), 2)
                        Else
                            .FxdRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdRefType Is Nothing Then
                            .FxdRefType = QSSHPNET.VBStrToHPStr(FxdRefType.PadRight(2), 2)
                        Else
                            .FxdRefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdClass Is Nothing Then
                            .FxdClass = QSSHPNET.VBStrToHPStr(FxdClass.PadRight(4), 4)
                        Else
                            .FxdClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' FxdDiNo, FxdYrNo and FxdType are written only in this layout. A value
                        ' set in them is lost when the QDBI format is used.
                        If Not FxdDiNo Is Nothing Then
                            .FxdDiNo = QSSHPNET.VBStrToHPStr(FxdDiNo.PadRight(2), 2)
                        Else
                            .FxdDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdYrNo Is Nothing Then
                            .FxdYrNo = QSSHPNET.VBStrToHPStr(FxdYrNo.PadRight(2), 2)
                        Else
                            .FxdYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdType Is Nothing Then
                            .FxdType = QSSHPNET.VBStrToHPStr(FxdType.PadRight(2), 2)
                        Else
                            .FxdType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not FxdCtl Is Nothing Then
                            .FxdCtl = QSSHPNET.VBStrToHPStr(FxdCtl.PadRight(1), 1)
                        Else
                            .FxdCtl = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not FxdRfu1 Is Nothing Then
                            .FxdRfu1 = QSSHPNET.VBStrToHPStr(FxdRfu1.PadRight(1), 1)
                        Else
                            .FxdRfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not FxdName Is Nothing Then
                            .FxdName = QSSHPNET.VBStrToHPStr(FxdName.PadRight(16), 16)
                        Else
                            .FxdName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If Not FxdAcctclass Is Nothing Then
                            .FxdAcctclass = QSSHPNET.VBStrToHPStr(FxdAcctclass.PadRight(40), 40)
                        Else
                            .FxdAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        If Not FxdDueFromOb Is Nothing Then
                            .FxdDueFromOb = QSSHPNET.VBStrToHPStr(FxdDueFromOb.PadRight(8), 8)
                        Else
                            .FxdDueFromOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdDueToOb Is Nothing Then
                            .FxdDueToOb = QSSHPNET.VBStrToHPStr(FxdDueToOb.PadRight(8), 8)
                        Else
                            .FxdDueToOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdVdNo Is Nothing Then
                            .FxdVdNo = QSSHPNET.VBStrToHPStr(FxdVdNo.PadRight(4), 4)
                        Else
                            .FxdVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not FxdPaymentOb Is Nothing Then
                            .FxdPaymentOb = QSSHPNET.VBStrToHPStr(FxdPaymentOb.PadRight(8), 8)
                        Else
                            .FxdPaymentOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not FxdRfu2 Is Nothing Then
                            .FxdRfu2 = QSSHPNET.VBStrToHPStr(FxdRfu2.PadRight(50), 50)
                        Else
                            .FxdRfu2 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' In this layout the audit date and audit time are written as COMP values.
                        .FxdAuditDate = QSSHPNET.VBDateToCOMP(FxdAuditDate)
                        If Not FxdAuditId Is Nothing Then
                            ' The audit id is padded to 4 here, against 8 in the QDBI branch.
                            .FxdAuditId = QSSHPNET.VBStrToHPStr(FxdAuditId.PadRight(4), 4)
                        Else
                            .FxdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .FxdAuditTime = QSSHPNET.VarToCOMP(FxdAuditTime, 8, 0)

                    End With
                    AsString = sHPInt.AsString
                Catch excep As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_FUNDS_XFR_DEF.  " _
                        & "message>" & excep.Message.ToString _
                        & "<stacktrace>" & excep.StackTrace.ToString)

                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str into the staging structure for the chosen layout, then builds a new record
        ''' from it. The instance this is called on is not changed, but the shared staging structure
        ''' is overwritten. The split is done by the staging structure's own FromString, so str has
        ''' to be in the layout that DataFormatString selects. Each char-array field is wrapped in a
        ''' new String before it is converted.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_FUNDS_XFR_DEF
            Try
                ' Both branches assign the same nineteen fields of retData, so each of those
                ' fields ends up holding a parsed value rather than the one set by the
                ' constructor.
                Dim retData As New D_FUNDS_XFR_DEF(Nothing)
                Dim myDataFormatString As String = Trim(UCase(DataFormatString))
                If (myDataFormatString = "QDBI") Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' FxdRefDist comes from its 3-wide QDBI form and is narrowed to width 2 with
                    ' DeflateString and a "0" fill, the width the HP layout uses.
                    retData.FxdRefDist = QSSHPNET.DeflateString(New String(sQDBIInt.FxdRefDist), 2, "0", True)
                    retData.FxdRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FxdRefYear), "XX")
                    retData.FxdRefType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdRefType))
                    retData.FxdClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdClass))
                    ' The QDBI record has no FxdDiNo, FxdYrNo or FxdType. These are filled from
                    ' FxdRefDist, FxdRefYear and FxdRefType with the same conversions, so after a
                    ' QDBI read each of the three pairs holds equal values.
                    retData.FxdDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.FxdRefDist), 2, "0", True)
                    retData.FxdYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FxdRefYear), "XX")
                    retData.FxdType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdRefType))
                    retData.FxdCtl = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdCtl))
                    retData.FxdRfu1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdRfu1))
                    retData.FxdName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdName))
                    retData.FxdAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdAcctclass))
                    retData.FxdDueFromOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdDueFromOb))
                    retData.FxdDueToOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdDueToOb))
                    retData.FxdVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdVdNo))
                    retData.FxdPaymentOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdPaymentOb))
                    retData.FxdRfu2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdRfu2))
                    ' The audit date and time are read with the unsigned-number readers that pair
                    ' with the writers AsString uses for this layout.
                    retData.FxdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FxdAuditDate))
                    retData.FxdAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FxdAuditId))
                    retData.FxdAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FxdAuditTime), 0)

                Else
                    ' In the HP branch every field, including FxdDiNo, FxdYrNo and FxdType, is
                    ' read from its own field. The date and time are decoded from COMP.
                    sHPInt = sHPInt.FromString(str)
                    retData.FxdRefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdRefDist))
                    retData.FxdRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdRefYear))
                    retData.FxdRefType = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdRefType))
                    retData.FxdClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdClass))
                    retData.FxdDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdDiNo))
                    retData.FxdYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdYrNo))
                    retData.FxdType = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdType))
                    retData.FxdCtl = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdCtl))
                    retData.FxdRfu1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdRfu1))
                    retData.FxdName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdName))
                    retData.FxdAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdAcctclass))
                    retData.FxdDueFromOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdDueFromOb))
                    retData.FxdDueToOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdDueToOb))
                    retData.FxdVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdVdNo))
                    retData.FxdPaymentOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdPaymentOb))
                    retData.FxdRfu2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdRfu2))
                    retData.FxdAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.FxdAuditDate))
                    retData.FxdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FxdAuditId))
                    retData.FxdAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.FxdAuditTime), 0)

                End If
                FromString = retData

            Catch excep As Exception
                ' This catch covers parsing and every field conversion in both branches. A bad
                ' value in any single field fails the whole record, and no partial record is
                ' returned.
                MsgBox("Error in Public FromString.  Class>GLDSYS" _
                    & " and structure>D_FUNDS_XFR_DEF.  " _
                    & "message>" & excep.Message.ToString _
                    & "<stacktrace>" & excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS" _
                    & " and structure>D_FUNDS_XFR_DEF.  " _
                    & "message>" & excep.Message.ToString _
                    & "<stacktrace>" & excep.StackTrace.ToString)

            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance by calling AsString with the given format, so the result is the
        ''' same as calling AsString directly.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the record built by FromString, typed as the interface, which boxes the
        ''' structure. A caller must cast the result back to D_FUNDS_XFR_DEF to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure


End Class
