' Converts a request-group record between its public fields and a fixed-width record string in one
' of two layouts, chosen by a format name: "QDBI" selects the QDBI layout and any other name
' selects the HP layout. AsString copies each field into a shared private layout structure,
' turning Nothing strings into blanks, and then marshals that structure into a string. FromString
' does the reverse: it unmarshals the string into the shared structure and decodes each array into
' a new M_REQ_GROUP. The IMasterfileRetriever members only forward to these two methods, and
' GetSize reports the marshalled size of the chosen layout. Errors at each level are shown in a
' message box and then rethrown as ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

#Region "Repeating-Groups"

    Partial Public Structure M_REQ_GROUP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structure-field-declarations"

        ''' <summary>
        ''' Set to a new Object by the String constructor. Neither conversion reads or writes it, so
        ''' a record returned by FromString carries a fresh Tag rather than the source's.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Created empty by the String constructor and never serialized, so a record built by
        ''' FromString always starts with an empty dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No method here reads or sets it, so records built by FromString keep the default False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Stored as 2 characters in the HP layout. For QDBI, AsString writes it through
        ''' InflateString at width 3 and FromString reads it back through DeflateString at width 2.
        ''' </summary>
        Public RqgpDiGroup As String                    ' HP Picture 9(2)
        Public RqgpGroup As String                      ' HP Picture X(12)
        Public RqgpName As String                       ' HP Picture X(30)
        Public RqgpNameAbbr As String                   ' HP Picture X(8)
        Public RqgpDftDiQueue As String                 ' HP Picture 9(2)
        Public RqgpDftQueue As String                   ' HP Picture X(12)
        Public RqgpDisableGlobalBeg As String           ' HP Picture X(1)
        Public RqgpDisableGlobalEnd As String           ' HP Picture X(1)
        Public RqgpFlagsRfu As String                   ' HP Picture X(2)
        Public RqgpRfu As String                        ' HP Picture X(50)
        ''' <summary>
        ''' Written as a 4-byte COMP value in the HP layout through VBDateToCOMP, and through
        ''' VBDateToHPUnsignedNum in the QDBI layout.
        ''' </summary>
        Public RqgpAuditDate As Date                    ' HP Picture 9(8).
        ''' <summary>
        ''' Written with 8 digits and no decimals and read back through CInt. An 8-digit value is at
        ''' most 99999999, well inside Integer range.
        ''' </summary>
        Public RqgpAuditTime As Integer                 ' HP Picture 9(8).
        ''' <summary>
        ''' The QDBI path writes 8 characters and the HP path writes 4, matching the 4-character
        ''' RqgpAuditId array in HPStruct.
        ''' </summary>
        Public RqgpAuditId As String                    ' HP Picture X(8)

        ''' <summary>
        ''' One HP layout buffer is shared by every M_REQ_GROUP value. AsString fills it field by
        ''' field before marshalling, FromString replaces it with the parsed record, and GetSize
        ''' measures it, so after any call it holds the last HP record converted.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' The QDBI counterpart of sHPInt, shared in the same way and overwritten by each QDBI
        ''' conversion.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

#End Region

#Region "Constructors-and-initializers"

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the unused dummy
        ''' argument provides a constructor that creates Tag and ExtraData. A value declared without
        ''' calling it has both set to Nothing; FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

#Region "Functions-and-subroutines"

#Region "Size-function"

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
        ''' also returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Any other name selects the HP layout, whose size is 132 bytes, the sum of the
            ' SizeConst values declared in HPStruct.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout from the instance's type, so
                    ' the result does not depend on what the shared buffer currently holds.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until the user closes it, and only then is the error
                    ' rethrown. Callers see an ApplicationException whose text carries the
                    ' original message and stack trace.
                    MsgBox("Error in GetSizeQDBI.  Class>" & _
                           "GLDSYS" & _
                           " and structure>" & _
                           "M_REQ_GROUP" & _
                           ".  message>" & _
                           ex.Message.ToString() & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & _
                                                   "GLDSYS" & _
                                                   " and structure>" & _
                                                   "M_REQ_GROUP" & _
                                                   ".  message>" & _
                                                   ex.Message.ToString() & _
                                                   "<stacktrace>" & _
                                                   ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Same reporting as the QDBI branch, labelled GetSizeMPE for the HP layout.
                    MsgBox("Error in GetSizeMPE.  Class>" & _
                           "GLDSYS" & _
                           " and structure>" & _
                           "M_REQ_GROUP" & _
                           ".  message>" & _
                           ex.Message.ToString() & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & _
                                                   "GLDSYS" & _
                                                   " and structure>" & _
                                                   "M_REQ_GROUP" & _
                                                   ".  message>" & _
                                                   ex.Message.ToString() & _
                                                   "<stacktrace>" & _
                                                   ex.StackTrace.ToString())
                End Try
            End If

        End Function
#End Region

#Region "AsString-function"

        ''' <summary>
        ''' Builds the record by assigning each public field to the matching array of the shared
        ''' layout structure and then calling that structure's AsString to marshal it; Me itself is
        ''' not changed. A string that is Nothing becomes spaces of the field's width, and a present
        ''' string is padded with PadRight to at least that width before conversion.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim s As String
            Dim sFormat As String
            sFormat = Trim(UCase(DataFormatString))
            If (sFormat = "QDBI") Then
                Try
                    ' With on the shared field works on the field itself, so the assignments below
                    ' land in sQDBIInt rather than in a copy.
                    With sQDBIInt
                        If Me.RqgpDiGroup IsNot Nothing Then
                            ' In the QDBI branch DiGroup goes through InflateString with width 3
                            ' and a "0" fill instead of VBStrToHPStr. FromString pairs this with
                            ' DeflateString at width 2.
                            .RqgpDiGroup = CType(InflateString(Me.RqgpDiGroup.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A missing value gets three spaces so that InflateString still
                            ' receives the full width.
                            .RqgpDiGroup = CType(InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Me.RqgpGroup IsNot Nothing Then
                            .RqgpGroup = CType(VBStrToHPStr(Me.RqgpGroup.PadRight(12), 12), Char())
                        Else
                            .RqgpGroup = CType(VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If Me.RqgpName IsNot Nothing Then
                            .RqgpName = CType(VBStrToHPStr(Me.RqgpName.PadRight(30), 30), Char())
                        Else
                            .RqgpName = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Me.RqgpNameAbbr IsNot Nothing Then
                            .RqgpNameAbbr = CType(VBStrToHPStr(Me.RqgpNameAbbr.PadRight(8), 8), Char())
                        Else
                            .RqgpNameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Me.RqgpDftQueue IsNot Nothing Then
                            .RqgpDftQueue = CType(VBStrToHPStr(Me.RqgpDftQueue.PadRight(12), 12), Char())
                        Else
                            .RqgpDftQueue = CType(VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If Me.RqgpDisableGlobalBeg IsNot Nothing Then
                            .RqgpDisableGlobalBeg = CType(VBStrToHPStr(Me.RqgpDisableGlobalBeg.PadRight(1), 1), Char())
                        Else
                            .RqgpDisableGlobalBeg = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Me.RqgpDisableGlobalEnd IsNot Nothing Then
                            .RqgpDisableGlobalEnd = CType(VBStrToHPStr(Me.RqgpDisableGlobalEnd.PadRight(1), 1), Char())
                        Else
                            .RqgpDisableGlobalEnd = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Me.RqgpFlagsRfu IsNot Nothing Then
                            .RqgpFlagsRfu = CType(VBStrToHPStr(Me.RqgpFlagsRfu.PadRight(2), 2), Char())
                        Else
                            .RqgpFlagsRfu = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Me.RqgpRfu IsNot Nothing Then
                            .RqgpRfu = CType(VBStrToHPStr(Me.RqgpRfu.PadRight(50), 50), Char())
                        Else
                            .RqgpRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' The QDBI layout stores date and time through unsigned numeric
                        ' conversions instead of the COMP conversions used for HP.
                        .RqgpAuditDate = CType(VBDateToHPUnsignedNum(Me.RqgpAuditDate), Char())
                        .RqgpAuditTime = CType(VarToHPUnsignedNum(Me.RqgpAuditTime, 8, 0), Char())
                        If Me.RqgpAuditId IsNot Nothing Then
                            .RqgpAuditId = CType(VBStrToHPStr(Me.RqgpAuditId.PadRight(8), 8), Char())
                        Else
                            .RqgpAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If

                        s = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The user sees a message box first, then the caller receives an
                    ' ApplicationException. s is returned only when the conversion succeeded.
                    MsgBox("Error in public AsString.  Class>" & _
                           "GLDSYS" & _
                           " and structure>" & _
                           "M_REQ_GROUP" & _
                           ".  message>" & _
                           ex.Message.ToString() & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & _
                                                   "GLDSYS" & _
                                                   " and structure>" & _
                                                   "M_REQ_GROUP" & _
                                                   ".  message>" & _
                                                   ex.Message.ToString() & _
                                                   "<stacktrace>" & _
                                                   ex.StackTrace.ToString())

                Finally


                End Try
            Else
                Try
                    ' Each width in this branch must equal the SizeConst of the matching HPStruct
                    ' array, because marshalling rejects an embedded array whose length differs
                    ' from its declared size. The offsets follow from those sizes: Group at 2,
                    ' Name at 14, NameAbbr at 44, DftDiQueue at 52, DftQueue at 54, the two flags
                    ' at 66 and 67, FlagsRfu at 68, Rfu at 70, and the audit fields at 120, 124
                    ' and 128.
                    With sHPInt
                        If Me.RqgpDiGroup IsNot Nothing Then
                            ' In the HP layout DiGroup is plain text of width 2, with no zero
                            ' fill.
                            .RqgpDiGroup = CType(VBStrToHPStr(Me.RqgpDiGroup.PadRight(2), 2), Char())
                        Else
                            .RqgpDiGroup = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Me.RqgpGroup IsNot Nothing Then
                            .RqgpGroup = CType(VBStrToHPStr(Me.RqgpGroup.PadRight(12), 12), Char())
                        Else
                            .RqgpGroup = CType(VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If Me.RqgpName IsNot Nothing Then
                            .RqgpName = CType(VBStrToHPStr(Me.RqgpName.PadRight(30), 30), Char())
                        Else
                            .RqgpName = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Me.RqgpNameAbbr IsNot Nothing Then
                            .RqgpNameAbbr = CType(VBStrToHPStr(Me.RqgpNameAbbr.PadRight(8), 8), Char())
                        Else
                            .RqgpNameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Me.RqgpDftDiQueue IsNot Nothing Then
                            .RqgpDftDiQueue = CType(VBStrToHPStr(Me.RqgpDftDiQueue.PadRight(2), 2), Char())
                        Else
                            .RqgpDftDiQueue = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Me.RqgpDftQueue IsNot Nothing Then
                            .RqgpDftQueue = CType(VBStrToHPStr(Me.RqgpDftQueue.PadRight(12), 12), Char())
                        Else
                            .RqgpDftQueue = CType(VBStrToHPStr(Space(12), 12), Char())
                        End If
                        If Me.RqgpDisableGlobalBeg IsNot Nothing Then
                            .RqgpDisableGlobalBeg = CType(VBStrToHPStr(Me.RqgpDisableGlobalBeg.PadRight(1), 1), Char())
                        Else
                            .RqgpDisableGlobalBeg = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Me.RqgpDisableGlobalEnd IsNot Nothing Then
                            .RqgpDisableGlobalEnd = CType(VBStrToHPStr(Me.RqgpDisableGlobalEnd.PadRight(1), 1), Char())
                        Else
                            .RqgpDisableGlobalEnd = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Me.RqgpFlagsRfu IsNot Nothing Then
                            .RqgpFlagsRfu = CType(VBStrToHPStr(Me.RqgpFlagsRfu.PadRight(2), 2), Char())
                        Else
                            .RqgpFlagsRfu = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Me.RqgpRfu IsNot Nothing Then
                            .RqgpRfu = CType(VBStrToHPStr(Me.RqgpRfu.PadRight(50), 50), Char())
                        Else
                            .RqgpRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' Date and time each become 4-character COMP values, matching the
                        ' SizeConst of 4 for RqgpAuditDate and RqgpAuditTime.
                        .RqgpAuditDate = CType(VBDateToCOMP(Me.RqgpAuditDate), Char())
                        .RqgpAuditTime = CType(VarToCOMP(Me.RqgpAuditTime, 8, 0), Char())
                        If Me.RqgpAuditId IsNot Nothing Then
                            ' The HP layout reserves 4 characters at offset 128 for the audit id,
                            ' against 8 in the QDBI path.
                            .RqgpAuditId = CType(VBStrToHPStr(Me.RqgpAuditId.PadRight(4), 4), Char())
                        Else
                            .RqgpAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If

                        s = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & _
                           "GLDSYS" & _
                           " and structure>" & _
                           "M_REQ_GROUP" & _
                           ".  message>" & _
                           ex.Message.ToString() & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & _
                                                   "GLDSYS" & _
                                                   " and structure>" & _
                                                   "M_REQ_GROUP" & _
                                                   ".  message>" & _
                                                   ex.Message.ToString() & _
                                                   "<stacktrace>" & _
                                                   ex.StackTrace.ToString())

                Finally


                End Try

            End If
            ' Both branches assign s before any normal exit, because every failure leaves through
            ' a rethrow.
            Return s

        End Function
#End Region

#Region "FromString-function"

        ''' <summary>
        ''' Decodes str into a brand-new M_REQ_GROUP and returns it. Me is neither read nor
        ''' modified, so callers must use the returned value. The shared layout structure is
        ''' replaced by the parsed record first, and then each array is turned into a String and
        ''' converted back to its public type.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_REQ_GROUP
            Try
                ' Built through the String constructor so that Tag and ExtraData are not Nothing
                ' on the returned record.
                Dim s As New M_REQ_GROUP(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If (sFormat = "QDBI") Then
                    ' Parses the text into the shared QDBI structure, replacing whatever an
                    ' earlier AsString or FromString left in it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString reduces the stored DiGroup text to width 2 with "0" as the
                    ' fill, pairing with the width-3 InflateString used by AsString.
                    s.RqgpDiGroup = DeflateString(New String(sQDBIInt.RqgpDiGroup), 2, "0", True)
                    s.RqgpGroup = HPStrToVBStr(New String(sQDBIInt.RqgpGroup))
                    s.RqgpName = HPStrToVBStr(New String(sQDBIInt.RqgpName))
                    s.RqgpNameAbbr = HPStrToVBStr(New String(sQDBIInt.RqgpNameAbbr))
                    s.RqgpDftDiQueue = DeflateString(New String(sQDBIInt.RqgpDiGroup), 2, "0", True)
                    s.RqgpDftQueue = HPStrToVBStr(New String(sQDBIInt.RqgpDftQueue))
                    s.RqgpDisableGlobalBeg = HPStrToVBStr(New String(sQDBIInt.RqgpDisableGlobalBeg))
                    s.RqgpDisableGlobalEnd = HPStrToVBStr(New String(sQDBIInt.RqgpDisableGlobalEnd))
                    s.RqgpFlagsRfu = HPStrToVBStr(New String(sQDBIInt.RqgpFlagsRfu))
                    s.RqgpRfu = HPStrToVBStr(New String(sQDBIInt.RqgpRfu))
                    ' Date and time are decoded with the unsigned numeric readers that pair with
                    ' the writers in the QDBI AsString branch, and the time is narrowed to Integer
                    ' with CInt.
                    s.RqgpAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RqgpAuditDate))
                    s.RqgpAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.RqgpAuditTime), 0))
                    s.RqgpAuditId = HPStrToVBStr(New String(sQDBIInt.RqgpAuditId))
                Else
                    ' Unmarshals the 132-character record into the shared HPStruct. Each Char
                    ' array then becomes a String through New String before HPStrToVBStr converts
                    ' it.
                    sHPInt = sHPInt.FromString(str)
                    s.RqgpDiGroup = HPStrToVBStr(New String(sHPInt.RqgpDiGroup))
                    s.RqgpGroup = HPStrToVBStr(New String(sHPInt.RqgpGroup))
                    s.RqgpName = HPStrToVBStr(New String(sHPInt.RqgpName))
                    s.RqgpNameAbbr = HPStrToVBStr(New String(sHPInt.RqgpNameAbbr))
                    s.RqgpDftDiQueue = HPStrToVBStr(New String(sHPInt.RqgpDftDiQueue))
                    s.RqgpDftQueue = HPStrToVBStr(New String(sHPInt.RqgpDftQueue))
                    s.RqgpDisableGlobalBeg = HPStrToVBStr(New String(sHPInt.RqgpDisableGlobalBeg))
                    s.RqgpDisableGlobalEnd = HPStrToVBStr(New String(sHPInt.RqgpDisableGlobalEnd))
                    s.RqgpFlagsRfu = HPStrToVBStr(New String(sHPInt.RqgpFlagsRfu))
                    s.RqgpRfu = HPStrToVBStr(New String(sHPInt.RqgpRfu))
                    ' The 4-character COMP values at offsets 120 and 124 are turned back into a
                    ' Date and, through CInt, an Integer.
                    s.RqgpAuditDate = COMPToVBDate(New String(sHPInt.RqgpAuditDate))
                    s.RqgpAuditTime = CInt(COMPToVar(New String(sHPInt.RqgpAuditTime), 0))
                    s.RqgpAuditId = HPStrToVBStr(New String(sHPInt.RqgpAuditId))

                End If
                Return s

            Catch ex As Exception
                ' Any failure, whether a malformed record or a conversion error, is shown in a
                ' message box and rethrown as ApplicationException, so no partly filled record is
                ' ever returned.
                MsgBox("Error in Public FromString.  Class>" & _
                                       "GLDSYS" & _
                                       " and structure>" & _
                                       "M_REQ_GROUP" & _
                                       ".  message>" & _
                                       ex.Message.ToString & _
                                       "<stacktrace>" & _
                                       ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>" & _
                                           "GLDSYS" & _
                                           " and structure>" & _
                                           "M_REQ_GROUP" & _
                                           ".  message>" & _
                                           ex.Message.ToString & _
                                           "<stacktrace>" & _
                                           ex.StackTrace.ToString())
            End Try
        End Function
