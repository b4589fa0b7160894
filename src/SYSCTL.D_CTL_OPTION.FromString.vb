' Converts CTL-OPTION records of the SYSCTL file between fixed-width strings and the D_CTL_OPTION
' structure, in one of two byte layouts picked by a data-format string: "QDBI" selects the QDBI
' layout and any other value selects the HP layout. Each layout is a private structure of Char
' arrays with fixed ByValArray sizes. Its FromString pads the input string and marshals it through
' unmanaged memory into the structure. Its AsString marshals the structure back out and turns each
' byte into one Char. The public FromString then decodes each raw field with the HP string, date
' and number helpers into a new D_CTL_OPTION, and the IMasterfileRetriever methods route generic
' callers to AsString and FromString. Failures are shown in a message box and rethrown as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class SYSCTL
    Partial Public Structure D_CTL_OPTION

        Implements IMasterfileRetriever

        'Starting pos    In Bytes   In Words    Field Name      Type    Desc  
        '1    8   4   User.User   X8  
        '9    8   4   User.Acct   X8  
        '17   14  7   Filler     X14 Must be set to ' ' Or Spaces  
        '31   16  8   Ctlopt_Id   X16 Primary key  
        '47   8   4   UcUser.User X8  
        '55   8   4   UcUser.Acct X8  
        '63   14  7   Filler     X14 Must be set to Spaces  
        '77   16  8   UcCtlopt_Id X16 Index  
        '93   4   2   Audit_Id   X4  
        '97   4   2   Audit_Date Date Date Of Last Audit  
        '101  4   2   Audit_Time I32 Click_Time Of Last Audit  

        '105.105  20  1   Misc_Flags  X20 Char 1 is Use-Def Level  

        '125.198  80  40  Ctl_Parms   X80 List of   Param_Values  

        '205.252  80  40  Ctl_Parms_Rfu X80  

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_CTL_OPTION
            ' Builds and returns a new record. The parsed raw structure is stored in sQDBIInt or
            ' sHPInt, and it stays there after the call until the next parse replaces it.
            Try
                ' Fields not assigned below keep what this constructor gave them. The MiscFlags20
                ' assignments rely on it having created an array with at least 20 elements,
                ' because index 19 is written.
                Dim NewRec As New D_CTL_OPTION(Nothing)
                ' A Nothing format string comes out of Trim as an empty string and so takes the HP
                ' path.
                Dim DataFormat As String = Trim(UCase(DataFormatString))
                ' The test ignores case and surrounding spaces. For example, " qdbi " becomes
                ' "QDBI" and takes this branch, while "HP", "COMP" or "" all go to the Else
                ' branch.
                If DataFormat = "QDBI" Then
                    ' The QDBI structure's FromString parses str, and its result replaces sQDBIInt
                    ' before any field is read from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    NewRec.UserUser = HPStrToVBStr(New String(sQDBIInt.UserUser))
                    NewRec.UserAcct = HPStrToVBStr(New String(sQDBIInt.UserAcct))
                    NewRec.Filler1 = HPStrToVBStr(New String(sQDBIInt.Filler1))
                    NewRec.CtloptId = HPStrToVBStr(New String(sQDBIInt.CtloptId))
                    ' The QDBI layout has no separate upper-case user, account, filler or id
                    ' fields. So UcUserUser, UcUserAcct, Filler2 and UcCtloptId are filled from
                    ' the same raw fields as UserUser, UserAcct, Filler1 and CtloptId.
                    NewRec.UcUserUser = HPStrToVBStr(New String(sQDBIInt.UserUser))
                    NewRec.UcUserAcct = HPStrToVBStr(New String(sQDBIInt.UserAcct))
                    NewRec.Filler2 = HPStrToVBStr(New String(sQDBIInt.Filler1))
                    NewRec.UcCtloptId = HPStrToVBStr(New String(sQDBIInt.CtloptId))
                    NewRec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' In the QDBI layout, Audit-Date and Audit-Time are 8 raw chars each and are
                    ' decoded with the HPUnsigned helpers. The HP branch uses COMPToVBDate and
                    ' COMPToVar on 4-char fields instead.
                    NewRec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt throws OverflowException when the decoded value does not fit in an
                    ' Integer, and the Catch below turns that into an ApplicationException.
                    NewRec.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    ' Each one-char raw flag goes into the zero-based MiscFlags20 array, with flag
                    ' n at index n-1. For example, MiscFlags20_1, the def-level char, goes to
                    ' MiscFlags20(0).
                    NewRec.MiscFlags20(0) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_1))
                    NewRec.MiscFlags20(1) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_2))
                    NewRec.MiscFlags20(2) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_3))
                    NewRec.MiscFlags20(3) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_4))
                    NewRec.MiscFlags20(4) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_5))
                    NewRec.MiscFlags20(5) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_6))
                    NewRec.MiscFlags20(6) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_7))
                    NewRec.MiscFlags20(7) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_8))
                    NewRec.MiscFlags20(8) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_9))
                    NewRec.MiscFlags20(9) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_10))
                    NewRec.MiscFlags20(10) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_11))
                    NewRec.MiscFlags20(11) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_12))
                    NewRec.MiscFlags20(12) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_13))
                    NewRec.MiscFlags20(13) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_14))
                    NewRec.MiscFlags20(14) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_15))
                    NewRec.MiscFlags20(15) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_16))
                    NewRec.MiscFlags20(16) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_17))
                    NewRec.MiscFlags20(17) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_18))
                    NewRec.MiscFlags20(18) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_19))
                    NewRec.MiscFlags20(19) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_20))
                    ' Ctl-Parms is copied as one 80-char string. The list of param values inside
                    ' it is not split here.
                    NewRec.CtlParms = HPStrToVBStr(New String(sQDBIInt.CtlParms))
                    NewRec.CtlParmsRfu = HPStrToVBStr(New String(sQDBIInt.CtlParmsRfu))
                    ' SeqNo is decoded only on this path, because only the QDBI layout carries it.
                    ' Records read in the HP layout keep the constructor's SeqNo.
                    NewRec.SeqNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.SeqNo), 0))
                Else
                    ' Parses str in the HP layout and stores the result in sHPInt before its
                    ' fields are decoded.
                    sHPInt = sHPInt.FromString(str)
                    NewRec.UserUser = HPStrToVBStr(New String(sHPInt.UserUser))
                    NewRec.UserAcct = HPStrToVBStr(New String(sHPInt.UserAcct))
                    NewRec.Filler1 = HPStrToVBStr(New String(sHPInt.Filler1))
                    NewRec.CtloptId = HPStrToVBStr(New String(sHPInt.CtloptId))
                    ' Unlike the QDBI branch, the HP layout has its own raw fields for the
                    ' upper-case user, account, filler and id.
                    NewRec.UcUserUser = HPStrToVBStr(New String(sHPInt.UcUserUser))
                    NewRec.UcUserAcct = HPStrToVBStr(New String(sHPInt.UcUserAcct))
                    NewRec.Filler2 = HPStrToVBStr(New String(sHPInt.Filler2))
                    NewRec.UcCtloptId = HPStrToVBStr(New String(sHPInt.UcCtloptId))
                    NewRec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    ' In the HP layout, Audit-Date and Audit-Time are 4-char COMP fields (PIC 9(8)
                    ' and S9(9) in the header), so they go through the COMP helpers rather than
                    ' HPStrToVBStr.
                    NewRec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    NewRec.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                    NewRec.MiscFlags20(0) = HPStrToVBStr(New String(sHPInt.MiscFlags20_1))
                    NewRec.MiscFlags20(1) = HPStrToVBStr(New String(sHPInt.MiscFlags20_2))
                    NewRec.MiscFlags20(2) = HPStrToVBStr(New String(sHPInt.MiscFlags20_3))
                    NewRec.MiscFlags20(3) = HPStrToVBStr(New String(sHPInt.MiscFlags20_4))
                    NewRec.MiscFlags20(4) = HPStrToVBStr(New String(sHPInt.MiscFlags20_5))
                    NewRec.MiscFlags20(5) = HPStrToVBStr(New String(sHPInt.MiscFlags20_6))
                    NewRec.MiscFlags20(6) = HPStrToVBStr(New String(sHPInt.MiscFlags20_7))
                    NewRec.MiscFlags20(7) = HPStrToVBStr(New String(sHPInt.MiscFlags20_8))
                    NewRec.MiscFlags20(8) = HPStrToVBStr(New String(sHPInt.MiscFlags20_9))
                    NewRec.MiscFlags20(9) = HPStrToVBStr(New String(sHPInt.MiscFlags20_10))
                    NewRec.MiscFlags20(10) = HPStrToVBStr(New String(sHPInt.MiscFlags20_11))
                    NewRec.MiscFlags20(11) = HPStrToVBStr(New String(sHPInt.MiscFlags20_12))
                    NewRec.MiscFlags20(12) = HPStrToVBStr(New String(sHPInt.MiscFlags20_13))
                    NewRec.MiscFlags20(13) = HPStrToVBStr(New String(sHPInt.MiscFlags20_14))
                    NewRec.MiscFlags20(14) = HPStrToVBStr(New String(sHPInt.MiscFlags20_15))
                    NewRec.MiscFlags20(15) = HPStrToVBStr(New String(sHPInt.MiscFlags20_16))
                    NewRec.MiscFlags20(16) = HPStrToVBStr(New String(sHPInt.MiscFlags20_17))
                    NewRec.MiscFlags20(17) = HPStrToVBStr(New String(sHPInt.MiscFlags20_18))
                    NewRec.MiscFlags20(18) = HPStrToVBStr(New String(sHPInt.MiscFlags20_19))
                    NewRec.MiscFlags20(19) = HPStrToVBStr(New String(sHPInt.MiscFlags20_20))
                    ' As on the QDBI path, Ctl-Parms and Ctl-Parms-Rfu are copied whole as 80-char
                    ' strings.
                    NewRec.CtlParms = HPStrToVBStr(New String(sHPInt.CtlParms))
                    NewRec.CtlParmsRfu = HPStrToVBStr(New String(sHPInt.CtlParmsRfu))
                End If
                ' NewRec is a structure, so the caller receives its own copy.
                Return NewRec
            Catch ex As Exception
                ' MsgBox is modal, so the exception below is only thrown after the user closes the
                ' dialog.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception does not keep the original as InnerException. The original's
                ' message and stack trace survive only as text in the new message.
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. This instance is the one serialised through AsString, so
        ''' callers must invoke it on the record they want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record built by FromString, boxed as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ' COMP data file SYSCTL.
        '********************************
        ' 
        'CTL-OPTION
        '01 CTL-OPTION-COMP.
        ' 03 User-User-COMP                PIC X(8).
        ' 03 User-Acct-COMP                PIC X(8).
        ' 03 Filler-1-COMP                 PIC X(14).
        ' 03 Ctlopt-Id-COMP                PIC X(16).
        ' 
        ' 
        ' 03 UcUser-User-COMP              PIC X(8).
        ' 03 UcUser-Acct-COMP              PIC X(8).
        ' 03 Filler-2-COMP                 PIC X(14).
        ' 03 UcCtlopt-Id-COMP              PIC X(16).
        ' 
        ' 03 Audit-Id-COMP                PIC X(4).
        ' 03 Audit-Date-COMP              PIC 9(8)  COMP. <--MUST BE COMP WHEN UNPACKED
        ' 03 Audit-Time-COMP              PIC S9(9) COMP. <--MUST BE COMP WHEN UNPACKED
        ' 
        ' 03 Misc-Flags-COMP.
        ' 05 Misc-Flag-Def-Level-COMP     PIC X.
        ' 05 Misc-Flags-Rfu-COMP.
        ' 07 Misc-Flags-Rfu-1-COMP       PIC X(19).
        ' 
        ' 03 Ctl-Parms-COMP               PIC X(80).
        ' 03 Ctl-Parms-Rfu-COMP           PIC X(80).
        ' 
        ' *****************************************************************
        ' * Initial Date Written: 04/02/2020
        ' * Date Last Modified: 04/02/2020
        ' *****************************************************************
        Private Structure HPStruct

            ' HP data file SYSCTL.
            '********************************
            ' 
            ' *1        CTL-OPTION.
            ' *3          5  User-User          pic  X(08).
            '                                    <ID Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserUser() As Char
            ' *3          5  User-Acct          pic  X(08).
            '                                    <ID Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserAcct() As Char
            ' *3          5  Filler-1           pic  X(14)
            '                                    <Must Be Set To Spaces>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)>
            Friend Filler1() As Char
            ' *3          5  Ctlopt-Id          pic  X(16).
            '                                    <Primary Key>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend CtloptId() As Char
            ' *3          5  UcUser-User        pic  X(08).
            '                                    <ID Full Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UcUserUser() As Char
            ' *3          5  UcUser-Acct        pic  X(08).
            '                                    <ID Full Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UcUserAcct() As Char
            ' *3          5  Filler-2           pic  X(14)
            '                                    <Must Be Set To Spaces>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)>
            Friend Filler2() As Char
            ' *3          5  UcCtlopt-Id        pic  X(16).
            '                                    <Index Full Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend UcCtloptId() As Char
            ' *3          5  Audit-Id           pic  X(04).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            ' *3          5  Audit-Date         pic  X(04).
            ' *3          5  Audit-Time         pic S9(09)   comp.
            '                                    <Click_Time Of Last Audit>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            ''' <summary>
            ''' Audit-Date and Audit-Time are carried as 4 raw chars each, one byte per char when
            ''' marshalled. The public FromString decodes them with COMPToVBDate and COMPToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            ' *3          5  Misc-Flags.
            ' *5            7  Misc-Flag-Def-Level pic  X(01).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_1() As Char
            ' *5            7   Filler-3           pic  X(19)
            '                                    <Misc Flags Rfu Virtual Data>
            '                                        <ArraySize is 19 .. Starting Array at 0>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_2() As Char
            ''' <summary>
            ''' MiscFlags20_1 to MiscFlags20_20 are twenty one-char fields in sequence. Together
            ''' they fill the 20-byte Misc-Flags area: first the def-level char, then the nineteen
            ''' Filler-3 chars.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_19() As Char
            ''' <summary>
            ''' MiscFlags20_20 is the last Misc-Flags byte and lands in MiscFlags20(19). With one
            ''' byte per char, Misc-Flags covers bytes 105 to 124 (1-based), as in the table at the
            ''' top, and Ctl-Parms starts at 125.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_20() As Char
            ' *3          5  Ctl-Parms         pic  X(80).
            '                                    <List Of Param-Values>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParms() As Char
            ' *3          5  Ctl-Parms-Rfu     pic  X(80).
            '                                     <RFU Filler>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParmsRfu() As Char

            ''' <summary>
            ''' Marshals this structure into a temporary unmanaged buffer, copies that into a
            ''' managed byte array and turns it into a string with one Char per byte. Under the
            ''' default ANSI marshalling each Char takes one byte, so the field sizes add up to 284
            ''' bytes and the result is a 284-char string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim DataBuffer() As Byte, DataSize As Integer, TempBuffer As IntPtr
                    DataSize = Marshal.SizeOf(Me)
                    ' ReDim takes an upper bound, so SizeOf - 1 gives exactly DataSize elements,
                    ' for example 0 to 283 for 284 bytes.
                    ReDim DataBuffer(Marshal.SizeOf(Me) - 1)
                    TempBuffer = Marshal.AllocHGlobal(DataSize)
                    Try
                        ' Each Char array is written as SizeConst bytes in declaration order,
                        ' converted to the ANSI code page.
                        Marshal.StructureToPtr(Me, TempBuffer, True)
                        Marshal.Copy(TempBuffer, DataBuffer, 0, DataSize)
                    Finally
                        ' This sits in Finally, so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(TempBuffer)
                    End Try
                    Return (ByteArrayToString(DataBuffer))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads str with spaces to the structure size, copies it to unmanaged memory as ANSI
            ''' bytes and reads the structure back from there. Padding turns a short input into
            ''' trailing spaces. Characters beyond the size are ignored, because only that many
            ''' bytes are read. For example, a 100-char string covers bytes 0 to 99, so AuditTime,
            ''' which starts at byte 100, and every field after it come back as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing str is passed on unpadded. StringToHGlobalAnsi then returns
                    ' IntPtr.Zero and PtrToStructure gives Nothing, which the next lines handle.
                    Dim tempPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(DataSize)))
                    Dim AData As Object = Marshal.PtrToStructure(tempPointer, Me.GetType)
                    ' A Nothing result becomes a default HPStruct whose arrays are all Nothing.
                    ' The public FromString's New String calls turn each of those into an empty
                    ' string.
                    Dim BData As HPStruct = If(AData Is Nothing, New HPStruct, CType(AData, HPStruct))
                    ' When the input was Nothing, this frees IntPtr.Zero, which does nothing.
                    Marshal.FreeHGlobal(tempPointer)
                    Return (BData)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Turns each byte into one Char with Chr, so the string length equals the byte count
            ''' and zero bytes stay in as Chr(0) characters. For example, bytes 65, 32 and 0 give
            ''' "A", a space and Chr(0).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' LenBA is used only when the array is Nothing. In that case the result is
                    ' LenBA spaces, which is 284 with the HP layout's size.
                    Dim LenBA As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = (New String(CChar(Space(1)), LenBA))
                        Exit Function
                    Else
                        ' A StringBuilder collects the characters, so building the string costs
                        ' one append per byte.
                        Dim Str1 As New System.Text.StringBuilder, b As Byte
                        For Each b In byteArray
                            Str1.Append(Chr(b))
                        Next
                        Return (Str1.ToString)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per char and no byte-order mark. For
            ''' example, "AB" gives 65, 0, 66, 0. So it is not the inverse of ByteArrayToString,
            ''' which makes one Char per byte.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which reaches the
                    ' Catch below.
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ' *1        CTL-OPTION.
            ' *3          5  User-User          pic  X(08).
            '                                    <ID Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserUser() As Char
            ' *3          5  User-Acct          pic  X(08).
            '                                    <ID Element Defined In DD>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserAcct() As Char
            ' *3          5  Filler-1
            '                                    <Must Be Set To Spaces>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend Filler1() As Char
            ' *3          5  Seqno              pic S9(09)   comp.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SeqNo() As Char
            ' *3          5  Ctlopt-Id          pic  X(16).
            '                                    <Primary Key>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend CtloptId() As Char
            ' *3          5  Audit-Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            ' *3          5  Audit-Date
            ' *3          5  Audit-Time
            '                                    <Click_Time Of Last Audit>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            ''' <summary>
            ''' In the QDBI layout Audit-Time is 8 raw chars, decoded by HPUnsignedNumToVar in the
            ''' public FromString, while the HP layout gives it 4 chars.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
            ' *3          5  Misc-Flags.
            ' *5            7  Misc-Flag-Def-Level pic  X(01).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_1() As Char
            ' *5            7   Filler-3           pic  X(19)
            '                                    <Misc Flags Rfu Virtual Data>
            '                                        <ArraySize is 19 .. Starting Array at 0>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_2() As Char
            ''' <summary>
            ''' As in the HP layout, these twenty one-char fields form the 20-byte Misc-Flags area.
            ''' They are copied in order to MiscFlags20(0) through MiscFlags20(19).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_19() As Char
            ''' <summary>
            ''' MiscFlags20_20 is the last Misc-Flags byte here too. CtlParms follows it directly.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_20() As Char
            ' *3          5  Ctl-Parms         pic  X(80).
            '                                    <List Of Param-Values>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParms() As Char
            ' *3          5  Ctl-Parms-Rfu     pic  X(80).
            '                                     <RFU Filler>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParmsRfu() As Char

            ''' <summary>
            ''' Follows the same marshal, copy and free steps as HPStruct.AsString. Here
            ''' Marshal.SizeOf(Me) is the QDBI structure's size, so the string length follows the
            ''' QDBI field widths, not the 284-byte HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim DataBuffer() As Byte, DataSize As Integer, TempBuffer As IntPtr
                    DataSize = Marshal.SizeOf(Me)
                    ReDim DataBuffer(Marshal.SizeOf(Me) - 1)
                    TempBuffer = Marshal.AllocHGlobal(DataSize)
                    Try
                        Marshal.StructureToPtr(Me, TempBuffer, True)
                        Marshal.Copy(TempBuffer, DataBuffer, 0, DataSize)
                    Finally
                        ' This sits in Finally, so the buffer is freed even if marshalling fails.
                        Marshal.FreeHGlobal(TempBuffer)
                    End Try
                    ' Each byte becomes one Char, so the returned length matches this structure's
                    ' marshalled size.
                    Return (ByteArrayToString(DataBuffer))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        '********************************

    End Structure

End Class
