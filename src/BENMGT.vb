' Holds one benefit invoice record as ordinary .NET fields and converts it to and from fixed-width
' text records in two layouts, chosen by a format string: "QDBI" selects a 74-character layout and
' any other value a 100-character one. On the write path, AsString converts each field into the
' matching field of a shared layout structure, which is then marshaled to unmanaged memory and
' read back as one character per byte. On the read path, FromString copies the text into unmanaged
' memory as ANSI, marshals it onto the shared layout structure and converts each field back into a
' new record. The two layout structures are shared by all instances, and each conversion
' overwrites the one it uses. ObjectToString and StringToObject expose the same two paths through
' IMasterfileRetriever, and the conversion methods show failures in a message box before throwing
' an ApplicationException that carries the message and stack trace.
Partial Public Class BENMGT
    Partial Public Structure D_BEN_INVOICE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "TELTANOR Editor Generated Variables"
        ' This variable is used by some of the common classes to randomly
        ' assign a color coding so that you can see which record passes from
        ' the datasystem through the business system and into the front end.
        Public Tag As Object
        ' The following variable allows the developer to allocate an unlimited
        ' number of additional variables from within any module for any purpose.
        ' Normally the TELTANORResizeStructure() would be run on the return data from
        ' the datasystems in the client applications.
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        ' Detects to see if any of the variables in this structure is changed.
        Public IsDirty As Boolean
#End Region

#Region "Pascal Declaration"
        '  D_BEN_INVOICE = RECORD
        '    BivDiNo:           STRING [2];     { FILE i/d number                }
        '    BivSsn0:           STRING [1];     { 3RD DIGIT OF SSN (M.1055)      }
        '    BivSsn:            STRING [9];     { LAST 9 DIGITS OF M.1055        }
        '    BivInvCycle: STRING [2]; BivDateStart: DateType; BiodateEnd: DateType;
        '    BivCustNo:         STRING [6];
        '    BivInvNo:         STRING [6]; BivInvDate: DateType; Bivrfu50: STRING [50];
        'END; (*D_BEN_INVOICE*)
#End Region

