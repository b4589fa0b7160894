Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS


    Partial Public Structure STOCK_CLASS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns the record text for the named layout. This instance is not changed; only the
        ''' shared scratch record is overwritten.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim X As String

            ' Format names match case-insensitively and ignore surrounding blanks. Every value
            ' other than QDBI selects the HP layout. FromString uses the same test, so a record
            ' must be read back under the format name it was written with.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            '    Include Field DiNo Type CHAR Lng 3 Sgn None Offset 0 Occurs 1 Dims 0
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            '    Include Field WhNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If WhNo IsNot Nothing Then
                                ' PadRight only lengthens, so a value longer than the slot width
                                ' reaches the converter unshortened. The same pattern applies to
                                ' every text field below.
                                .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                            Else
                                .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '    Include Field No Type HPPIC Lng 3 Sgn None Offset 0 Occurs 1 Dims 0
                            If No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 2)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(3), 2)
                            End If


                            '    Include Field Name Type HPPIC Lng 30 Sgn None Offset 0 Occurs 1 Dims 0
                            If Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            '    Include Field NameAbbr Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '    Include Field AddSurcharge Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If AddSurcharge IsNot Nothing Then
                                .AddSurcharge = QSSHPNET.VBStrToHPStr(AddSurcharge.PadRight(2), 2)
                            Else
                                .AddSurcharge = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            '    Include Field SurchgPer Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .SurchgPer = QSSHPNET.VarToQDBISignedNum(SurchgPer, 3, 4)
                            '    Include Field ScAcctclass Type HPPIC Lng 50 Sgn None Offset 0 Occurs 1 Dims 0
                            If ScAcctclass IsNot Nothing Then
                                .ScAcctclass = QSSHPNET.VBStrToHPStr(ScAcctclass.PadRight(50), 50)
                            Else
                                .ScAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            '    Include Field RestockFee Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .RestockFee = QSSHPNET.VarToQDBISignedNum(RestockFee, 3, 4)
                            '    Include Field RestockFeeInd Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If RestockFeeInd IsNot Nothing Then
                                .RestockFeeInd = QSSHPNET.VBStrToHPStr(RestockFeeInd.PadRight(2), 2)
                            Else
                                .RestockFeeInd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '    Include Field RfAcctclass Type HPPIC Lng 50 Sgn None Offset 0 Occurs 1 Dims 0
                            If RfAcctclass IsNot Nothing Then
                                .RfAcctclass = QSSHPNET.VBStrToHPStr(RfAcctclass.PadRight(50), 50)
                            Else
                                .RfAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            '    Include Field DateAdded Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                            '    Include Field DateChged Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged)
                            '    Include Field OprIdAdd Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            If OprIdAdd IsNot Nothing Then
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '    Include Field OprIdChg Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '    Include Field TimeStamp Type VARZ Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                            X = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The failure is shown in a message box, which waits for the user, and is
                        ' then rethrown as ApplicationException. That exception carries only the
                        ' message and stack trace text; the caught exception is not attached as
                        ' InnerException.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            '    Include Field DiNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '    Include Field WhNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If WhNo IsNot Nothing Then
                                .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                            Else
                                .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '    Include Field No Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(2), 2)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            '    Include Field DistNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If DistNo IsNot Nothing Then
                                .DistNo = QSSHPNET.VBStrToHPStr(DistNo.PadRight(2), 2)
                            Else
                                .DistNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '    Include Field Name Type HPPIC Lng 30 Sgn None Offset 0 Occurs 1 Dims 0
                            If Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            '    Include Field NameAbbr Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '    Include Field AddSurcharge Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If AddSurcharge IsNot Nothing Then
                                .AddSurcharge = QSSHPNET.VBStrToHPStr(AddSurcharge.PadRight(2), 2)
                            Else
                                .AddSurcharge = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            '    Include Field SurchgPer Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .SurchgPer = QSSHPNET.VarToCOMP3(SurchgPer, 3, 4)
                            '    Include Field ScAcctclass Type HPPIC Lng 40 Sgn None Offset 0 Occurs 1 Dims 0
                            If ScAcctclass IsNot Nothing Then
                                ' Accounting classes are 40 characters in this layout against 50
                                ' in the QDBI layout. A value that uses the full QDBI width does
                                ' not fit this slot.
                                .ScAcctclass = QSSHPNET.VBStrToHPStr(ScAcctclass.PadRight(40), 40)
                            Else
                                .ScAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            '    Include Field RestockFee Type VARN Lng 4 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .RestockFee = QSSHPNET.VarToCOMP3(RestockFee, 3, 4)
                            '    Include Field RestockFeeInd Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            If RestockFeeInd IsNot Nothing Then
                                .RestockFeeInd = QSSHPNET.VBStrToHPStr(RestockFeeInd.PadRight(2), 2)
                            Else
                                .RestockFeeInd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If



                            '    Include Field RfAcctclass Type HPPIC Lng 40 Sgn None Offset 0 Occurs 1 Dims 0
                            If RfAcctclass IsNot Nothing Then
                                .RfAcctclass = QSSHPNET.VBStrToHPStr(RfAcctclass.PadRight(40), 40)
                            Else
                                .RfAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            '    Include Field DateAdded Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                            '    Include Field DateChged Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateChged = QSSHPNET.VBDateToCOMP(DateChged)

                            '    Include Field OprIdAdd Type HPPIC Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            If OprIdAdd IsNot Nothing Then
                                ' Operator ids are 4 characters in this layout and 8 in the QDBI
                                ' layout, so longer ids written to QDBI cannot be held here at
                                ' full length.
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '    Include Field OprIdChg Type HPPIC Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '    Include Field TimeStamp Type VARZ Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            ' All eighteen HPStruct fields are assigned above, so nothing from a
                            ' previously converted record in the shared buffer carries into this
                            ' one.
                            X = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return X
        End Function

        ''' <summary>
        ''' Parses str in the named layout into a new STOCK_CLASS. This instance is not modified,
        ''' and its field values play no part in the result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STOCK_CLASS
            Try
                ' Any field the chosen branch leaves unset keeps whatever this construction gives
                ' it. Rfu is such a field in the QDBI branch.
                Dim iSTOCK_CLASS As New STOCK_CLASS(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' QDBIStruct.FromString returns a record that replaces the shared one. The
                        ' assignments below read from that shared copy, so nothing may convert in
                        ' between.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With iSTOCK_CLASS
                            '    Include Field DiNo Type CHAR Lng 3 Sgn None Offset 0 Occurs 1 Dims 0
                            .DiNo = QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                            '    Include Field WhNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .WhNo = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.WhNo))
                            '    Include Field No Type HPPIC Lng 3 Sgn None Offset 0 Occurs 1 Dims 0
                            .No = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.No))
                            .DistNo = QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                            '    Include Field Name Type HPPIC Lng 30 Sgn None Offset 0 Occurs 1 Dims 0
                            .Name = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Name))
                            '    Include Field NameAbbr Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .NameAbbr = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.NameAbbr))
                            '    Include Field AddSurcharge Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .AddSurcharge = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddSurcharge))
                            '    Include Field SurchgPer Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .SurchgPer = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.SurchgPer), 4))
                            '    Include Field ScAcctclass Type HPPIC Lng 50 Sgn None Offset 0 Occurs 1 Dims 0
                            .ScAcctclass = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ScAcctclass))
                            '    Include Field RestockFee Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .RestockFee = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RestockFee), 4))
                            '    Include Field RestockFeeInd Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .RestockFeeInd = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RestockFeeInd))
                            '    Include Field RfAcctclass Type HPPIC Lng 50 Sgn None Offset 0 Occurs 1 Dims 0
                            .RfAcctclass = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RfAcctclass))
                            '    Include Field DateAdded Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateAdded = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateAdded))
                            '    Include Field DateChged Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateChged = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateChged))
                            '    Include Field OprIdAdd Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .OprIdAdd = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.OprIdAdd))
                            '    Include Field OprIdChg Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .OprIdChg = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.OprIdChg))
                            '    Include Field TimeStamp Type VARZ Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .TimeStamp = QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.TimeStamp), 0)
                        End With
                    Case Else
                        ' The parsed HPStruct replaces the shared scratch record, and the
                        ' assignments below read from it.
                        sHPInt = sHPInt.FromString(str)
                        With iSTOCK_CLASS
                            '    Include Field DiNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .DiNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiNo))
                            '    Include Field WhNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .WhNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.WhNo))
                            '    Include Field No Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .No = QSSHPNET.HPStrToVBStr(CStr(sHPInt.No))
                            '    Include Field DistNo Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .DistNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DistNo))
                            '    Include Field Name Type HPPIC Lng 30 Sgn None Offset 0 Occurs 1 Dims 0
                            .Name = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Name))
                            '    Include Field NameAbbr Type HPPIC Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .NameAbbr = QSSHPNET.HPStrToVBStr(CStr(sHPInt.NameAbbr))
                            '    Include Field AddSurcharge Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .AddSurcharge = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddSurcharge))
                            '    Include Field SurchgPer Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .SurchgPer = CDbl(QSSHPNET.COMP3ToVar(CStr(sHPInt.SurchgPer), 3, 4))
                            '    Include Field ScAcctclass Type HPPIC Lng 40 Sgn None Offset 0 Occurs 1 Dims 0
                            .ScAcctclass = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ScAcctclass))
                            '    Include Field RestockFee Type VARN Lng 3 Sgn 4 Offset 0 Occurs 1 Dims 0
                            .RestockFee = CDbl(QSSHPNET.COMP3ToVar(CStr(sHPInt.RestockFee), 3, 4))
                            '    Include Field RestockFeeInd Type HPPIC Lng 2 Sgn None Offset 0 Occurs 1 Dims 0
                            .RestockFeeInd = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RestockFeeInd))
                            '    Include Field RfAcctclass Type HPPIC Lng 40 Sgn None Offset 0 Occurs 1 Dims 0
                            .RfAcctclass = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RfAcctclass))
                            '    Include Field DateAdded Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateAdded = QSSHPNET.COMPToVBDate(CStr(sHPInt.DateAdded))
                            '    Include Field DateChged Type VARZ Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .DateChged = QSSHPNET.COMPToVBDate(CStr(sHPInt.DateChged))
                            '    Include Field OprIdAdd Type HPPIC Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .OprIdAdd = QSSHPNET.HPStrToVBStr(CStr(sHPInt.OprIdAdd))
                            '    Include Field OprIdChg Type HPPIC Lng 4 Sgn None Offset 0 Occurs 1 Dims 0
                            .OprIdChg = QSSHPNET.HPStrToVBStr(CStr(sHPInt.OprIdChg))
                            '    Include Field TimeStamp Type VARZ Lng 8 Sgn None Offset 0 Occurs 1 Dims 0
                            .TimeStamp = QSSHPNET.COMPToVar(CStr(sHPInt.TimeStamp), 0)
                            ' Only the HP branch fills Rfu. AsString writes it back at 40
                            ' characters, the last slot of the HP record.
                            .Rfu = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Rfu))
                        End With
                End Select
                Return iSTOCK_CLASS
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point. It writes this instance's own fields in the layout that
        ''' DataFormatString selects, as AsString does.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point. The result is a new STOCK_CLASS boxed as IMasterfileRetriever.
        ''' This instance's fields are not changed; only the shared scratch record is.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Declaration order and SizeConst define the HP record layout character for character.
            ''' The trailing numbers are running end offsets, reaching 198 after Rfu. Reordering or
            ''' resizing a field shifts every later field. The widths must stay equal to the
            ''' PadRight lengths used in AsString.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char '   2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char '   4
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char '   6
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DistNo() As Char '   8
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char '  38
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char '  46
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend AddSurcharge() As Char '  48
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SurchgPer() As Char '  52
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend ScAcctclass() As Char '  92
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RestockFee() As Char '  96
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RestockFeeInd() As Char '  98
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend RfAcctclass() As Char ' 138
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char ' 142
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char ' 146
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char ' 150
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg() As Char ' 154
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char ' 158
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu() As Char ' 198

            Friend Function AsString() As String

                Dim X As String

                Try
                    Dim nLength As Integer
                    Dim bArray() As Byte

                    ' Marshal.SizeOf gives the unmanaged layout size, not the managed size of the
                    ' structure. With the declared SizeConst values it spans all eighteen fields.
                    nLength = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim bArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

                    Dim pMem As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nLength)
                    ' StructureToPtr lays the fields out in unmanaged memory in declaration order.
                    ' Copying nLength bytes back yields the raw record. The unmanaged block is
                    ' released right after, so bArray is the only copy that survives.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pMem, True)
                        Runtime.InteropServices.Marshal.Copy(pMem, bArray, 0, nLength)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pMem)
                    End Try

                    X = ByteArrayToString(bArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return X

            End Function

            ''' <summary>
            ''' Me only supplies the type for PtrToStructure, and its field values are neither read
            ''' nor changed. The caller must keep the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim Y As HPStruct

                Try
                    Dim strLngth As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character plus a terminating
                    ' null. PtrToStructure then reads SizeOf(HPStruct) bytes from that copy
                    ' whatever the string's length, so a shorter str is first padded with
                    ' spaces to a full-length record.
                    Dim pMem As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strLngth)))
                    ' PtrToStructure builds a fresh HPStruct and allocates each Char array at its
                    ' SizeConst length from the unmanaged bytes.
                    Y = CType(Runtime.InteropServices.Marshal.PtrToStructure(pMem, Me.GetType), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(pMem)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return Y


            End Function

        End Structure
    End Structure
End Class