#End Region

#End Region

#Region "IMasterfileRetriever"

        ''' <summary>
        ''' The obj argument is not used; the record serialized is always Me, so callers must invoke
        ''' this on the value they want written.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new structure boxed as IMasterfileRetriever. The instance it is called on
        ''' only supplies the method and is not changed.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


#End Region

#Region "H&P-records-for-M_REQ_GROUP-structure"

        Partial Private Structure HPStruct

            ''' <summary>
            ''' HPStruct mirrors the 132-byte HP record byte for byte. Fields are laid out
            ''' sequentially in declaration order and each Char is marshalled as one ANSI byte, so
            ''' each SizeConst is also that field's width in the record string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqgpDiGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqgpGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RqgpName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqgpNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqgpDftDiQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqgpDftQueue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqgpDisableGlobalBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqgpDisableGlobalEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqgpFlagsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RqgpRfu() As Char
            ''' <summary>
            ''' Date, time and audit id take 4 bytes each, filling the last 12 bytes of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqgpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqgpAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqgpAuditId() As Char

            ''' <summary>
            ''' Marshals the structure into unmanaged memory and copies those bytes into a managed
            ''' array, which ByteArrayToString turns into the record string. The array is exactly
            ''' Marshal.SizeOf(Me) bytes long.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRec As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The byte array is sized with the same Marshal.SizeOf as the unmanaged
                    ' buffer, so Marshal.Copy moves the whole record and nothing more.
                    Dim byteSend As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim bufferSend As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes each Char array into its fixed slot and fails if
                        ' an array's length differs from its SizeConst. The public AsString guards
                        ' against this by passing each field's width.
                        Marshal.StructureToPtr(Me, bufferSend, True)
                        Marshal.Copy(bufferSend, byteSend, 0, iSize)
                    Finally
                        ' Freed in Finally so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(bufferSend)
                    End Try
                    sRec = ByteArrayToString(byteSend)
                Catch ex As Exception
                    ' This handler shows its dialog and rethrows. The public AsString catches that
                    ' exception and shows a second dialog before wrapping it again.
                    MsgBox("Error in Internal AsString.  Class>" & _
                           "GLDSYS" & _
                           " and structure>" & _
                           "M_REQ_GROUP" & _
                           ".  message>" & _
                           ex.Message.ToString() & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & _
                                                   "GLDSYS" & _
                                                   " and structure>" & _
                                                   "M_REQ_GROUP" & _
                                                   ".  message>" & _
                                                   ex.Message.ToString() & _
                                                   "<stacktrace>" & _
                                                   ex.StackTrace.ToString())

                Finally

                End Try

                Return sRec
            End Function

            'FromString
            Friend Function FromString(str As String) As HPStruct
                ' s is returned only after PtrToStructure succeeds; failures leave through the
                ' rethrow below.
                Dim s As HPStruct

                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bufferSend As IntPtr
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a terminating
                    ' null. A shorter str is first padded with spaces to a whole record of
                    ' Marshal.SizeOf(Me) characters (132).
                    bufferSend = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads only Marshal.SizeOf(Me) bytes, so characters past the
                    ' 132nd are ignored. For example, a 140-character string yields a record built
                    ' from its first 132 characters.
                    Dim objBuf As Object = Marshal.PtrToStructure(bufferSend, Me.GetType())
                    s = CType(objBuf, HPStruct)
                    ' Releases the unmanaged copy of the string once the structure has been copied
                    ' out of it.
                    Marshal.FreeHGlobal(bufferSend)

                Catch ex As Exception
                    ' Shown here and rethrown. The public FromString then catches this
                    ' ApplicationException, shows its own dialog and wraps it again, so the final
                    ' message nests both texts.
                    MsgBox("Error in Internal FromString.  Class>" & _
                                           "GLDSYS" & _
                                           " and structure>" & _
                                           "M_REQ_GROUP" & _
                                           ".  message>" & _
                                           ex.Message.ToString & _
                                           "<stacktrace>" & _
                                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & _
                                               "GLDSYS" & _
                                               " and structure>" & _
                                               "M_REQ_GROUP" & _
                                               ".  message>" & _
                                               ex.Message.ToString & _
                                               "<stacktrace>" & _
                                               ex.StackTrace.ToString())

                Finally

                End Try

                Return s

            End Function

        End Structure
#End Region

    End Structure

#End Region

End Class
