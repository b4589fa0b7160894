' Converts a fixed-width text record in one of two layouts into a D_AP_DETAIL structure, and
' exposes that conversion through IMasterfileRetriever. FromString chooses the layout from
' DataFormatString. For "QDBI" it parses the text into QDBIStruct through the sQDBIInt field; for
' anything else it uses HPStruct through sHPInt. It then runs each raw char-array field through a
' converter suited to that field: text, year, signed number, binary number or date. Both private
' structures move data between a string and their fields by marshaling through unmanaged memory,
' so the order of the fields and their MarshalAs SizeConst widths define the record layout.
' Failures inside the Try blocks show a message box and then surface as ApplicationException.
#Region "Imports"

Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class GLDSYS
#Region "D_AP_DETAIL public structure"
    Partial Public Structure D_AP_DETAIL
        Implements IMasterfileRetriever

#Region "Structure for fields from D_AP_DETAIL"


#End Region

#Region "D_AP_DETAIL class methods"

        '***************************************************************************
        'routine:   FromString
        '
        'type:      Public function
        '
        'purpose:   This function creates a D_AP_DETAIL from the string parameter
        '           passed in.
        '
        'inputs:    str - the string containing the data values to be used when
        '           creating the new structure.  The source of the data in the string is
        '           given in the DataFormatString parameter.
        '
        '           DataFormatString specifies the source of the data to be used
        '           when creating the structure from the string.
        '           If this string is set to "QDBI", the retrieved record is assumed
        '           to come from a QDBI.  Otherwise, the string is assumed to be
        '           retrieved from a HostPublisher environment.
        '
        'returns:   this structure
        '****************************************************************************
        Public Function FromString(ByVal str As String, _
                ByVal DataFormatString As String) As D_AP_DETAIL

            Try

                ' Starts from a structure built with a Nothing constructor argument. Any field
                ' that a branch below does not assign keeps whatever that constructor leaves,
                ' which is what happens to ApdtRfu in the QDBI branch.
                Dim tStructure As New D_AP_DETAIL(Nothing)

                ' Trim and UCase make the match ignore case and padding, so " qdbi " selects the
                ' QDBI layout. Every other value, including Nothing, falls through to the HP
                ' branch.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' Parses str into the QDBI layout and stores the result in sQDBIInt,
                        ' replacing its previous contents. The field therefore still holds the
                        ' last parsed record after this call returns, and a parse failure lands in
                        ' the Catch below.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The QDBI district field is 3 chars wide against 2 in HPStruct.
                        ' DeflateString is called with 2, "0" and True to turn it into the value
                        ' stored here.
                        tStructure.ApdtRefDist = _
                            DeflateString(New String(sQDBIInt.ApdtRefDist), 2, "0", True)
                        ' The 4-char QDBI year goes through QDBIYearToVBStr with "XX" as its
                        ' second argument, while the HP branch passes its 2-char year through
                        ' HPStrToVBStr unchanged.
                        tStructure.ApdtRefYear = _
                            QDBIYearToVBStr(New String(sQDBIInt.ApdtRefYear), "XX")
                        tStructure.ApdtRefType = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtRefType))
                        tStructure.ApdtNo = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtNo))
                        ' QDBIStruct as declared here has no fields of its own for ApdtDist,
                        ' ApdtYear, ApdtType, ApdtDiNo, ApdtYrNo or ApdtViDi. This branch
                        ' therefore fills all six from ApdtRefDist, ApdtRefYear and ApdtRefType,
                        ' with the same converters as the ref fields above, so a change to those
                        ' ref conversions also changes these six values.
                        tStructure.ApdtDist = _
                            DeflateString(New String(sQDBIInt.ApdtRefDist), 2, "0", True)
                        tStructure.ApdtYear = _
                            QDBIYearToVBStr(New String(sQDBIInt.ApdtRefYear), "XX")
                        tStructure.ApdtType = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtRefType))
                        tStructure.ApdtDiNo = _
                            DeflateString(New String(sQDBIInt.ApdtRefDist), 2, "0", True)
                        tStructure.ApdtYrNo = _
                            QDBIYearToVBStr(New String(sQDBIInt.ApdtRefYear), "XX")
                        tStructure.ApdtViDi = _
                            DeflateString(New String(sQDBIInt.ApdtRefDist), 2, "0", True)
                        tStructure.ApdtViVe = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtViVe))
                        tStructure.ApdtViInv = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtViInv))
                        ' The QDBI sequence number is a 4-char field read by HPUnsignedNumToVar
                        ' with 0. The HP branch reads a 2-byte field with COMPToVar instead, so
                        ' the two layouts store this value differently.
                        tStructure.ApdtSeqNo = _
                            HPUnsignedNumToVar(New String(sQDBIInt.ApdtSeqNo), 0)
                        ' QDBI dates are 8 chars wide and go through HPUnsignedNumToVBDate; the HP
                        ' layout keeps dates in 4 bytes read by COMPToVBDate. ApdtAuditDate below
                        ' follows the same pattern.
                        tStructure.ApdtDatePaid = _
                            HPUnsignedNumToVBDate(New String(sQDBIInt.ApdtDatePaid))
                        tStructure.ApdtWrNo = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtWrNo))
                        tStructure.ApdtAcctclass = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtAcctclass))
                        ' The 16-char QDBI amount is read by QDBISignedNumToVar with 2 as its
                        ' second argument. The HP branch reads an 8-byte field with COMP3ToVar(…,
                        ' 13, 2) instead; ApdtUAmount follows the same split.
                        tStructure.ApdtAmount = _
                            QDBISignedNumToVar(New String(sQDBIInt.ApdtAmount), 2)
                        tStructure.ApdtAddtlDesc = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtAddtlDesc))
                        tStructure.ApdtCustomerAcct = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtCustomerAcct))
                        tStructure.Apdt1099 = _
                            HPStrToVBStr(New String(sQDBIInt.Apdt1099))
                        tStructure.ApdtUFlag = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtUFlag))
                        tStructure.ApdtDiscountFlag = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtDiscountFlag))
                        tStructure.ApdtOverrideTrans = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtOverrideTrans))
                        tStructure.ApdtRfuFlags = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtRfuFlags))
                        ' The rate is a 7-char field here, passed with 4, whereas the HP branch
                        ' reads a 4-byte field through COMPToVar with 3. The two layouts therefore
                        ' reach this value through different calls with different second
                        ' arguments.
                        tStructure.ApdtUTrate = _
                            QDBISignedNumToVar(New String(sQDBIInt.ApdtUTrate), 4)
                        tStructure.ApdtUAmount = _
                            QDBISignedNumToVar(New String(sQDBIInt.ApdtUAmount), 2)
                        tStructure.ApdtUOb4 = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtUOb4))
                        tStructure.ApdtUOb2 = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtUOb2))
                        ' The discount percent is 5 chars here, read by QDBISignedNumToVar with 2;
                        ' in the HP layout it is 2 bytes read by COMPToVar, also with 2.
                        tStructure.ApdtDiscountPct = _
                            QDBISignedNumToVar(New String(sQDBIInt.ApdtDiscountPct), 2)
                        tStructure.ApdtAuditDate = _
                            HPUnsignedNumToVBDate(New String(sQDBIInt.ApdtAuditDate))
                        tStructure.ApdtAuditId = _
                            HPStrToVBStr(New String(sQDBIInt.ApdtAuditId))
                        ' This is the last assignment of the QDBI case. QDBIStruct declares no
                        ' ApdtRfu field, so tStructure.ApdtRfu is not set on this path.
                        tStructure.ApdtAuditTime = _
                            HPUnsignedNumToVar(New String(sQDBIInt.ApdtAuditTime), 0)

                    Case Else


                        ' Parses str into the HP layout and stores the result in sHPInt, replacing
                        ' what was there before. Whatever the caller passed, the record is first
                        ' padded or cut to HPStruct's marshaled size by HPStruct.FromString.
                        sHPInt = sHPInt.FromString(str)

                        ' In the HP layout every D_AP_DETAIL field has its own slot, so each value
                        ' is taken from the HPStruct field of the same name. Text fields pass
                        ' through HPStrToVBStr without the district and year reshaping the QDBI
                        ' branch applies.
                        tStructure.ApdtRefDist = _
                            HPStrToVBStr(New String(sHPInt.ApdtRefDist))
                        tStructure.ApdtRefYear = _
                            HPStrToVBStr(New String(sHPInt.ApdtRefYear))
                        tStructure.ApdtRefType = _
                            HPStrToVBStr(New String(sHPInt.ApdtRefType))
                        tStructure.ApdtNo = _
                            HPStrToVBStr(New String(sHPInt.ApdtNo))
                        tStructure.ApdtDist = _
                            HPStrToVBStr(New String(sHPInt.ApdtDist))
                        tStructure.ApdtYear = _
                            HPStrToVBStr(New String(sHPInt.ApdtYear))
                        tStructure.ApdtType = _
                            HPStrToVBStr(New String(sHPInt.ApdtType))
                        tStructure.ApdtDiNo = _
                            HPStrToVBStr(New String(sHPInt.ApdtDiNo))
                        tStructure.ApdtYrNo = _
                            HPStrToVBStr(New String(sHPInt.ApdtYrNo))
                        tStructure.ApdtViDi = _
                            HPStrToVBStr(New String(sHPInt.ApdtViDi))
                        tStructure.ApdtViVe = _
                            HPStrToVBStr(New String(sHPInt.ApdtViVe))
                        tStructure.ApdtViInv = _
                            HPStrToVBStr(New String(sHPInt.ApdtViInv))
                        ' The binary numeric fields (ApdtSeqNo, ApdtUTrate, ApdtDiscountPct and
                        ' ApdtAuditTime) all go through COMPToVar with the second argument shown
                        ' at each call: 0, 3, 2 and 0.
                        tStructure.ApdtSeqNo = _
                            COMPToVar(New String(sHPInt.ApdtSeqNo), 0)
                        tStructure.ApdtDatePaid = _
                            COMPToVBDate(New String(sHPInt.ApdtDatePaid))
                        tStructure.ApdtWrNo = _
                            HPStrToVBStr(New String(sHPInt.ApdtWrNo))
                        tStructure.ApdtAcctclass = _
                            HPStrToVBStr(New String(sHPInt.ApdtAcctclass))
                        ' The 8-byte money fields, ApdtAmount here and ApdtUAmount below, go
                        ' through COMP3ToVar with 13 and 2.
                        tStructure.ApdtAmount = _
                            COMP3ToVar(New String(sHPInt.ApdtAmount), 13, 2)
                        tStructure.ApdtAddtlDesc = _
                            HPStrToVBStr(New String(sHPInt.ApdtAddtlDesc))
                        tStructure.ApdtCustomerAcct = _
                            HPStrToVBStr(New String(sHPInt.ApdtCustomerAcct))
                        tStructure.Apdt1099 = _
                            HPStrToVBStr(New String(sHPInt.Apdt1099))
                        tStructure.ApdtUFlag = _
                            HPStrToVBStr(New String(sHPInt.ApdtUFlag))
                        tStructure.ApdtDiscountFlag = _
                            HPStrToVBStr(New String(sHPInt.ApdtDiscountFlag))
                        tStructure.ApdtOverrideTrans = _
                            HPStrToVBStr(New String(sHPInt.ApdtOverrideTrans))
                        tStructure.ApdtRfuFlags = _
                            HPStrToVBStr(New String(sHPInt.ApdtRfuFlags))
                        tStructure.ApdtUTrate = _
                            COMPToVar(New String(sHPInt.ApdtUTrate), 3)
                        tStructure.ApdtUAmount = _
                            COMP3ToVar(New String(sHPInt.ApdtUAmount), 13, 2)
                        tStructure.ApdtUOb4 = _
                            HPStrToVBStr(New String(sHPInt.ApdtUOb4))
                        tStructure.ApdtUOb2 = _
                            HPStrToVBStr(New String(sHPInt.ApdtUOb2))
                        tStructure.ApdtDiscountPct = _
                            COMPToVar(New String(sHPInt.ApdtDiscountPct), 2)
                        tStructure.ApdtAuditDate = _
                            COMPToVBDate(New String(sHPInt.ApdtAuditDate))
                        tStructure.ApdtAuditId = _
                            HPStrToVBStr(New String(sHPInt.ApdtAuditId))
                        tStructure.ApdtAuditTime = _
                            COMPToVar(New String(sHPInt.ApdtAuditTime), 0)
                        ' ApdtRfu is filled only on this path, from the 50-char final field of
                        ' HPStruct.
                        tStructure.ApdtRfu = _
                            HPStrToVBStr(New String(sHPInt.ApdtRfu))


                End Select

                ' The parsed values exist only in the returned copy. None of the assignments above
                ' write to the D_AP_DETAIL instance on which FromString was called, so the caller
                ' must use the return value.
                Return tStructure

            Catch ex As Exception

                ' MsgBox is modal, so the call does not continue to the rethrow until the user
                ' dismisses the box.
                MsgBox("Error in Public FromString.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                ' Callers always receive ApplicationException, whatever the original failure was.
                ' The original type survives only inside the message text, and the stack trace
                ' survives only as text, because no inner exception is attached.
                Throw (New ApplicationException("Error in Public FromString.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))

            End Try

        End Function
        '*****************************************************************
        'routine:   ObjectToString
        '
        'purpose:   This routine takes the structure, sets its values
        '           into a string and returns the string.
        'inputs:    DataFormatString - string specifying the data source of the
        '           structure data when assembling the string
        'returns:   the string.
        '
        '*****************************************************************
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, _
                ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString

            ' Produces the string from this instance through AsString(DataFormatString). The obj
            ' argument is never read, so the result describes the structure the method is invoked
            ' on, not the one passed in.
            ObjectToString = AsString(DataFormatString)
        End Function
        '*****************************************************************
        'routine:   StringToObject
        '
        'purpose:   This routine takes the string and parses it
        '           into the individual values, which are then placed in
        '           the structure.
        '
        'inputs:    str - string data to be put into the structure.
        '           DataFormatString - string specifying the data source
        '           of the values being passed in.
        '
        'returns:   the structure
        '
        '*****************************************************************
        Public Function StringToObject(ByVal str As String, _
                ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject

            ' FromString returns a D_AP_DETAIL value, and CType to the interface boxes it. The
            ' caller therefore receives a boxed copy that is independent of any other copy of the
            ' structure.
            StringToObject = CType(FromString(str, DataFormatString), _
                IMasterfileRetriever)
            Return StringToObject

        End Function

#End Region

#Region "Structure for Host Publisher Varying File Access"
        ''' <summary>
        ''' Fixed-width HP record layout. Each field is a char array whose SizeConst width fixes
        ''' where every later field starts. With one byte per char under ANSI marshaling, the widths
        ''' declared here sum to 284 bytes; for example, ApdtNo begins at byte 6 (2+2+2). Inserting,
        ''' removing or resizing any field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtRefType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtViDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtViVe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtViInv() As Char
            ''' <summary>
            ''' A 2-char slot, which FromString reads as a binary number through COMPToVar rather
            ''' than as text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtSeqNo() As Char
            ''' <summary>
            ''' A 4-char slot decoded as a date by COMPToVBDate. ApdtAuditDate uses the same width
            ''' and the same converter.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtWrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend ApdtAcctclass() As Char
            ''' <summary>
            ''' An 8-char slot decoded by COMP3ToVar; ApdtUAmount uses the same width and converter.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtAddtlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtCustomerAcct() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Apdt1099() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtUFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtDiscountFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtOverrideTrans() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtRfuFlags() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtUTrate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtUAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtUOb4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtUOb2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtDiscountPct() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtAuditTime() As Char
            ''' <summary>
            ''' The final 50-char field occupies bytes 234 to 283 of the 284-byte record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend ApdtRfu() As Char


#Region "Structure methods"

            '***************************************************************************
            'routine:   AsString
            '
            'type:      friend function
            '
            'purpose:   This function returns the structure as a string
            '
            'inputs:    None
            '
            'returns:   the structure cast as a string.
            '****************************************************************************
            Friend Function AsString() As String

                Try

                    ' Marshal.SizeOf measures the unmanaged layout, meaning the sum of the
                    ' SizeConst widths, not the managed size of the arrays.
                    Dim iStrSize As Integer = _
                        System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' The upper bound is size minus 1, which gives an array of exactly iStrSize
                    ' bytes, one for each byte of the record.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - _
                                  1) As Byte


                    ' The buffer is unmanaged memory. The Finally below releases it even if the
                    ' marshaling or the copy throws.
                    Dim ptrBuf As IntPtr = _
                        System.Runtime.InteropServices.Marshal.AllocHGlobal(iStrSize)

                    Try
                        ' Writes each char array as ANSI bytes at its layout offset, so the buffer
                        ' holds the record in declared field order.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuf, _
                                                                              True)

                        ' Copies the whole record back into managed memory so that it can be
                        ' turned into a string once the buffer has been freed.
                        System.Runtime.InteropServices.Marshal.Copy(ptrBuf, byteArray, _
                                                                    0, iStrSize)

                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                    End Try

                    ' Each byte becomes one char, so an HPStruct serializes to a 284-char string
                    ' that matches the layout FromString expects.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                    ' Uses the same rewrap as the public FromString: a message box first, then
                    ' ApplicationException with the original message and stack trace as text.
                    Throw (New ApplicationException("Error in Internal AsString.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function
            '***************************************************************************
            'routine:   FromString
            '
            'type:      friend function
            '
            'purpose:   This function creates the structure from the string
            '           passed in.
            '
            'inputs:    str - the string which will be used to create the structure.
            '
            'returns:   this structure
            '****************************************************************************
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    ' The record size drives the padding below, so the parse always sees a buffer
                    ' at least as long as the structure.
                    Dim iStrSize As Integer = _
                        System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight fills short input with spaces up to the record size. For example, a
                    ' 186-char string leaves ApdtRfuFlags and every later field as blanks. Longer
                    ' input is passed whole, but only the first iStrSize bytes are read. If str is
                    ' Nothing, PadRight throws, and the Catch below reports the error.
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal. _
                        StringToHGlobalAnsi(str.PadRight(iStrSize))
                    ' PtrToStructure builds a new HPStruct from the buffer and leaves Me
                    ' untouched, which is why the caller assigns the result back to sHPInt.
                    Dim tStructure As HPStruct = _
                       CType(System.Runtime.InteropServices.Marshal.PtrToStructure( _
                            ptrBuf, Me.GetType()), HPStruct)
                    ' Frees the ANSI copy of str once the structure has been read from it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                    Return (tStructure)

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                    Throw (New ApplicationException("Error in Internal FromString.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function
            '***************************************************************************
            'routine:   ByteArrayToString
            '
            'type:      private function
            '
            'purpose:   This function builds a string from a byte array.
            '
            'inputs:    byteArray - the bytes which will be used to build the string.
            '
            'returns:   the string.
            '****************************************************************************
            Private Shared Function ByteArrayToString( _
                ByVal byteArray() As Byte) As String

                Try

                    ' The size comes from sHPInt, so the fallback string below always has the HP
                    ' record length of 284 chars.
                    Dim iStrSize As Integer = _
                        System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of iStrSize spaces instead of an
                        ' exception.
                        Return New String(Space(1), iStrSize)
                    Else
                        Dim sbTemp As New Text.StringBuilder()
                        For Each b As Byte In byteArray
                            ' Chr maps each byte to one char, so the string length always equals
                            ' the byte count. Byte values above 127 go through the current code
                            ' page.
                            sbTemp.Append(Chr(b))
                        Next
                        Return (sbTemp.ToString())
                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                    Throw (New ApplicationException("Error in ByteArrayToString.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function
            '***************************************************************************
            'routine:   StringToByteArray
            '
            'type:      private function
            '
            'purpose:   This function builds a byte array from a string.
            '
            'inputs:    str - the string which will be used to create the array.
            '
            'returns:   this array.
            '****************************************************************************

            Private Shared Function StringToByteArray( _
                ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding writes UTF-16 little-endian without a byte-order mark, two
                    ' bytes per char. "AB" gives 4 bytes, and a 284-char record would give 568,
                    ' unlike the one-byte-per-char ANSI path used by AsString and FromString.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                    Throw (New ApplicationException("Error in StringToByteArray.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

#End Region

        End Structure

#End Region
#Region "Structure for QDBI File Access"
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout is wider for most numeric, date and code fields: the district is 3
            ''' chars, the year 4, the amounts 16 and the dates 8. As declared here, it has no slots
            ''' for ApdtDist, ApdtYear, ApdtType, ApdtDiNo, ApdtYrNo, ApdtViDi or ApdtRfu, which is
            ''' why the public FromString fills those from the ref fields or leaves them unset.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend ApdtRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ApdtRefType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtViVe() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtViInv() As Char
            ''' <summary>
            ''' This 4-char text slot holds the sequence number that the HP layout keeps in 2 binary
            ''' bytes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ApdtSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtWrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend ApdtAcctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend ApdtAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtAddtlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend ApdtCustomerAcct() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Apdt1099() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtUFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtDiscountFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ApdtOverrideTrans() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ApdtRfuFlags() As Char
            ''' <summary>
            ''' This 7-char text slot holds the rate that the HP layout keeps in 4 binary bytes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend ApdtUTrate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend ApdtUAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtUOb4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtUOb2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend ApdtDiscountPct() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApdtAuditTime() As Char


#Region "Structure methods"

            '***************************************************************************
            'routine:   AsString
            '
            'type:      friend function
            '
            'purpose:   This function returns the structure as a string.
            '
            'inputs:    None
            '
            'returns:   the structure cast as a string.
            '****************************************************************************
            Friend Function AsString() As String

                Try

                    ' The size is the marshaled QDBI width, meaning the sum of the SizeConst
                    ' values of this structure's fields.
                    Dim iStrSize As Integer = _
                        System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - _
                                  1) As Byte

                    ' An unmanaged buffer of the record size, released in the Finally block below
                    ' even on failure.
                    Dim ptrBuf As IntPtr = _
                        System.Runtime.InteropServices.Marshal.AllocHGlobal(iStrSize)

                    Try
                        ' Lays the QDBI fields out as ANSI bytes in declared order, so every field
                        ' starts at the sum of the widths declared before it.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuf, _
                                                               True)

                        ' Pulls the marshaled record back into the managed array before the
                        ' unmanaged buffer is freed.
                        system.runtime.InteropServices.Marshal.Copy(ptrBuf, byteArray, _
                                                                    0, iStrSize)

                    Finally
                        system.runtime.InteropServices.Marshal.FreeHGlobal(ptrBuf)
                    End Try

                    ' Converts the bytes one char per byte through ByteArrayToString, giving a
                    ' string as long as the QDBI record.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and " & _
                      "structure>D_AP_DETAIL.  message>" & ex.Message.ToString() & _
                      "<stacktrace>" & ex.StackTrace.ToString())

                    ' Follows the same pattern as the other routines: a modal message box, then
                    ' ApplicationException carrying the message and stack trace as text.
                    Throw (New ApplicationException("Error in Internal AsString.  " & _
                                    "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                                    "message>" & ex.Message.ToString() & _
                                    "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

#End Region

        End Structure

#End Region

    End Structure
#End Region


    'end of GLDSYS class


End Class
