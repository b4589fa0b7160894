Imports LorroZo.TELTANORNetBase
Imports System.IO
Imports System.Globalization.CultureInfo
Imports System.Math
Imports System.Resources
Imports LorroZo.StringExt
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS

    Partial Public Structure PAY_ACCOUNTS
        Implements TELTANORNetBase.IMasterfileRetriever

        '**********************************************************************************
        '  Instructions for interface
        '
        '                **********************************************
        '                 AsString is used for record serialization
        '                **********************************************
        '
        '          AsString
        '                is accessed by Sub Retrieve,ReWrite,and Write in
        '                the teltanorInterface class file. It is used to convert
        '                data from the record format (HP string) to the
        '                the variant format needed for storage on SQL Server.
        '
        '                See the above information for qualifiers and biases
        '
        '                The variables not listed below must be listed in the
        '                property list for the interface class. Place the error
        '                handler in the property get functions.
        '
        '                     * Number-----> Property Pic-Valid-Number 
        '                     * Date-------> Property Pic-Valid-Date
        '                     * String-----> Property Pic-Valid-String(Length)
        '
        '                **********************************************
        '                 FromString is used for record deserialization
        '                **********************************************
        '          FromString
        '                is accessed by Function VarArrayToVar in the
        '                teltanorInterface class file. It is used to convert
        '                data from the variant format (SQL server native)
        '            to the record format (HP string).
        '
        '                See the above information for qualifiers and biases
        '
        '
        '**********************************************************************************


        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' This Function is used to convert data as stored in the variant format to the HP 
            '   string format.
            ' if unable to convert a data item the violating field will be returned.
            'Instructions
            '     1:  Use QSSHPNET.VBStrToHPStr( Utf.WarrantNumber.PadRight(9), 8) to convert 
            '         Strings.  
            '     2:  Use QSSHPNET.InflateString( Utf.DistrictNumber.PadRight(3), 3, "0", False)  for
            '         leading zero integer.
            '     3:  Use varToHPNum( Utf.DatePaid, 8 , 0 ) for all numbers as required
            '     4:  Use varToCOMP3( Utf.PaymentAmount, 8 , 2 ) for all numbers as required
            '     5: Use VBDateToHPUnsignedNum(Utf.DateCreated) for all packed dates
            '     6: Use VBDateToCOMP(Utf.DateCompleted) to store unpacked HP comp formated date
            '*****************************************************************************

            Dim h1 As String ' String (just declared to trim)
            ' Only the exact text QDBI, after trimming and uppercasing, picks the database layout.
            ' Any other value falls to the HP layout, including Nothing or blank, because VB
            ' string comparison treats Nothing as empty.
            h1 = Trim(UCase(DataFormatString)) ' Remove extra information from structure name

            If h1 = "QDBI" Then ' Use dbi formated data
                Try
                    ' NOTE.  Use HPIStruct to pack the structure as stored in SqlServer.  The Hpi structure
                    '           contains HP Real formated date information.
                    With sQDBIInt
                        ' With on a Shared field works on the field itself, not a copy, so these
                        ' assignments are still there for the Return below. Copying the buffer to
                        ' a local first would lose them.
                        If Not IsNothing(WrNo) Then
                            ' PadRight only pads and never truncates. A Nothing field becomes
                            ' spaces instead of failing on PadRight. Each width in this branch
                            ' mirrors the matching field size of the QDBI layout.
                            .WrNo = VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not IsNothing(Acctclass) Then
                            ' Account class keeps 50 positions here but only 40 in the HP branch,
                            ' so text past position 40 survives only in the QDBI layout.
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' This is 13 digits with 2 decimal places, so the largest magnitude is
                        ' 99,999,999,999.99. Thirteen digits fit within the roughly 15 significant
                        ' digits of Double, so cents are kept on the round trip.
                        .Amount = VarToQDBISignedNum(Amount, 13, 2)
                        If Not IsNothing(LiabFlag) Then
                            .LiabFlag = VBStrToHPStr(LiabFlag.PadRight(2), 2)
                        Else
                            .LiabFlag = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(DiNo) Then
                            ' District number is zero-inflated to 3 positions here but stored as 2
                            ' plain characters in the HP branch. FromString deflates it back to 2.
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        ' Date fields are value types and never Nothing. An unset date arrives
                        ' here as the Date default, 1/1/0001, and is passed on unchanged.
                        .DatePaid = VBDateToHPUnsignedNum(DatePaid)
                        If Not IsNothing(PostingCtl) Then
                            .PostingCtl = VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not IsNothing(Active) Then
                            .Active = VBStrToHPStr(Active.PadRight(1), 1)
                        Else
                            .Active = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IsNothing(Filler) Then
                            .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = VBStrToHPStr(Space(1), 1)
                        End If
                        .ActualDatePaid = VBDateToHPUnsignedNum(ActualDatePaid)
                        If Not IsNothing(YrNo) Then
                            ' Year is written with a four-position mask here. FromString reads it
                            ' back with a two-position mask, and the HP branch keeps only two
                            ' characters.
                            .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not IsNothing(PositNo) Then
                            .PositNo = VBStrToHPStr(PositNo.PadRight(6), 6)
                        Else
                            .PositNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not IsNothing(PositPppSeq) Then
                            .PositPppSeq = VBStrToHPStr(PositPppSeq.PadRight(2), 2)
                        Else
                            .PositPppSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(PositPpaSeq) Then
                            .PositPpaSeq = VBStrToHPStr(PositPpaSeq.PadRight(2), 2)
                        Else
                            .PositPpaSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        .DateUsed = VBDateToHPUnsignedNum(DateUsed)
                        If Not IsNothing(AuditId) Then
                            ' Audit id keeps 8 positions here and only 4 in the HP branch.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)

                        End If
                        ' This is 8 digits with no decimals. The largest such value, 99,999,999,
                        ' fits the Integer AuditTime, whose maximum is 2,147,483,647.
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' The message box is modal, so the exception is not thrown until the user
                    ' dismisses it. The new exception carries the original message and stack text,
                    ' but not the original exception object.
                    MsgBox("Error in public AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else ' Use dba formated data
                Try
                    With sHPInt
                        If Not IsNothing(WrNo) Then
                            .WrNo = VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not IsNothing(Acctclass) Then
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        ' The amount is written in packed decimal form with the same 13 digits and
                        ' 2 decimals as the QDBI branch, into the 8-position Amount field.
                        .Amount = varToCOMP3(Amount, 13, 2)
                        If Not IsNothing(LiabFlag) Then
                            .LiabFlag = VBStrToHPStr(LiabFlag.PadRight(2), 2)
                        Else
                            .LiabFlag = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(DiNo) Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' In this layout dates use the COMP form in 4 positions each, not the
                        ' unsigned numeric form of the QDBI branch.
                        .DatePaid = VBDateToCOMP(DatePaid)
                        If Not IsNothing(PostingCtl) Then
                            .PostingCtl = VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not IsNothing(Active) Then
                            .Active = VBStrToHPStr(Active.PadRight(1), 1)
                        Else
                            .Active = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not IsNothing(Filler) Then
                            .Filler = VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = VBStrToHPStr(Space(1), 1)
                        End If
                        .ActualDatePaid = VBDateToCOMP(ActualDatePaid)
                        If Not IsNothing(YrNo) Then
                            .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(PositNo) Then
                            .PositNo = VBStrToHPStr(PositNo.PadRight(6), 6)
                        Else
                            .PositNo = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not IsNothing(PositPppSeq) Then
                            .PositPppSeq = VBStrToHPStr(PositPppSeq.PadRight(2), 2)
                        Else
                            .PositPppSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(PositPpaSeq) Then
                            .PositPpaSeq = VBStrToHPStr(PositPpaSeq.PadRight(2), 2)
                        Else
                            .PositPpaSeq = VBStrToHPStr(Space(2), 2)
                        End If
                        .DateUsed = VBDateToCOMP(DateUsed)
                        If Not IsNothing(AuditId) Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)

                        End If
                        ' Written into the 4-position AuditTime field of HPStruct.
                        .AuditTime = varToCOMP(AuditTime, 8, 0)
                    End With
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If ' if DBI

        End Function ' AsString
        ''' <summary>
        ''' Builds and returns a new PAY_ACCOUNTS, and the instance it is called on is left
        ''' unchanged. The shared buffer for the chosen layout is replaced, though. DataFormatString
        ''' follows the same selection rule as AsString, so it must name the layout the string was
        ''' written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PAY_ACCOUNTS
            ' This function is used to recreate the structure as stored on an SQLserver from a 
            '   hp structure returned from the GfidmNET.dll

            ' This Function is used to convert data as stored in the HP string to the variant 
            '    array as stored on an SQL server
            ' if unable to convert a data item the violating field will be returned.
            'Instructions
            '     1:  Use QSSHPNET.VBStrToHPStr( Utf.WarrantNumber.PadRight(9), 8) to convert 
            '         Strings.  

            '     2:  Use QSSHPNET.InflateString( Utf.DistrictNumber.PadRight(3), 3, "0", False)  for
            '         leading zero integer.
            '     3:  Use varToHPNum( Utf.DatePaid, 8 , 0 ) for all numbers as required
            '     4:  Use varToCOMP3( Utf.PaymentAmount, 8 , 2 ) for all numbers as required
            '     5: Use VBDateToHPUnsignedNum(Utf.DateCreated) for all packed dates
            '     6: Use VBDateToCOMP(Utf.DateCompleted) to store unpacked HP comp formated date
            '*****************************************************************************
            Try
                Dim Utf As PAY_ACCOUNTS = New PAY_ACCOUNTS ' utf is full structure of data
                Dim h1 As String = Trim(UCase(DataFormatString))
                If h1 = "QDBI" Then
                    ' The call made on sQDBIInt only supplies the type and size. Its returned copy
                    ' then replaces the shared buffer.
                    sQDBIInt = sQDBIInt.FromString(str) ' sQDBIInt is partial structure of data
                    Utf.WrNo = HPStrToVBStr(New String(sQDBIInt.WrNo))
                    Utf.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                    Utf.Amount = Convert.ToDouble( _
                        QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                    Utf.LiabFlag = HPStrToVBStr(New String(sQDBIInt.LiabFlag))
                    ' Only 2 positions are returned from the 3-position district field written by
                    ' AsString.
                    Utf.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    Utf.DatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                    Utf.PostingCtl = HPStrToVBStr(New String(sQDBIInt.PostingCtl))
                    Utf.Active = HPStrToVBStr(New String(sQDBIInt.Active))
                    Utf.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                    Utf.ActualDatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.ActualDatePaid))
                    ' The mask here is two positions, while AsString writes with a four-position
                    ' mask.
                    Utf.YrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    Utf.PositNo = HPStrToVBStr(New String(sQDBIInt.PositNo))
                    Utf.PositPppSeq = HPStrToVBStr(New String(sQDBIInt.PositPppSeq))
                    Utf.PositPpaSeq = HPStrToVBStr(New String(sQDBIInt.PositPpaSeq))
                    Utf.DateUsed = HPUnsignedNumToVBDate(New String(sQDBIInt.DateUsed))
                    Utf.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' A value outside the Integer range raises an overflow here. The Catch below
                    ' reports it and rethrows.
                    Utf.AuditTime = CType( _
                            HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)
                Else
                    sHPInt = sHPInt.FromString(str) ' sHPInt is partial structure of data
                    Utf.WrNo = HPStrToVBStr(New String(sHPInt.WrNo))
                    Utf.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                    ' The digit count and scale must match the 13 and 2 used by varToCOMP3 in
                    ' AsString, or the amount is misread.
                    Utf.Amount = CDbl(COMP3ToVar(New String(sHPInt.Amount), 13, 2))
                    Utf.LiabFlag = HPStrToVBStr(New String(sHPInt.LiabFlag))
                    Utf.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    Utf.DatePaid = COMPToVBDate(New String(sHPInt.DatePaid))
                    Utf.PostingCtl = HPStrToVBStr(New String(sHPInt.PostingCtl))
                    Utf.Active = HPStrToVBStr(New String(sHPInt.Active))
                    Utf.Filler = HPStrToVBStr(New String(sHPInt.Filler))
                    Utf.ActualDatePaid = COMPToVBDate(New String(sHPInt.ActualDatePaid))
                    Utf.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                    Utf.PositNo = HPStrToVBStr(New String(sHPInt.PositNo))
                    Utf.PositPppSeq = HPStrToVBStr(New String(sHPInt.PositPppSeq))
                    Utf.PositPpaSeq = HPStrToVBStr(New String(sHPInt.PositPpaSeq))
                    Utf.DateUsed = COMPToVBDate(New String(sHPInt.DateUsed))
                    Utf.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    Utf.AuditTime = CType( _
                            COMPToVar(New String(sHPInt.AuditTime), 0), Integer)
                End If
                Return Utf
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS" & _
                       " and structure>PAY_ACCOUNTS." & _
                       "  message>" & ex.Message.ToString & _
                       "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS" & _
                       " and structure>PAY_ACCOUNTS." & _
                       "  message>" & ex.Message.ToString & _
                       "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function
        ''' <summary>
        ''' Interface entry point. It serializes this instance through AsString with the same layout
        ''' selection rule.
        ''' </summary>
        Public Function ObjectToString( _
                    ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, _
                    ByVal DataFormatString As String) _
                    As String _
                    Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Interface entry point. It returns the new record built by FromString, boxed as the
        ''' interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) _
                    As IMasterfileRetriever _
                    Implements TELTANORNetBase.IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)
        End Function

        ' ********************************************************
        ' ************* PACKED STRUCTS BELOW *********************
        ' ********************************************************


        ' The structure HP and sqlServer use to write record
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Field order and SizeConst values define the HP record layout. The widths total 100
            ''' positions (8+40+8+2+2+4+6+1+1+4+2+6+2+2+4+4+4). Reordering or resizing any field
            ''' shifts every field after it. An array shorter than its SizeConst makes
            ''' StructureToPtr fail, which is why AsString pads each value to the field width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LiabFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PostingCtl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Active As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ActualDatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PositPppSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PositPpaSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateUsed As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshaled layout, not from the managed fields, so it
                    ' follows the SizeConst values: 100 bytes at one byte per character.
                    Dim objsize As Integer = Marshal.SizeOf(Me)
                    Dim myByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(objsize)
                    ' The unmanaged block is freed right after the copy. The returned string is
                    ' built only from the managed byte array.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, myByteArray, 0, objsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(myByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to bytes with the system ANSI code page.
                    ' PtrToStructure then reads a full record's worth of bytes from the start of
                    ' that block, so a shorter str is first padded with spaces to the record width.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
                    ' Me.GetType() only names HPStruct here. The contents of Me are not read.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS" & _
                           " and structure>PAY_ACCOUNTS." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'fromString
        End Structure

    End Structure

End Class
