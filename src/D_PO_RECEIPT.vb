' Turns the record's fields into one of two fixed-width layouts and returns the result as a
' string, and reports the byte size of either layout. A format name of QDBI selects one layout and
' any other name selects the HP layout, in both GetSize and AsString. AsString writes every field
' into a Shared structure instance, so all records of this type fill the same instance and each
' call overwrites what the previous call left there. It then asks that instance for its string
' form. The two layouts differ in widths and encodings: RefDist, RefYear and the audit ids are
' wider under QDBI, quantities are signed there, dates and times use other helpers, and IdNo is
' written only under QDBI. Any failure is shown in a message box and rethrown as an
' ApplicationException that carries the original message and stack trace as text.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure D_PO_RECEIPT
        Implements TELTANORNetBase.IMasterfileRetriever
        '----------------------------------------------------------------------------------------------
        Sub New(ByVal dummy As String)
            ' The argument is never read. A value made with New D_PO_RECEIPT() or left at its
            ' default skips this constructor, so Tag and ExtraData stay Nothing, and code that
            ' uses them relies on this constructor having run.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#Region " Properties"
        Public Tag As Object
        ''' <summary>
        ''' Starts empty when built through the string constructor, and nothing in AsString reads
        ''' it, so entries stored here never reach the returned string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        '------------------------------------------------------------------------------
        'Structure Fields
        Public IsDirty As Boolean
#End Region

        ''' <summary>
        ''' Shared by every D_PO_RECEIPT value. The HP branch of AsString fills it in place and
        ''' GetSize measures it, so the reported size never depends on any one record's contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' The QDBI counterpart of sHPInt, filled by the QDBI branch of AsString and measured by
        ''' GetSize.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        '------------------------------------------------------------------------------
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString, the name is trimmed and upper-cased before the match, so
            ' "qdbi" and " QDBI" return the QDBI size. Nothing returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf reports the unmanaged size of the declared layout, so the
                    ' same number comes back on every call whatever the shared instance holds.
                    GetSize = Marshal.SizeOf(GLDSYS.D_PO_RECEIPT.sQDBIInt)
                Catch e As Exception
                    ' The message box shows before the rethrow, so it appears even when a caller
                    ' catches the exception. The new exception holds only the original text and
                    ' stack trace, not the original exception object.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(GLDSYS.D_PO_RECEIPT.sHPInt)
                Catch e As Exception
                    ' Same handling as the QDBI branch; only the label in the text differs.
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String _
            Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only the exact text QDBI, after trimming and upper-casing, takes the first branch.
            ' Every other value, including an unrecognised name, produces the HP layout rather
            ' than an error.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With GLDSYS.D_PO_RECEIPT.sQDBIInt
                            ' Each string field follows one pattern. Nothing becomes n spaces, and
                            ' any other value is padded right to n characters and handed to a
                            ' helper along with n. PadRight never shortens, so a value longer than
                            ' n reaches the helper at full length.
                            If Not Me.RefDist Is Nothing Then
                                ' Only RefDist goes through InflateString, with "0" and False, and
                                ' it takes three characters here against two in the HP layout.
                                .RefDist = CType(InflateString(Me.RefDist.PadRight(3), 3, "0", False), Char())
                            Else
                                .RefDist = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If Not Me.RefYear Is Nothing Then
                                ' RefYear takes four characters and the year helper here, while
                                ' the HP branch stores two characters as plain text. A Nothing
                                ' year still passes four spaces through the helper.
                                .RefYear = CType(VBStrToQDBIYear(Me.RefYear.PadRight(4), "XXXX"), Char())
                            Else
                                .RefYear = CType(VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            If Not Me.RqNo Is Nothing Then
                                .RqNo = CType(VBStrToHPStr(Me.RqNo.PadRight(6), 6), Char())
                            Else
                                .RqNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Not Me.LineNo Is Nothing Then
                                .LineNo = CType(VBStrToHPStr(Me.LineNo.PadRight(4), 4), Char())
                            Else
                                .LineNo = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Not Me.PoNo Is Nothing Then
                                .PoNo = CType(VBStrToHPStr(Me.PoNo.PadRight(6), 6), Char())
                            Else
                                .PoNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' Numbers are passed with no Nothing test, unlike the string fields.
                            ' Quantities use the signed QDBI helper with 6 and 2 here, and the
                            ' unsigned HP helper with the same arguments in the other branch.
                            .QtyRcvd = CType(VarToQDBISignedNum(Me.QtyRcvd, 6, 2), Char())
                            .DateRcvd = CType(VBDateToHPUnsignedNum(Me.DateRcvd), Char())
                            If Not Me.Status Is Nothing Then
                                .Status = CType(VBStrToHPStr(Me.Status.PadRight(2), 2), Char())
                            Else
                                .Status = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.FaNo Is Nothing Then
                                .FaNo = CType(VBStrToHPStr(Me.FaNo.PadRight(10), 10), Char())
                            Else
                                .FaNo = CType(VBStrToHPStr(Space(10), 10), Char())
                            End If
                            If Not Me.SkNo Is Nothing Then
                                .SkNo = CType(VBStrToHPStr(Me.SkNo.PadRight(6), 6), Char())
                            Else
                                .SkNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Not Me.SkFlag Is Nothing Then
                                .SkFlag = CType(VBStrToHPStr(Me.SkFlag.PadRight(2), 2), Char())
                            Else
                                .SkFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.Desc Is Nothing Then
                                .Desc = CType(VBStrToHPStr(Me.Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' This layout stores dates and times with the HP unsigned-number
                            ' helpers, so among the non-text fields only the two quantities take a
                            ' QDBI-named helper.
                            .OrigAuditDate = CType(VBDateToHPUnsignedNum(Me.OrigAuditDate), Char())
                            .OrigAuditTime = CType(VarToHPUnsignedNum(Me.OrigAuditTime, 8, 0), Char())
                            If Not Me.OrigAuditId Is Nothing Then
                                ' Audit ids are eight characters in this layout and four in the HP
                                ' one.
                                .OrigAuditId = CType(VBStrToHPStr(Me.OrigAuditId.PadRight(8), 8), Char())
                            Else
                                .OrigAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .OrigQty = CType(VarToQDBISignedNum(Me.OrigQty, 6, 2), Char())
                            If Not Me.ParmData Is Nothing Then
                                .ParmData = CType(VBStrToHPStr(Me.ParmData.PadRight(2), 2), Char())
                            Else
                                .ParmData = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
                            .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
                            If Not Me.AuditId Is Nothing Then
                                .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If Not Me.IdNo Is Nothing Then
                                ' IdNo is written only in this branch, so its value has no effect
                                ' on HP output.
                                .IdNo = CType(VBStrToHPStr(Me.IdNo.PadRight(18), 18), Char())
                            Else
                                .IdNo = CType(VBStrToHPStr(Space(18), 18), Char())
                            End If
                        End With
                        ' The result comes from the shared structure's own string form, so it
                        ' reflects the values just written. A later call on any record overwrites
                        ' that same instance.
                        Return GLDSYS.D_PO_RECEIPT.sQDBIInt.AsString
                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' Reached for every format name other than QDBI.
                Case Else
                    Try
                        With GLDSYS.D_PO_RECEIPT.sHPInt
                            If Not Me.RefDist Is Nothing Then
                                ' In the HP layout, RefDist and RefYear are both two-character
                                ' plain text with no special helper.
                                .RefDist = CType(VBStrToHPStr(Me.RefDist.PadRight(2), 2), Char())
                            Else
                                .RefDist = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.RefYear Is Nothing Then
                                .RefYear = CType(VBStrToHPStr(Me.RefYear.PadRight(2), 2), Char())
                            Else
                                .RefYear = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.RqNo Is Nothing Then
                                .RqNo = CType(VBStrToHPStr(Me.RqNo.PadRight(6), 6), Char())
                            Else
                                .RqNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Not Me.LineNo Is Nothing Then
                                .LineNo = CType(VBStrToHPStr(Me.LineNo.PadRight(4), 4), Char())
                            Else
                                .LineNo = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Not Me.PoNo Is Nothing Then
                                .PoNo = CType(VBStrToHPStr(Me.PoNo.PadRight(6), 6), Char())
                            Else
                                .PoNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            .QtyRcvd = CType(VarToHPUnsignedNum(Me.QtyRcvd, 6, 2), Char())
                            ' Dates and times in this layout go through the COMP helpers, and
                            ' quantities go through the unsigned HP helper, so a negative quantity
                            ' meets a different helper than it does under QDBI.
                            .DateRcvd = CType(VBDateToCOMP(Me.DateRcvd), Char())
                            If Not Me.Status Is Nothing Then
                                .Status = CType(VBStrToHPStr(Me.Status.PadRight(2), 2), Char())
                            Else
                                .Status = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.FaNo Is Nothing Then
                                .FaNo = CType(VBStrToHPStr(Me.FaNo.PadRight(10), 10), Char())
                            Else
                                .FaNo = CType(VBStrToHPStr(Space(10), 10), Char())
                            End If
                            If Not Me.SkNo Is Nothing Then
                                .SkNo = CType(VBStrToHPStr(Me.SkNo.PadRight(6), 6), Char())
                            Else
                                .SkNo = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Not Me.SkFlag Is Nothing Then
                                .SkFlag = CType(VBStrToHPStr(Me.SkFlag.PadRight(2), 2), Char())
                            Else
                                .SkFlag = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not Me.Desc Is Nothing Then
                                .Desc = CType(VBStrToHPStr(Me.Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            .OrigAuditDate = CType(VBDateToCOMP(Me.OrigAuditDate), Char())
                            .OrigAuditTime = CType(VarToCOMP(Me.OrigAuditTime, 8, 0), Char())
                            If Not Me.OrigAuditId Is Nothing Then
                                ' Four characters here against eight under QDBI. PadRight(4)
                                ' leaves a longer id at full length for the helper.
                                .OrigAuditId = CType(VBStrToHPStr(Me.OrigAuditId.PadRight(4), 4), Char())
                            Else
                                .OrigAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .OrigQty = CType(VarToHPUnsignedNum(Me.OrigQty, 6, 2), Char())
                            If Not Me.ParmData Is Nothing Then
                                .ParmData = CType(VBStrToHPStr(Me.ParmData.PadRight(2), 2), Char())
                            Else
                                .ParmData = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
                            .AuditTime = CType(VarToCOMP(Me.AuditTime, 8, 0), Char())
                            If Not Me.AuditId Is Nothing Then
                                .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                        End With
                        ' Returns through the shared sHPInt the same way the QDBI branch does.
                        Return sHPInt.AsString

                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_RECEIPT.  " & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
