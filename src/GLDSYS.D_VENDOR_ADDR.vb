' Converts a vendor address record between its field values and a fixed-width string, in one of
' two layouts chosen by a format name: "QDBI", or the HP layout declared as HPStruct for any other
' name. AsString fills the sQDBIInt or sHPInt buffer one field at a time, padding text fields to a
' fixed width and encoding the audit date and time as numbers, then returns that buffer's own
' string form. FromString runs the same path backwards: it parses the string into the buffer and
' decodes each field into a new D_VENDOR_ADDR. ObjectToString and StringToObject forward to these
' two methods. Both methods show a message box on any error and then rethrow it as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

    Partial Structure D_VENDOR_ADDR
        Implements IMasterfileRetriever
#Region "structure definitions"

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Fixed-width HP layout. Each ByValArray SizeConst fixes the marshaled length of one
            ''' field, and declaration order fixes its position. The 18 fields total 282 characters
            ''' (2+6+2+2+6+30+30+30+30+18+2+10+50+2+50+4+4+4), so changing a width or the order
            ''' shifts every later field in the marshaled layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend VeaDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend VeaVeNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend VeaAddrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend VeaDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend VeaVendor As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend VeaName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend VeaAddr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend VeaAddr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend VeaAddr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend VeaCity As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend VeaState As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend VeaZip As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend VeaComment As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend VeaType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend VeaParmData As Char()
            ''' <summary>
            ''' The audit date and time take 4 characters each and are filled by VBDateToCOMP and
            ''' VarToCOMP rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend VeaAuditDate As Char()
            ''' <summary>
            ''' Four characters, which matches the PadRight(4) that the HP branch of AsString
            ''' applies to VeaAuditId.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend VeaAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend VeaAuditTime As Char()
        End Structure

#End Region

        ''' <summary>
        ''' Builds the record string for the named layout. The name is upper-cased and trimmed, so "
        ''' qdbi " selects QDBI, while any other value, including an empty or Nothing one, selects
        ''' the HP layout. The chosen buffer on this instance is overwritten in place before its
        ''' AsString is returned.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Both branches set this value, and both catch blocks always rethrow, so Return is
            ' reached only after it has been assigned.
            Dim ConvertString As String
            Dim uDataFormatString As String = Trim(UCase(DataFormatString))
            If uDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A Nothing field is written as spaces of the field width, so an unset
                        ' field becomes blanks rather than an error. Only this field goes through
                        ' InflateString, at width 3 with "0", even though HPStruct holds it in 2
                        ' characters. FromString reads it back with DeflateString at width 2.
                        If VeaDiNo IsNot Nothing Then .VeaDiNo = CType(InflateString(VeaDiNo.PadRight(3), 3, "0", False), Char()) Else .VeaDiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                        ' PadRight only lengthens: "AB" becomes "AB    " for width 6, while a
                        ' value longer than 6 reaches VBStrToHPStr at its full length.
                        If VeaVeNo IsNot Nothing Then .VeaVeNo = CType(VBStrToHPStr(VeaVeNo.PadRight(6), 6), Char()) Else .VeaVeNo = CType(VBStrToHPStr(Space(6), 6), Char())
                        If VeaAddrNo IsNot Nothing Then .VeaAddrNo = CType(VBStrToHPStr(VeaAddrNo.PadRight(2), 2), Char()) Else .VeaAddrNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' This branch sets neither VeaDist nor VeaVendor. When reading this
                        ' layout, FromString fills those two from VeaDiNo and VeaVeNo.
                        If VeaName IsNot Nothing Then .VeaName = CType(VBStrToHPStr(VeaName.PadRight(30), 30), Char()) Else .VeaName = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr1 IsNot Nothing Then .VeaAddr1 = CType(VBStrToHPStr(VeaAddr1.PadRight(30), 30), Char()) Else .VeaAddr1 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr2 IsNot Nothing Then .VeaAddr2 = CType(VBStrToHPStr(VeaAddr2.PadRight(30), 30), Char()) Else .VeaAddr2 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr3 IsNot Nothing Then .VeaAddr3 = CType(VBStrToHPStr(VeaAddr3.PadRight(30), 30), Char()) Else .VeaAddr3 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaCity IsNot Nothing Then .VeaCity = CType(VBStrToHPStr(VeaCity.PadRight(18), 18), Char()) Else .VeaCity = CType(VBStrToHPStr(Space(18), 18), Char())
                        If VeaState IsNot Nothing Then .VeaState = CType(VBStrToHPStr(VeaState.PadRight(2), 2), Char()) Else .VeaState = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaZip IsNot Nothing Then .VeaZip = CType(VBStrToHPStr(VeaZip.PadRight(10), 10), Char()) Else .VeaZip = CType(VBStrToHPStr(Space(10), 10), Char())
                        If VeaComment IsNot Nothing Then .VeaComment = CType(VBStrToHPStr(VeaComment.PadRight(50), 50), Char()) Else .VeaComment = CType(VBStrToHPStr(Space(50), 50), Char())
                        If VeaType IsNot Nothing Then .VeaType = CType(VBStrToHPStr(VeaType.PadRight(2), 2), Char()) Else .VeaType = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaParmData IsNot Nothing Then .VeaParmData = CType(VBStrToHPStr(VeaParmData.PadRight(50), 50), Char()) Else .VeaParmData = CType(VBStrToHPStr(Space(50), 50), Char())
                        ' The audit date and time are passed with no Nothing check. This layout
                        ' uses the unsigned-number encoders where the HP branch uses the COMP
                        ' ones.
                        .VeaAuditDate = CType(VBDateToHPUnsignedNum(VeaAuditDate), Char())
                        ' This layout pads the audit id to 8 characters, against 4 in the HP
                        ' branch.
                        If VeaAuditId IsNot Nothing Then .VeaAuditId = CType(VBStrToHPStr(VeaAuditId.PadRight(8), 8), Char()) Else .VeaAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        .VeaAuditTime = CType(VarToHPUnsignedNum(VeaAuditTime, 8, 0), Char())
                        ' The result is the buffer's own string form, so the layout of sQDBIInt
                        ' decides field order, not the order of the assignments above.
                        ConvertString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box comes before the throw, so an interactive session blocks
                    ' until it is dismissed. The new exception carries the original text and stack
                    ' trace but not the original exception object.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Here VeaDiNo is written as plain text at 2 characters, matching its
                        ' HPStruct width.
                        If VeaDiNo IsNot Nothing Then .VeaDiNo = CType(VBStrToHPStr(VeaDiNo.PadRight(2), 2), Char()) Else .VeaDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaVeNo IsNot Nothing Then .VeaVeNo = CType(VBStrToHPStr(VeaVeNo.PadRight(6), 6), Char()) Else .VeaVeNo = CType(VBStrToHPStr(Space(6), 6), Char())
                        If VeaAddrNo IsNot Nothing Then .VeaAddrNo = CType(VBStrToHPStr(VeaAddrNo.PadRight(2), 2), Char()) Else .VeaAddrNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        ' VeaDist and VeaVendor are written only in this layout.
                        If VeaDist IsNot Nothing Then .VeaDist = CType(VBStrToHPStr(VeaDist.PadRight(2), 2), Char()) Else .VeaDist = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaVendor IsNot Nothing Then .VeaVendor = CType(VBStrToHPStr(VeaVendor.PadRight(6), 6), Char()) Else .VeaVendor = CType(VBStrToHPStr(Space(6), 6), Char())
                        If VeaName IsNot Nothing Then .VeaName = CType(VBStrToHPStr(VeaName.PadRight(30), 30), Char()) Else .VeaName = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr1 IsNot Nothing Then .VeaAddr1 = CType(VBStrToHPStr(VeaAddr1.PadRight(30), 30), Char()) Else .VeaAddr1 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr2 IsNot Nothing Then .VeaAddr2 = CType(VBStrToHPStr(VeaAddr2.PadRight(30), 30), Char()) Else .VeaAddr2 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaAddr3 IsNot Nothing Then .VeaAddr3 = CType(VBStrToHPStr(VeaAddr3.PadRight(30), 30), Char()) Else .VeaAddr3 = CType(VBStrToHPStr(Space(30), 30), Char())
                        If VeaCity IsNot Nothing Then .VeaCity = CType(VBStrToHPStr(VeaCity.PadRight(18), 18), Char()) Else .VeaCity = CType(VBStrToHPStr(Space(18), 18), Char())
                        If VeaState IsNot Nothing Then .VeaState = CType(VBStrToHPStr(VeaState.PadRight(2), 2), Char()) Else .VeaState = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaZip IsNot Nothing Then .VeaZip = CType(VBStrToHPStr(VeaZip.PadRight(10), 10), Char()) Else .VeaZip = CType(VBStrToHPStr(Space(10), 10), Char())
                        If VeaComment IsNot Nothing Then .VeaComment = CType(VBStrToHPStr(VeaComment.PadRight(50), 50), Char()) Else .VeaComment = CType(VBStrToHPStr(Space(50), 50), Char())
                        If VeaType IsNot Nothing Then .VeaType = CType(VBStrToHPStr(VeaType.PadRight(2), 2), Char()) Else .VeaType = CType(VBStrToHPStr(Space(2), 2), Char())
                        If VeaParmData IsNot Nothing Then .VeaParmData = CType(VBStrToHPStr(VeaParmData.PadRight(50), 50), Char()) Else .VeaParmData = CType(VBStrToHPStr(Space(50), 50), Char())
                        ' VBDateToCOMP and VarToCOMP fill the 4-character numeric audit fields.
                        ' VarToCOMP gets the same 8, 0 arguments that the QDBI branch passes to
                        ' VarToHPUnsignedNum.
                        .VeaAuditDate = CType(VBDateToCOMP(VeaAuditDate), Char())
                        If VeaAuditId IsNot Nothing Then .VeaAuditId = CType(VBStrToHPStr(VeaAuditId.PadRight(4), 4), Char()) Else .VeaAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        .VeaAuditTime = CType(VarToCOMP(VeaAuditTime, 8, 0), Char())
                        ConvertString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same report-then-rethrow handling as the QDBI branch.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return ConvertString

        End Function

        ''' <summary>
        ''' Parses a record string in the named layout into a new D_VENDOR_ADDR. The format name is
        ''' normalized as in AsString, so a string must be read back with the name it was written
        ''' with. As a side effect, the parsed buffer replaces this instance's sQDBIInt or sHPInt.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As GLDSYS.D_VENDOR_ADDR
            Try
                Dim ConvertString As New GLDSYS.D_VENDOR_ADDR
                Dim uDataFormatString As String = Trim(UCase(DataFormatString))
                If uDataFormatString = "QDBI" Then
                    ' The parsed buffer is stored back into this instance's field, overwriting
                    ' whatever AsString last left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With ConvertString
                        ' DeflateString at width 2 with "0" reverses the width-3 InflateString
                        ' step in AsString.
                        .VeaDiNo = DeflateString(New String(sQDBIInt.VeaDiNo), 2, "0", True)
                        .VeaVeNo = HPStrToVBStr(New String(sQDBIInt.VeaVeNo))
                        .VeaAddrNo = HPStrToVBStr(New String(sQDBIInt.VeaAddrNo))
                        ' In this layout VeaDist is taken from the VeaDiNo buffer field, and
                        ' VeaVendor below from VeaVeNo, so each pair comes back equal.
                        .VeaDist = DeflateString(New String(sQDBIInt.VeaDiNo), 2, "0", True)
                        .VeaVendor = HPStrToVBStr(New String(sQDBIInt.VeaVeNo))
                        .VeaName = HPStrToVBStr(New String(sQDBIInt.VeaName))
                        .VeaAddr1 = HPStrToVBStr(New String(sQDBIInt.VeaAddr1))
                        .VeaAddr2 = HPStrToVBStr(New String(sQDBIInt.VeaAddr2))
                        .VeaAddr3 = HPStrToVBStr(New String(sQDBIInt.VeaAddr3))
                        .VeaCity = HPStrToVBStr(New String(sQDBIInt.VeaCity))
                        .VeaState = HPStrToVBStr(New String(sQDBIInt.VeaState))
                        .VeaZip = HPStrToVBStr(New String(sQDBIInt.VeaZip))
                        .VeaComment = HPStrToVBStr(New String(sQDBIInt.VeaComment))
                        .VeaType = HPStrToVBStr(New String(sQDBIInt.VeaType))
                        .VeaParmData = HPStrToVBStr(New String(sQDBIInt.VeaParmData))
                        .VeaAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.VeaAuditDate))
                        .VeaAuditId = HPStrToVBStr(New String(sQDBIInt.VeaAuditId))
                        ' CInt rounds any fraction to the nearest even integer and throws
                        ' OverflowException outside the Integer range. That error is caught below
                        ' and rethrown.
                        .VeaAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.VeaAuditTime), 0))
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With ConvertString
                        ' The HP layout carries VeaDist and VeaVendor as their own fields, so here
                        ' they round-trip independently of VeaDiNo and VeaVeNo.
                        .VeaDiNo = HPStrToVBStr(New String(sHPInt.VeaDiNo))
                        .VeaVeNo = HPStrToVBStr(New String(sHPInt.VeaVeNo))
                        .VeaAddrNo = HPStrToVBStr(New String(sHPInt.VeaAddrNo))
                        .VeaDist = HPStrToVBStr(New String(sHPInt.VeaDist))
                        .VeaVendor = HPStrToVBStr(New String(sHPInt.VeaVendor))
                        .VeaName = HPStrToVBStr(New String(sHPInt.VeaName))
                        .VeaAddr1 = HPStrToVBStr(New String(sHPInt.VeaAddr1))
                        .VeaAddr2 = HPStrToVBStr(New String(sHPInt.VeaAddr2))
                        .VeaAddr3 = HPStrToVBStr(New String(sHPInt.VeaAddr3))
                        .VeaCity = HPStrToVBStr(New String(sHPInt.VeaCity))
                        .VeaState = HPStrToVBStr(New String(sHPInt.VeaState))
                        .VeaZip = HPStrToVBStr(New String(sHPInt.VeaZip))
                        .VeaComment = HPStrToVBStr(New String(sHPInt.VeaComment))
                        .VeaType = HPStrToVBStr(New String(sHPInt.VeaType))
                        .VeaParmData = HPStrToVBStr(New String(sHPInt.VeaParmData))
                        .VeaAuditDate = COMPToVBDate(New String(sHPInt.VeaAuditDate))
                        .VeaAuditId = HPStrToVBStr(New String(sHPInt.VeaAuditId))
                        ' The audit time is decoded from COMP and narrowed with CInt, with the
                        ' same rounding and overflow behavior as the QDBI branch.
                        .VeaAuditTime = CInt(COMPToVar(New String(sHPInt.VeaAuditTime), 0))

                    End With
                End If
                Return ConvertString
            Catch ex As Exception
                ' Any parse or conversion failure, including one from the buffer's FromString, is
                ' reported and rethrown, so no partly filled record is returned.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the string always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned structure is boxed into the interface type, so callers must cast it back to
        ''' get a D_VENDOR_ADDR. Of this instance, only its parse buffer changes.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
