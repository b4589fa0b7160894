' Converts one supplier cross-reference record between its .NET field values and a fixed-width
' record string, using one of two layouts picked by a format name: "QDBI" selects one layout and
' any other name the HP layout. AsString pads or blanks each field to a fixed width and passes it
' through the QSSHPNET converters into a working record (sQDBIInt or sHPInt). That record's own
' AsString then produces the final text. FromString runs the other way: it parses the text into
' the same working record and decodes each field into a new structure. ObjectToString and
' StringToObject expose this pair through IMasterfileRetriever so generic masterfile code can call
' them. Every call overwrites the working record it uses, so that record only reflects the most
' recent conversion.
Imports LorroZo.TELTANORNetBase

Partial Public Class ECOMRC

#Region "----------------D_ECOM_SUP_XREF FD and Working-storage Structures----------------"

    Partial Public Structure D_ECOM_SUP_XREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Each string field is padded to a fixed width in AsString before encoding. A value
        ''' shorter than that width is stored with trailing blanks, and a Nothing value is stored as
        ''' all blanks.
        ''' </summary>
        Public EcsxId As String                'X(08)
        Public EcsxId2 As String               'X(08)
        Public EcsxSupplier As String          'X(40)
        Public EcsxDist As String              'X(03)
        Public EcsxDiNo As String              'X(02)
        ''' <summary>
        ''' Held as an Integer but written with six digits, matching the PIC in its comment, so the
        ''' record has room for values from 0 to 999999.
        ''' </summary>
        Public EcsxVeNo As Integer             'S9(06) COMP-3
        Public EcsxSupActiveFlag As String     'X(01)
        Public EcsxUpdateVeFlag As String      'X(01)
        Public EcsxFlag3Rfu As String          'X(01)
        Public EcsxFlag4Rfu As String          'X(01)
        Public EcsxFlag5Rfu As String          'X(01)
        Public EcsxFlag6Rfu As String          'X(01)
        Public EcsxFlag7Rfu As String          'X(01)
        Public EcsxFlag8Rfu As String          'X(01)
        Public EcsxFlag9Rfu As String          'X(01)
        Public EcsxFlag10Rfu As String         'X(01)
        ''' <summary>
        ''' The fifty-character spare area is padded and stored like any other text field, so
        ''' whatever a caller puts here survives a round trip through both layouts.
        ''' </summary>
        Public EcsxRfu As String               'X(50)
        Public EcsxAuditId As String           'X(08)
        ''' <summary>
        ''' A .NET Date here, packed into a number by the date converters in AsString and turned
        ''' back into a Date by FromString.
        ''' </summary>
        Public EcsxAuditDate As Date           'S9(08) COMP-3
        ''' <summary>
        ''' Audit time is kept as a plain Integer and only becomes a packed number inside the record
        ''' text.
        ''' </summary>
        Public EcsxAuditTime As Integer        'S9(06) COMP-3

        ''' <summary>
        ''' Builds the record text by filling the working record for the chosen layout field by
        ''' field, then returning that record's own AsString. The fields of this structure are only
        ''' read, never changed.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'This method uses StructLayout attributes to properly pad/upsize fields (e.g if a
            'character field is too short for the FD, its field will be padded to cover the FD
            'size). This is important for PIC X and PIC 9 fields. For fields with S in the PIC,
            'be sure to supply a signed value. Dates should be properly treated as dates as well.
            Dim ReturnValue As String

            ' The format name is matched after trimming and uppercasing, so " qdbi" selects the
            ' QDBI layout. Every other value, including an empty name, falls to the HP layout in
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try

                        ' Fields are written into sQDBIInt in place, so whatever it held from an
                        ' earlier call is replaced for every field this branch sets.
                        With sQDBIInt
                            ' A Nothing string is replaced by blanks of the same width, so no
                            ' field is ever missing from the record. For example, EcsxId "AB12"
                            ' becomes "AB12" plus four spaces, and Nothing becomes eight spaces.
                            If Not (EcsxId Is Nothing) Then
                                .EcsxId = QSSHPNET.VBStrToHPStr(EcsxId.PadRight(8), 8)
                            Else
                                .EcsxId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (EcsxSupplier Is Nothing) Then
                                .EcsxSupplier = QSSHPNET.VBStrToHPStr(EcsxSupplier.PadRight(40), 40)
                            Else
                                .EcsxSupplier = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If Not (EcsxDist Is Nothing) Then
                                ' EcsxDist goes through InflateString here, with width 3 and "0"
                                ' as its fill argument, rather than the plain text conversion used
                                ' for the other strings. Its encoding in this layout therefore
                                ' differs from the HP branch below.
                                .EcsxDist = QSSHPNET.InflateString(EcsxDist.PadRight(3), 3, "0", False)
                            Else
                                .EcsxDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' The 6 passed here is the digit count of this field, so the number
                            ' lands in a six-digit slot of the record.
                            .EcsxVeNo = QSSHPNET.VarToHPUnsignedNum(EcsxVeNo, 6, 0)
                            ' The one-character flags follow the same pattern with width 1, so an
                            ' empty or Nothing flag is stored as a single blank.
                            If Not (EcsxSupActiveFlag Is Nothing) Then
                                .EcsxSupActiveFlag = QSSHPNET.VBStrToHPStr(EcsxSupActiveFlag.PadRight(1), 1)
                            Else
                                .EcsxSupActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxUpdateVeFlag Is Nothing) Then
                                .EcsxUpdateVeFlag = QSSHPNET.VBStrToHPStr(EcsxUpdateVeFlag.PadRight(1), 1)
                            Else
                                .EcsxUpdateVeFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag3Rfu Is Nothing) Then
                                .EcsxFlag3Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag3Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag3Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag4Rfu Is Nothing) Then
                                .EcsxFlag4Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag4Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag4Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag5Rfu Is Nothing) Then
                                .EcsxFlag5Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag5Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag5Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag6Rfu Is Nothing) Then
                                .EcsxFlag6Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag6Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag6Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag7Rfu Is Nothing) Then
                                .EcsxFlag7Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag7Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag7Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag8Rfu Is Nothing) Then
                                .EcsxFlag8Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag8Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag8Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag9Rfu Is Nothing) Then
                                .EcsxFlag9Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag9Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag9Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag10Rfu Is Nothing) Then
                                .EcsxFlag10Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag10Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag10Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxRfu Is Nothing) Then
                                .EcsxRfu = QSSHPNET.VBStrToHPStr(EcsxRfu.PadRight(50), 50)
                            Else
                                .EcsxRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            If Not (EcsxAuditId Is Nothing) Then
                                .EcsxAuditId = QSSHPNET.VBStrToHPStr(EcsxAuditId.PadRight(8), 8)
                            Else
                                .EcsxAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' In this layout, date and time go through the HP unsigned-number
                            ' converters. FromString reads them back with HPUnsignedNumToVBDate
                            ' and HPUnsignedNumToVar, and the two sides must stay paired for the
                            ' values to round-trip.
                            .EcsxAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EcsxAuditDate)
                            .EcsxAuditTime = QSSHPNET.VarToHPUnsignedNum(EcsxAuditTime, 8, 0)
                            ' The working record serializes the padded fields itself, so the field
                            ' order and total length of the result come from that record's layout,
                            ' not from this method.
                            ReturnValue = sQDBIInt.AsString
                        End With

                    Catch ex As Exception
                        ' Any conversion failure is first shown in a modal message box, so the
                        ' exception below is raised only after the user closes it. The rethrow
                        ' carries the original message and stack trace as text, not as an inner
                        ' exception.
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Default branch: the HP layout is built in sHPInt, which the QDBI branch never
                ' touches, so each layout keeps its own working record.
                Case Else
                    Try

                        ' Nothing strings get the same blank padding as in the QDBI branch, but
                        ' this layout also carries EcsxId2 and EcsxDiNo as fields of their own.
                        With sHPInt
                            If Not (EcsxId Is Nothing) Then
                                .EcsxId = QSSHPNET.VBStrToHPStr(EcsxId.PadRight(8), 8)
                            Else
                                .EcsxId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' EcsxId2 gets the same eight-character blank-for-Nothing treatment as
                            ' EcsxId.
                            If Not (EcsxId2 Is Nothing) Then
                                .EcsxId2 = QSSHPNET.VBStrToHPStr(EcsxId2.PadRight(8), 8)
                            Else
                                .EcsxId2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (EcsxSupplier Is Nothing) Then
                                .EcsxSupplier = QSSHPNET.VBStrToHPStr(EcsxSupplier.PadRight(40), 40)
                            Else
                                .EcsxSupplier = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If Not (EcsxDist Is Nothing) Then
                                .EcsxDist = QSSHPNET.VBStrToHPStr(EcsxDist.PadRight(2), 2)
                            Else
                                .EcsxDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (EcsxDiNo Is Nothing) Then
                                .EcsxDiNo = QSSHPNET.VBStrToHPStr(EcsxDiNo.PadRight(2), 2)
                            Else
                                .EcsxDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .EcsxVeNo = QSSHPNET.VarToHPUnsignedNum(EcsxVeNo, 6, 0)
                            ' Flags are padded to one character exactly as in the QDBI branch, so
                            ' a flag written in either layout reads back as the same single
                            ' character.
                            If Not (EcsxSupActiveFlag Is Nothing) Then
                                .EcsxSupActiveFlag = QSSHPNET.VBStrToHPStr(EcsxSupActiveFlag.PadRight(1), 1)
                            Else
                                .EcsxSupActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxUpdateVeFlag Is Nothing) Then
                                .EcsxUpdateVeFlag = QSSHPNET.VBStrToHPStr(EcsxUpdateVeFlag.PadRight(1), 1)
                            Else
                                .EcsxUpdateVeFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag3Rfu Is Nothing) Then
                                .EcsxFlag3Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag3Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag3Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag4Rfu Is Nothing) Then
                                .EcsxFlag4Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag4Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag4Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag5Rfu Is Nothing) Then
                                .EcsxFlag5Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag5Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag5Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag6Rfu Is Nothing) Then
                                .EcsxFlag6Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag6Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag6Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag7Rfu Is Nothing) Then
                                .EcsxFlag7Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag7Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag7Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag8Rfu Is Nothing) Then
                                .EcsxFlag8Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag8Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag8Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag9Rfu Is Nothing) Then
                                .EcsxFlag9Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag9Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag9Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxFlag10Rfu Is Nothing) Then
                                .EcsxFlag10Rfu = QSSHPNET.VBStrToHPStr(EcsxFlag10Rfu.PadRight(1), 1)
                            Else
                                .EcsxFlag10Rfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (EcsxRfu Is Nothing) Then
                                .EcsxRfu = QSSHPNET.VBStrToHPStr(EcsxRfu.PadRight(50), 50)
                            Else
                                .EcsxRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            If Not (EcsxAuditId Is Nothing) Then
                                .EcsxAuditId = QSSHPNET.VBStrToHPStr(EcsxAuditId.PadRight(4), 4)
                            Else
                                .EcsxAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' This layout stores date and time through the COMP converters
                            ' instead. The Case Else of FromString reads them with COMPToVBDate
                            ' and COMPToVar to match.
                            .EcsxAuditDate = QSSHPNET.VBDateToCOMP(EcsxAuditDate)
                            .EcsxAuditTime = QSSHPNET.VarToCOMP(EcsxAuditTime, 8, 0)
                            ReturnValue = sHPInt.AsString
                        End With

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

            ' Each branch either assigns ReturnValue or throws, so a value is always present when
            ' this line is reached.
            Return (ReturnValue)

        End Function

        ''' <summary>
        ''' Builds and returns a new structure from record text rather than filling the instance it
        ''' is called on, though it does overwrite the sQDBIInt or sHPInt working record. Callers
        ''' therefore use the returned value, as in rec = rec.FromString(text, "QDBI").
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ECOM_SUP_XREF
            'This method complements the AsString method in that it returns a structure populated
            'with the data from the QDBI-compatible string passed into the function.
            Dim obj As New D_ECOM_SUP_XREF
            ' Holds the normalized format name so the Select below compares against a trimmed,
            ' uppercased copy and leaves the parameter untouched.
            Dim WorkingString As String

            'Clean up the format string, removing leading/trailing whitespace and translating to
            'uppercase
            WorkingString = Trim(UCase(DataFormatString))
            ' Any parsing or conversion error is caught below, reported and rethrown, so a partly
            ' filled structure is never returned.
            Try
                ' Text written by AsString has to be read back with a format name that selects the
                ' same layout, since the two layouts place and encode their fields differently.
                Select Case WorkingString
                    Case "QDBI"
                        ' The text is parsed into the working record first, and every line after
                        ' this one decodes from that record into obj. This assignment therefore
                        ' has to come before them.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each fixed-width field is cast to the Char array that HPStrToVBStr
                        ' receives, which turns it back into a .NET string.
                        obj.EcsxId = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxId, Char()))
                        obj.EcsxId2 = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxId, Char()))
                        obj.EcsxSupplier = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxSupplier, Char()))
                        obj.EcsxDist = QSSHPNET.DeflateString(CType(sQDBIInt.EcsxDist, Char()), 2, "0", True)
                        obj.EcsxDiNo = QSSHPNET.DeflateString(CType(sQDBIInt.EcsxDist, Char()), 2, "0", True)
                        ' Numeric fields are decoded with the HPUnsignedNum readers, mirroring the
                        ' writers used in the QDBI branch of AsString.
                        obj.EcsxVeNo = QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.EcsxVeNo, Char()), 0)
                        obj.EcsxSupActiveFlag = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxSupActiveFlag, Char()))
                        obj.EcsxUpdateVeFlag = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxUpdateVeFlag, Char()))
                        obj.EcsxFlag3Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag3Rfu, Char()))
                        obj.EcsxFlag4Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag4Rfu, Char()))
                        obj.EcsxFlag5Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag5Rfu, Char()))
                        obj.EcsxFlag6Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag6Rfu, Char()))
                        obj.EcsxFlag7Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag7Rfu, Char()))
                        obj.EcsxFlag8Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag8Rfu, Char()))
                        obj.EcsxFlag9Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag9Rfu, Char()))
                        obj.EcsxFlag10Rfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxFlag10Rfu, Char()))
                        obj.EcsxRfu = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxRfu, Char()))
                        obj.EcsxAuditId = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.EcsxAuditId, Char()))
                        ' Decodes the packed audit date back into a .NET Date with the reader that
                        ' pairs with VBDateToHPUnsignedNum in AsString.
                        obj.EcsxAuditDate = QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.EcsxAuditDate, Char()))
                        obj.EcsxAuditTime = QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.EcsxAuditTime, Char()), 0)

                    Case Else
                        ' Any format name other than QDBI, including an empty one, parses the text
                        ' with the HP layout into sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        obj.EcsxId = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxId, Char()))
                        obj.EcsxId2 = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxId2, Char()))
                        obj.EcsxSupplier = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxSupplier, Char()))
                        obj.EcsxDist = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxDist, Char()))
                        obj.EcsxDiNo = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxDiNo, Char()))
                        ' The vendor number uses the same unsigned-number reader in both layouts,
                        ' since AsString writes it with VarToHPUnsignedNum in each branch.
                        obj.EcsxVeNo = QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.EcsxVeNo, Char()), 0)
                        obj.EcsxSupActiveFlag = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxSupActiveFlag, Char()))
                        obj.EcsxUpdateVeFlag = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxUpdateVeFlag, Char()))
                        obj.EcsxFlag3Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag3Rfu, Char()))
                        obj.EcsxFlag4Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag4Rfu, Char()))
                        obj.EcsxFlag5Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag5Rfu, Char()))
                        obj.EcsxFlag6Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag6Rfu, Char()))
                        obj.EcsxFlag7Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag7Rfu, Char()))
                        obj.EcsxFlag8Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag8Rfu, Char()))
                        obj.EcsxFlag9Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag9Rfu, Char()))
                        obj.EcsxFlag10Rfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxFlag10Rfu, Char()))
                        obj.EcsxRfu = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxRfu, Char()))
                        obj.EcsxAuditId = QSSHPNET.HPStrToVBStr(CType(sHPInt.EcsxAuditId, Char()))
                        obj.EcsxAuditDate = QSSHPNET.COMPToVBDate(CType(sHPInt.EcsxAuditDate, Char()))
                        ' Audit time is read with COMPToVar, matching the VarToCOMP call in the HP
                        ' branch of AsString.
                        obj.EcsxAuditTime = QSSHPNET.COMPToVar(CType(sHPInt.EcsxAuditTime, Char()), 0)
                End Select

                'Return the object with data
                Return (obj)

            Catch ex As Exception
                ' Reports the failure with the same modal box as AsString before rethrowing, so
                ' the caller never receives obj when this path runs.
                MsgBox("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" + ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Interface entry point that returns the AsString text for the given format name, letting
        ''' masterfile code serialize the record without knowing its type.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Dim FinalString As String

            FinalString = AsString(DataFormatString)

            Return (FinalString)

        End Function

        ''' <summary>
        ''' Interface entry point for parsing. It returns the new structure from FromString as an
        ''' IMasterfileRetriever, which boxes a copy, so changing the result does not affect any
        ''' other copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return (FromString(str, DataFormatString))
        End Function

    End Structure
#End Region

End Class
