' Builds a fixed-width record string from a set of public Rqch fields, in one of two layouts
' chosen by a format name: "QDBI" selects one layout and any other name selects the HP layout.
' Callers fill the fields and then call AsString. AsString pads each value to its field width,
' converts it through a QSSHPNET helper into a shared layout structure, and returns that
' structure's own AsString. GetSize reports the marshaled byte size of the same shared structures.
' GetSize, AsString and the two nested byte helpers show any failure in a message box and then
' rethrow it as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_APP_ROUTE
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Maps each byte to one character with Chr, so a 5-byte array yields a 5-character
            ''' string. A Nothing array instead yields a string of spaces as long as
            ''' Marshal.SizeOf(sQDBIInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Dim TmpSpaceString As New String(CChar(Space(1)), len)
                        Return TmpSpaceString
                    End If

                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    ' The original exception is not attached as InnerException. Only its message
                    ' and stack trace text survive, inside the new exception's message, after the
                    ' message box has been closed.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, and GetBytes writes no byte-order mark, so
            ''' each character becomes two bytes: "AB" gives the 4 bytes 41 00 42 00.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


    End Structure

    Partial Public Structure D_REQ_CHG_LOG
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are not read by GetSize or AsString. A structure created without the
        ''' dummy-argument constructor leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' AsString writes each Rqch string to a fixed-width field whose width depends on the
        ''' layout, and a Nothing value becomes all spaces of that width. QDBI against HP widths
        ''' differ for DiNo (3 vs 2), YrNo (4 vs 2), FromVal and ToVal (60 vs 40) and AuditId (8 vs
        ''' 4); the rest match.
        ''' </summary>
        Public RqchDiNo As String
        Public RqchYrNo As String
        Public RqchPrNo As String
        ''' <summary>
        ''' RqchZero is written only by the HP branch of AsString; the QDBI branch never reads it.
        ''' </summary>
        Public RqchZero As String
        Public RqchSeries As String
        Public RqchSeq As String
        Public RqchSuffix As String
        Public RqchChgSeq As String
        Public RqchChgType As String
        Public RqchItemNo As String
        Public RqchLineNo As String
        Public RqchFromVal As String
        Public RqchToVal As String
        Public RqchChgUser As String
        ''' <summary>
        ''' RqchAuditDate and RqchAuditTime are value types, so AsString converts them with no
        ''' Nothing check. An unset date is passed as Date's default value, and an unset time as 0.
        ''' </summary>
        Public RqchAuditDate As Date
        Public RqchAuditTime As Integer
        Public RqchAuditId As String

        ''' <summary>
        ''' These records are shared by every instance. AsString fills them in place and serializes
        ''' them, so each call overwrites what the previous call left there, and GetSize measures
        ''' them.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes an
        ''' argument it ignores, only to allocate Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is trimmed and uppercased first, as AsString does, so "qdbi" or
        ''' " QDBI" also selects the QDBI size; any other value returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared instance measures the unmanaged layout of its
                    ' type, not its current contents, so every call returns the same number.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The error text names GetSizeQDBI and GetSizeMPE rather than GetSize, so a
                    ' search for the method's own name will not find these messages.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Both branches handle each string field the same way. A Nothing value becomes spaces of
        ''' the field width; otherwise the value is right-padded with spaces to that width. The
        ''' result then goes to a QSSHPNET converter that is also given the width. For example,
        ''' RqchSeq "7" becomes "7 " before it fills its 2-wide field. PadRight never shortens, so a
        ''' longer value reaches the converter at its full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' This normalization matches the one in GetSize, so the layout chosen here is the one
            ' whose size GetSize reports for the same format name.
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                Try
                    ' With on the shared field writes straight into sQDBIInt, which is why the
                    ' Return below sees the values just assigned.
                    With sQDBIInt
                        If RqchDiNo Is Nothing Then
                            ' In this layout DiNo goes through InflateString with width 3 and a
                            ' "0" argument, not through VBStrToHPStr.
                            .RqchDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .RqchDiNo = QSSHPNET.InflateString(RqchDiNo.PadRight(3), 3, "0", False)
                        End If
                        If RqchYrNo Is Nothing Then
                            ' YrNo goes through the QDBI year converter with a 4-character value
                            ' and an "XXXX" argument. The HP branch stores the same field as a
                            ' plain 2-wide string.
                            .RqchYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        Else
                            .RqchYrNo = QSSHPNET.VBStrToQDBIYear(RqchYrNo.PadRight(4), "XXXX")
                        End If
                        If RqchPrNo Is Nothing Then
                            .RqchPrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RqchPrNo = QSSHPNET.VBStrToHPStr(RqchPrNo.PadRight(6), 6)
                        End If
                        If RqchSeries Is Nothing Then
                            .RqchSeries = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSeries = QSSHPNET.VBStrToHPStr(RqchSeries.PadRight(2), 2)
                        End If
                        If RqchSeq Is Nothing Then
                            .RqchSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSeq = QSSHPNET.VBStrToHPStr(RqchSeq.PadRight(2), 2)
                        End If
                        If RqchSuffix Is Nothing Then
                            .RqchSuffix = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSuffix = QSSHPNET.VBStrToHPStr(RqchSuffix.PadRight(2), 2)
                        End If
                        If RqchChgSeq Is Nothing Then
                            .RqchChgSeq = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchChgSeq = QSSHPNET.VBStrToHPStr(RqchChgSeq.PadRight(4), 4)
                        End If
                        If RqchChgType Is Nothing Then
                            .RqchChgType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RqchChgType = QSSHPNET.VBStrToHPStr(RqchChgType.PadRight(6), 6)
                        End If
                        If RqchItemNo Is Nothing Then
                            .RqchItemNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchItemNo = QSSHPNET.VBStrToHPStr(RqchItemNo.PadRight(4), 4)
                        End If
                        If RqchLineNo Is Nothing Then
                            .RqchLineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchLineNo = QSSHPNET.VBStrToHPStr(RqchLineNo.PadRight(4), 4)
                        End If
                        If RqchFromVal Is Nothing Then
                            .RqchFromVal = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        Else
                            .RqchFromVal = QSSHPNET.VBStrToHPStr(RqchFromVal.PadRight(60), 60)
                        End If
                        If RqchToVal Is Nothing Then
                            .RqchToVal = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        Else
                            .RqchToVal = QSSHPNET.VBStrToHPStr(RqchToVal.PadRight(60), 60)
                        End If
                        If RqchChgUser Is Nothing Then
                            .RqchChgUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .RqchChgUser = QSSHPNET.VBStrToHPStr(RqchChgUser.PadRight(8), 8)
                        End If
                        ' Date and time use the HP unsigned-number converters here, while the HP
                        ' branch uses the COMP converters. Both branches pass 8 and 0 with the
                        ' time.
                        .RqchAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RqchAuditDate)
                        .RqchAuditTime = QSSHPNET.VarToHPUnsignedNum(RqchAuditTime, 8, 0)
                        If RqchAuditId Is Nothing Then
                            .RqchAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .RqchAuditId = QSSHPNET.VBStrToHPStr(RqchAuditId.PadRight(8), 8)
                        End If
                        ' Serializes the structure just filled. Nothing outside sQDBIInt
                        ' contributes to the returned string.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format name other than QDBI lands here, including an empty one. As
                    ' above, With writes directly into the shared sHPInt.
                    With sHPInt
                        If RqchDiNo Is Nothing Then
                            ' Unlike the QDBI branch, DiNo and YrNo here are ordinary padded
                            ' strings, 2 wide each.
                            .RqchDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchDiNo = QSSHPNET.VBStrToHPStr(RqchDiNo.PadRight(2), 2)
                        End If
                        If RqchYrNo Is Nothing Then
                            .RqchYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchYrNo = QSSHPNET.VBStrToHPStr(RqchYrNo.PadRight(2), 2)
                        End If
                        If RqchPrNo Is Nothing Then
                            .RqchPrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RqchPrNo = QSSHPNET.VBStrToHPStr(RqchPrNo.PadRight(6), 6)
                        End If
                        If RqchZero Is Nothing Then
                            .RqchZero = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchZero = QSSHPNET.VBStrToHPStr(RqchZero.PadRight(2), 2)
                        End If
                        If RqchSeries Is Nothing Then
                            .RqchSeries = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSeries = QSSHPNET.VBStrToHPStr(RqchSeries.PadRight(2), 2)
                        End If
                        If RqchSeq Is Nothing Then
                            .RqchSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSeq = QSSHPNET.VBStrToHPStr(RqchSeq.PadRight(2), 2)
                        End If
                        If RqchSuffix Is Nothing Then
                            .RqchSuffix = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqchSuffix = QSSHPNET.VBStrToHPStr(RqchSuffix.PadRight(2), 2)
                        End If
                        If RqchChgSeq Is Nothing Then
                            .RqchChgSeq = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchChgSeq = QSSHPNET.VBStrToHPStr(RqchChgSeq.PadRight(4), 4)
                        End If
                        If RqchChgType Is Nothing Then
                            .RqchChgType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RqchChgType = QSSHPNET.VBStrToHPStr(RqchChgType.PadRight(6), 6)
                        End If
                        If RqchItemNo Is Nothing Then
                            .RqchItemNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchItemNo = QSSHPNET.VBStrToHPStr(RqchItemNo.PadRight(4), 4)
                        End If
                        If RqchLineNo Is Nothing Then
                            .RqchLineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchLineNo = QSSHPNET.VBStrToHPStr(RqchLineNo.PadRight(4), 4)
                        End If
                        If RqchFromVal Is Nothing Then
                            ' FromVal and ToVal get 40 characters here against 60 in QDBI. A
                            ' 50-character value therefore passes PadRight unchanged and reaches
                            ' the converter longer than this width.
                            .RqchFromVal = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        Else
                            .RqchFromVal = QSSHPNET.VBStrToHPStr(RqchFromVal.PadRight(40), 40)
                        End If
                        If RqchToVal Is Nothing Then
                            .RqchToVal = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        Else
                            .RqchToVal = QSSHPNET.VBStrToHPStr(RqchToVal.PadRight(40), 40)
                        End If
                        If RqchChgUser Is Nothing Then
                            .RqchChgUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .RqchChgUser = QSSHPNET.VBStrToHPStr(RqchChgUser.PadRight(8), 8)
                        End If
                        ' The COMP converters are used for the date and time only in this layout.
                        .RqchAuditDate = QSSHPNET.VBDateToCOMP(RqchAuditDate)
                        .RqchAuditTime = QSSHPNET.VarToCOMP(RqchAuditTime, 8, 0)
                        If RqchAuditId Is Nothing Then
                            ' AuditId is 4 wide here, half its QDBI width.
                            .RqchAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqchAuditId = QSSHPNET.VBStrToHPStr(RqchAuditId.PadRight(4), 4)
                        End If
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Both branches raise identical message text, so the message alone does not
                    ' show which layout failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class ' GLDSYS