#Region "Constructor(s)"
        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this one takes an argument it
        ''' never reads; FromString passes Nothing. Only records built through it get a Tag object
        ''' and an empty ExtraData dictionary, while a record from Dim or a default New leaves both
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub
#End Region

        ''' <summary>
        ''' Two characters in the 100-character layout; in the QDBI layout it is given width three
        ''' on write and narrowed back to two on read (see AsString and FromString).
        ''' </summary>
        Public BivDiNo As String

        ''' <summary>
        ''' Present only in the 100-character layout: the QDBI write ignores it and a QDBI read
        ''' leaves it Nothing.
        ''' </summary>
        Public BivSsn0 As String

        Public BivSsn As String

        ''' <summary>
        ''' This date and the three below follow one rule: in the 100-character layout each is a
        ''' 4-character COMP field, and in the QDBI layout an 8-character unsigned number.
        ''' </summary>
        Public BivAuditDate As Date

        ''' <summary>
        ''' Written with VarToCOMP or VarToHPUnsignedNum using the arguments 8 and 0, and read back
        ''' with 0, into 4 characters in the 100-character layout and 8 in the QDBI layout.
        ''' </summary>
        Public BivAuditTime As Integer

        ''' <summary>
        ''' Four characters in the 100-character layout but eight in QDBI, so the same value is
        ''' padded to different widths: "AB" is passed as "AB  " for one and "AB      " for the
        ''' other.
        ''' </summary>
        Public BivAuditId As String

        ''' <summary>
        ''' Two characters in both layouts.
        ''' </summary>
        Public BivInvCycle As String

        Public BivDateStart As Date

        Public BivDateEnd As Date

        ''' <summary>
        ''' Six characters in both layouts, as is BivInvNo.
        ''' </summary>
        Public BivCustNo As String

        Public BivInvNo As String

        Public BivInvDate As Date

        ''' <summary>
        ''' Fifty characters, present only in the 100-character layout, where it fills positions 50
        ''' to 99; QDBI conversions neither write nor read it.
        ''' </summary>
        Public BivRfu50 As String

        ''' <summary>
        ''' Shared by every D_BEN_INVOICE, so each AsString or FromString in the 100-character
        ''' layout overwrites what the previous call left here; GetSize and ByteArrayToString also
        ''' measure this instance.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct

        ''' <summary>
        ''' The QDBI counterpart of sHPInt, overwritten in the same way by each QDBI conversion.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Returns the marshaled byte size of the chosen layout; the QDBI fields add up to
        ''' 3+9+8+8+8+2+8+8+6+6+8 = 74 characters. The size comes from the field attributes, so it
        ''' does not depend on what a previous call stored in the shared structure.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison ignores case and surrounding blanks, as AsString and FromString do,
            ' so "QDBI" in any case measures the QDBI record. Every other value measures the HP
            ' record, which is 100 characters.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' The message box blocks until it is dismissed, and the thrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as an InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Produces the record text for this instance: each field is converted and written into the
        ''' shared layout structure for the chosen format, and that structure then renders itself. A
        ''' null string is written as blanks of its field width, so a record with every string unset
        ''' still fills every string field.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' The QDBI field is three characters: the value is padded to three,
                            ' and InflateString is given width 3 with fill "0"; FromString
                            ' reverses this with DeflateString to width two. A null value is
                            ' passed as three blanks.
                            If BivDiNo Is Nothing Then
                                .BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            Else
                                .BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(BivDiNo.PadRight(3), 3, "0", False)
                            End If
                            ' BivSsn0 has no QDBI field, so only the nine characters of BivSsn are
                            ' written for the SSN here.
                            If BivSsn Is Nothing Then
                                .BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            Else
                                .BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivSsn.PadRight(9), 9)
                            End If
                            ' Dates and the audit time are value types and get no null check; an
                            ' unset Date is converted as Date's default value.
                            .BivAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BivAuditDate)
                            .BivAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(BivAuditTime, 8, 0)
                            If BivAuditId Is Nothing Then
                                .BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivAuditId.PadRight(8), 8)
                            End If
                            If BivInvCycle Is Nothing Then
                                .BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivInvCycle.PadRight(2), 2)
                            End If
                            .BivDateStart = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BivDateStart)
                            .BivDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BivDateEnd)
                            If BivCustNo Is Nothing Then
                                .BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivCustNo.PadRight(6), 6)
                            End If
                            If BivInvNo Is Nothing Then
                                .BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivInvNo.PadRight(6), 6)
                            End If
                            .BivInvDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BivInvDate)
                        End With
                        ' The With block changed the shared field itself, so this renders the
                        ' values just written.
                        Return sQDBIInt.AsString
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any format other than QDBI, including Nothing or an empty string, lands here and
                ' writes the 100-character layout.
                Case Else
                    Try
                        With sHPInt
                            ' Strings are padded to the field width with PadRight before
                            ' conversion: a BivDiNo of "7" is passed as "7 ", and a null one as
                            ' two blanks.
                            If BivDiNo Is Nothing Then
                                .BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivDiNo.PadRight(2), 2)
                            End If
                            If BivSsn0 Is Nothing Then
                                .BivSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .BivSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivSsn0.PadRight(1), 1)
                            End If
                            If BivSsn Is Nothing Then
                                .BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            Else
                                .BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivSsn.PadRight(9), 9)
                            End If
                            ' In this layout each date is a 4-character COMP field rather than the
                            ' 8-character number used for QDBI.
                            .BivAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(BivAuditDate)
                            .BivAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(BivAuditTime, 8, 0)
                            ' The audit ID is four characters here, against eight in QDBI.
                            If BivAuditId Is Nothing Then
                                .BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivAuditId.PadRight(4), 4)
                            End If
                            If BivInvCycle Is Nothing Then
                                .BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivInvCycle.PadRight(2), 2)
                            End If
                            .BivDateStart = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(BivDateStart)
                            .BivDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(BivDateEnd)
                            If BivCustNo Is Nothing Then
                                .BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivCustNo.PadRight(6), 6)
                            End If
                            If BivInvNo Is Nothing Then
                                .BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivInvNo.PadRight(6), 6)
                            End If
                            .BivInvDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(BivInvDate)
                            ' Only this layout carries the 50-character BivRfu50, which occupies
                            ' the second half of the 100-character record.
                            If BivRfu50 Is Nothing Then
                                .BivRfu50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            Else
                                .BivRfu50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(BivRfu50.PadRight(50), 50)
                            End If
                        End With
                        ' HPStruct.AsString marshals the filled structure and maps each resulting
                        ' byte to one character.
                        Return sHPInt.AsString
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses text in the chosen layout into a new record and neither reads nor changes this
        ''' instance's fields. The returned record has IsDirty False and a fresh Tag and ExtraData;
        ''' for QDBI it leaves BivSsn0 and BivRfu50 Nothing, because that layout has no such fields.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BEN_INVOICE
            Try
                Dim o As New D_BEN_INVOICE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into the shared field before its fields
                        ' are read, so a later QDBI call replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString is given width 2 and fill "0", reversing the width-3
                        ' InflateString call in AsString.
                        o.BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(CType(sQDBIInt.BivDiNo, String), 2, "0", True)
                        o.BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.BivSsn, String))
                        o.BivAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.BivAuditDate, String))
                        o.BivAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.BivAuditTime, String), 0)
                        o.BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.BivAuditId, String))
                        o.BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.BivInvCycle, String))
                        o.BivDateStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.BivDateStart, String))
                        o.BivDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.BivDateEnd, String))
                        o.BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.BivCustNo, String))
                        o.BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.BivInvNo, String))
                        o.BivInvDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.BivInvDate, String))
                    Case Else
                        ' A failure inside HPStruct.FromString, such as a null str reaching
                        ' PadRight, has already shown its own message box; the Catch below shows a
                        ' second one and wraps the text again.
                        sHPInt = sHPInt.FromString(str)
                        o.BivDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivDiNo, String))
                        o.BivSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivSsn0, String))
                        o.BivSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivSsn, String))
                        ' COMP dates and the audit time are read back with COMPToVBDate and
                        ' COMPToVar, mirroring VBDateToCOMP and VarToCOMP in AsString.
                        o.BivAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(CType(sHPInt.BivAuditDate, String))
                        o.BivAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(CType(sHPInt.BivAuditTime, String), 0)
                        o.BivAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivAuditId, String))
                        o.BivInvCycle = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivInvCycle, String))
                        o.BivDateStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(CType(sHPInt.BivDateStart, String))
                        o.BivDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(CType(sHPInt.BivDateEnd, String))
                        o.BivCustNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivCustNo, String))
                        o.BivInvNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivInvNo, String))
                        o.BivInvDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(CType(sHPInt.BivInvDate, String))
                        o.BivRfu50 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.BivRfu50, String))
                End Select
                Return o
            Catch ex As System.Exception
                MsgBox("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry for writing: delegates to AsString on this instance with the same format
        ''' string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry for reading: the D_BEN_INVOICE returned by FromString is boxed into the
        ''' interface type, so later changes through that reference do not touch this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Byte image of the 100-character layout. Fields are marshaled in declaration order as
        ''' fixed arrays of one byte per character, so order and SizeConst fix each position:
        ''' BivDiNo 0-1, BivSsn0 2, BivSsn 3-11, audit date, time and ID 12-23, BivInvCycle 24-25,
        ''' the two period dates 26-33, BivCustNo 34-39, BivInvNo 40-45, BivInvDate 46-49 and
        ''' BivRfu50 50-99.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BivDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BivSsn0() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend BivSsn() As Char

            ''' <summary>
            ''' Four characters holding a COMP value; reordering or resizing any field here moves
            ''' every later field and changes what GetSize returns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivAuditTime() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BivInvCycle() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivDateStart() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivDateEnd() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BivCustNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BivInvNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BivInvDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend BivRfu50() As Char

            ''' <summary>
            ''' Renders the structure as text: it is marshaled into a temporary unmanaged buffer,
            ''' the bytes are copied into a managed array, and ByteArrayToString turns each byte
            ''' into one character, giving a 100-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' RecSize is 100, and the array below uses the same size because VB array
                    ' bounds are inclusive: an upper bound of 100 - 1 = 99 gives 100 elements.
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pBuffer As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(RecSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pBuffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(pBuffer, byteArray, 0, RecSize)
                    Finally
                        ' The Finally frees the unmanaged buffer whether or not marshaling or
                        ' copying fails.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text by copying it into unmanaged memory as ANSI and
            ''' marshaling the buffer back onto the structure; Me supplies only its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim ReturnHPStruct As New HPStruct
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The ANSI copy is read back as a whole record. A shorter input is padded with
                    ' blanks to the full 100 characters of the HP layout.
                    Dim pBuffer As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(RecSize))
                    ' PadRight does not shorten text longer than 100 characters, but only the
                    ' first 100 bytes of the buffer are read into the fields.
                    ReturnHPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pBuffer, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
                    Return ReturnHPStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string has exactly as many
            ''' characters as the array has bytes; bytes below 128 keep their ASCII character, and
            ''' higher ones go through Chr's code-page conversion.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A null array yields 100 blanks, the size of the HP layout, instead of an
                    ' empty string.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), size)
                    Dim bytearraystring As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each by As Byte In byteArray
                        bytearraystring.Append(Chr(by))
                    Next
                    Return bytearraystring.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives two bytes per character in little-endian
            ''' UTF-16, so "AB" becomes four bytes; this differs from the one-byte-per-character
            ''' mapping in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As System.Text.UnicodeEncoding
                Try
                    enc = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "D_BEN_INVOICE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Byte image of the 74-character QDBI layout, in declaration order: BivDiNo 0-2,
            ''' BivSsn 3-11, audit date, time and ID 12-35, BivInvCycle 36-37, the two period dates
            ''' 38-53, BivCustNo 54-59, BivInvNo 60-65 and BivInvDate 66-73. The outer structure
            ''' calls its AsString and FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend BivDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend BivSsn() As Char

            ''' <summary>
            ''' Dates and the audit time take eight characters here, twice their COMP width in
            ''' HPStruct, and the audit ID below is also eight.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivAuditTime() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BivInvCycle() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivDateStart() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivDateEnd() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BivCustNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BivInvNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BivInvDate() As Char
        End Structure

    End Structure

End Class
