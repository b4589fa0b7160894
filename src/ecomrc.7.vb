' Serializes the D_ECOM_USER_XREF structure's public fields into a single string, using one of two
' fixed-width record layouts chosen by the format name passed to AsString. Each value is copied
' into a layout member of the structure, sQDBIInt for "QDBI" and sHPInt for every other name, and
' that member's own AsString then produces the result. The two layouts share most character fields
' and widths. They differ in the EcuxId2 field, in the widths and converters for EcuxDiNo,
' EcuxYrNo and EcuxAuditId, and in the converters for the audit date and time. Any failure is
' reported in a message box and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORShared
Partial Public Class ECOMRC
	
	
	Partial Public Structure D_ECOM_USER_XREF
		Implements IMasterfileRetriever
		' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Character
        ' Date
        ' Unsigned Number

		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

        ' Holds the normalized format name, so the comparison below ignores case and surrounding
        ' spaces.
        Dim lDataFormatString As String

            ' Example: " qdbi " becomes "QDBI" and selects the first branch. "HP", an empty string
            ' or any other text falls through to the Else branch, so an unknown format name raises
            ' no error.
            lDataFormatString = Trim(UCase(DataFormatString))

            If (lDataFormatString = "QDBI") Then
                Try


                    ' The layout member is filled in place, so its values stay on the structure
                    ' between calls. Each field assigned here is rewritten on every call, so no
                    ' value from an earlier call carries into this one.
                    With sQDBIInt
                        ' Each character field follows the same pattern. A non-null value is
                        ' right-padded with spaces to the field width before conversion, and
                        ' Nothing is replaced by that many spaces, so Nothing and an empty string
                        ' give the same all-space field. PadRight never shortens, so a value
                        ' longer than the width reaches the converter at its full length.
                        If Not EcuxId Is Nothing Then
                            ' Example: EcuxId "AB12" becomes "AB12" plus four spaces, an
                            ' 8-character value passed with width 8.
                            .EcuxId = VBStrToHPStr(EcuxId.PadRight(8), 8)
                        Else
                            .EcuxId = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxUser Is Nothing Then
                            ' The user field is 30 characters wide, so "SMITH" is passed as
                            ' "SMITH" followed by 25 spaces.
                            .EcuxUser = VBStrToHPStr(EcuxUser.PadRight(30), 30)
                        Else
                            .EcuxUser = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not EcuxUserName Is Nothing Then
                            .EcuxUserName = VBStrToHPStr(EcuxUserName.PadRight(8), 8)
                        Else
                            .EcuxUserName = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxAcctName Is Nothing Then
                            .EcuxAcctName = VBStrToHPStr(EcuxAcctName.PadRight(8), 8)
                        Else
                            .EcuxAcctName = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The flag fields from EcuxOverrideDi through EcuxFlag10Rfu all use width
                        ' 1. A one-character value passes unchanged, and an empty string or
                        ' Nothing becomes a single space.
                        If Not EcuxOverrideDi Is Nothing Then
                            .EcuxOverrideDi = VBStrToHPStr(EcuxOverrideDi.PadRight(1), 1)
                        Else
                            .EcuxOverrideDi = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxOverrideYr Is Nothing Then
                            .EcuxOverrideYr = VBStrToHPStr(EcuxOverrideYr.PadRight(1), 1)
                        Else
                            .EcuxOverrideYr = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxUserActiveFlag Is Nothing Then
                            .EcuxUserActiveFlag = VBStrToHPStr(EcuxUserActiveFlag.PadRight(1), 1)
                        Else
                            .EcuxUserActiveFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxCreatePoFlag Is Nothing Then
                            .EcuxCreatePoFlag = VBStrToHPStr(EcuxCreatePoFlag.PadRight(1), 1)
                        Else
                            .EcuxCreatePoFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxPostFlag Is Nothing Then
                            .EcuxPostFlag = VBStrToHPStr(EcuxPostFlag.PadRight(1), 1)
                        Else
                            .EcuxPostFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag6Rfu Is Nothing Then
                            .EcuxFlag6Rfu = VBStrToHPStr(EcuxFlag6Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag6Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag7Rfu Is Nothing Then
                            .EcuxFlag7Rfu = VBStrToHPStr(EcuxFlag7Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag7Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag8Rfu Is Nothing Then
                            .EcuxFlag8Rfu = VBStrToHPStr(EcuxFlag8Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag8Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag9Rfu Is Nothing Then
                            .EcuxFlag9Rfu = VBStrToHPStr(EcuxFlag9Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag9Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag10Rfu Is Nothing Then
                            .EcuxFlag10Rfu = VBStrToHPStr(EcuxFlag10Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag10Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxDiNo Is Nothing Then
                            ' Unlike the text fields, EcuxDiNo goes through InflateString with
                            ' width 3, the fill text "0" and False, not through VBStrToHPStr. It
                            ' is padded to 3 characters with spaces first, so the value reaching
                            ' InflateString is at least 3 characters long.
                            .EcuxDiNo = InflateString(EcuxDiNo.PadRight(3), 3, "0", False)
                        Else
                            .EcuxDiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If Not EcuxYrNo Is Nothing Then
                            ' The year goes through VBStrToQDBIYear as a 4-character padded value
                            ' with the pattern "XXXX". When EcuxYrNo is Nothing, four spaces are
                            ' passed instead.
                            .EcuxYrNo = VBStrToQDBIYear(EcuxYrNo.PadRight(4), "XXXX")
                        Else
                            .EcuxYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not EcuxRfu Is Nothing Then
                            ' The 50-character field is filled the same way in both layouts.
                            .EcuxRfu = VBStrToHPStr(EcuxRfu.PadRight(50), 50)
                        Else
                            .EcuxRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        If Not EcuxAuditId Is Nothing Then
                            ' EcuxAuditId is 8 characters wide in this layout but 4 in the other,
                            ' so the same value is padded differently depending on the format
                            ' name.
                            .EcuxAuditId = VBStrToHPStr(EcuxAuditId.PadRight(8), 8)
                        Else
                            .EcuxAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' Date and time are not null-checked here. They are passed straight to the
                        ' converters, with the time using the arguments 8 and 0.
                        .EcuxAuditDate = VBDateToHPUnsignedNum(EcuxAuditDate)
                        .EcuxAuditTime = VarToHPUnsignedNum(EcuxAuditTime, 8, 0)
                        ' The result comes from the layout member's own AsString, so this line
                        ' must stay after every field assignment in the With block.
                        AsString = sQDBIInt.AsString()
                    End With

                Catch ex As Exception
                    ' The message box is modal, so the exception below is raised only after the
                    ' user dismisses it.
                    MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    ' The new exception carries the original message and stack trace as text. Any
                    ' exception from a field conversion or from the layout's AsString ends up
                    ' here.
                    Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try
            Else
                ' Every format name other than QDBI builds the second layout. It adds EcuxId2 and
                ' otherwise follows the same field order as the branch above.
                Try
                    With sHPInt
                        If Not EcuxId Is Nothing Then
                            .EcuxId = VBStrToHPStr(EcuxId.PadRight(8), 8)
                        Else
                            .EcuxId = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxId2 Is Nothing Then
                            ' EcuxId2 exists only in this layout and uses the same width, 8, as
                            ' EcuxId.
                            .EcuxId2 = VBStrToHPStr(EcuxId2.PadRight(8), 8)
                        Else
                            .EcuxId2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxUser Is Nothing Then
                            .EcuxUser = VBStrToHPStr(EcuxUser.PadRight(30), 30)
                        Else
                            .EcuxUser = VBStrToHPStr(Space(30), 30)
                        End If
                        If Not EcuxUserName Is Nothing Then
                            .EcuxUserName = VBStrToHPStr(EcuxUserName.PadRight(8), 8)
                        Else
                            .EcuxUserName = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxAcctName Is Nothing Then
                            .EcuxAcctName = VBStrToHPStr(EcuxAcctName.PadRight(8), 8)
                        Else
                            .EcuxAcctName = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not EcuxOverrideDi Is Nothing Then
                            .EcuxOverrideDi = VBStrToHPStr(EcuxOverrideDi.PadRight(1), 1)
                        Else
                            .EcuxOverrideDi = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxOverrideYr Is Nothing Then
                            .EcuxOverrideYr = VBStrToHPStr(EcuxOverrideYr.PadRight(1), 1)
                        Else
                            .EcuxOverrideYr = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxUserActiveFlag Is Nothing Then
                            .EcuxUserActiveFlag = VBStrToHPStr(EcuxUserActiveFlag.PadRight(1), 1)
                        Else
                            .EcuxUserActiveFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxCreatePoFlag Is Nothing Then
                            .EcuxCreatePoFlag = VBStrToHPStr(EcuxCreatePoFlag.PadRight(1), 1)
                        Else
                            .EcuxCreatePoFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxPostFlag Is Nothing Then
                            .EcuxPostFlag = VBStrToHPStr(EcuxPostFlag.PadRight(1), 1)
                        Else
                            .EcuxPostFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag6Rfu Is Nothing Then
                            .EcuxFlag6Rfu = VBStrToHPStr(EcuxFlag6Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag6Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag7Rfu Is Nothing Then
                            .EcuxFlag7Rfu = VBStrToHPStr(EcuxFlag7Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag7Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag8Rfu Is Nothing Then
                            .EcuxFlag8Rfu = VBStrToHPStr(EcuxFlag8Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag8Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag9Rfu Is Nothing Then
                            .EcuxFlag9Rfu = VBStrToHPStr(EcuxFlag9Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag9Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxFlag10Rfu Is Nothing Then
                            .EcuxFlag10Rfu = VBStrToHPStr(EcuxFlag10Rfu.PadRight(1), 1)
                        Else
                            .EcuxFlag10Rfu = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not EcuxDiNo Is Nothing Then
                            ' Here EcuxDiNo is a 2-character text field converted through
                            ' VBStrToHPStr. The QDBI layout uses 3 characters through
                            ' InflateString instead.
                            .EcuxDiNo = VBStrToHPStr(EcuxDiNo.PadRight(2), 2)
                        Else
                            .EcuxDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not EcuxYrNo Is Nothing Then
                            ' EcuxYrNo is likewise a plain 2-character text field in this layout,
                            ' not the 4-character year conversion used for QDBI.
                            .EcuxYrNo = VBStrToHPStr(EcuxYrNo.PadRight(2), 2)
                        Else
                            .EcuxYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not EcuxRfu Is Nothing Then
                            .EcuxRfu = VBStrToHPStr(EcuxRfu.PadRight(50), 50)
                        Else
                            .EcuxRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        If Not EcuxAuditId Is Nothing Then
                            ' Only 4 characters wide here, so "AB12" fits exactly with no padding.
                            .EcuxAuditId = VBStrToHPStr(EcuxAuditId.PadRight(4), 4)
                        Else
                            .EcuxAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' This layout converts the audit date and time with VBDateToCOMP and
                        ' VarToCOMP. They take the same arguments as the unsigned-number
                        ' converters in the QDBI branch.
                        .EcuxAuditDate = VBDateToCOMP(EcuxAuditDate)
                        .EcuxAuditTime = VarToCOMP(EcuxAuditTime, 8, 0)
                        ' Produces the result from sHPInt once all its fields are written.
                        AsString = sHPInt.AsString()
                    End With

                Catch ex As Exception
                    ' Error handling is identical to the QDBI branch, with the same message text,
                    ' so the text does not show which layout failed.
                    MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_USER_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End If
        End Function
	End Structure
End Class
