' Converts the D_TC_BATCH_FORM masterfile record between its in-memory fields and a flat
' fixed-width string in one of two layouts, chosen by a format name: "QDBI", or the HP layout for
' any other name. AsString passes each field through a QSSHPNET converter into the sQDBIInt or
' sHPInt record and then asks that record for its string. FromString runs the same path backwards:
' it parses the string into that record and converts each part into a new D_TC_BATCH_FORM. The
' nested HPStruct produces its string by marshalling itself into unmanaged memory and copying the
' bytes out. ObjectToString and StringToObject expose the pair through IMasterfileRetriever, and
' each conversion shows a message box and then rethrows as ApplicationException when it fails.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure D_TC_BATCH_FORM
        Implements TELTANORNetBase.IMasterfileRetriever

        'Collection of fields for masterfile D_TC_BATCH_FORM rec
        ' Class:PERPAY and structure:
        '
        ' Masterfile Fields for D_TC_BATCH_FORM  Use filemaint to modify fields
#Region " Original version of structure HPStruct "

        '
        '	01  TC-HEADER.
        '	    05  TCF-DI-SSN              PIC XX.
        '	    05  TCF-KEY.
        '	        07  TCF-SSN0            PIC 9(01).
        '	        10  TCF-SSN            PIC 9(09).
        '	    05  TCF-DI-SSN2             PIC  XX.
        '	    05  TCF-KEY2.
        '	        07  TCF-SSNO2           PIC  9(01).
        '	        10  TCF-SSN2           PIC  9(09).
        '	    05  TCF-REF-YEAR            PIC XX.
        '	    05  TCF-KEY-BATCH.
        '	        10  TCF-NO              PIC XXXX.    W349270
        '	        10  TCF-SITE            PIC X(4).
        '	        10  TCF-DI-SSN3         PIC XX.
        '	        10  TCF-REF-YEAR3       PIC XX.
        '
        '	01 TC-HEADER-FORMLIST.
        '	   05 TCF-FORM-NO             PIC 9(06).
        '	   05 TCF-ACCTCLASS           PIC X(40).
        '
        '	01 TC-HEADER-DEDENTRY.
        '	   05 TCF-FORM-SEQ-NO-X       PIC XXXX.
        '	   05 TCF-PPP-SEQ-NO          PIC XX.                    W349270
        '	   05 TCF-PPA-SEQ-NO          PIC XX.
        '	*------------------------------------------------------------
        '
        '	01  TC-HEADER-AUDIT.
        '	    05  TCF-AUDIT-ID          PIC XXXX.
        '	    05  TCF-AUDIT-DATE-k      COMP.
        '	        10  TCF-AUDIT-DATE    PIC 9(08).
        '	    05  TCF-AUDIT-TIME-k      COMP.
        '	        10  TCF-AUDIT-TIME    PIC 9(08).
        '

#End Region
        Partial Private Structure HPStruct
            'dim a HP length (unpacked) record in order to serialize the information for HP
            'this is a strict databaserecord
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfDiSsn() As Char  'String   '  12     XX                        CHAR * 2      
            ''' <summary>
            ''' One character, filled in the HP branch by VarToHPUnsignedNum with a width of 1, so
            ''' together with the nine characters of TcfSsn it holds the one-plus-nine digit key.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TcfSsn0() As Char     'Integer   '  18     9                         COMP   
            ''' <summary>
            ''' Nine characters, matching the width 9 passed to VarToHPUnsignedNum for TcfSsn in
            ''' both branches of the public AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend TcfSsn() As Char    'Integer    '                 99999999                  COMP   
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfDiSsn2() As Char    'String '  26     XX                        CHAR * 2      
            ''' <summary>
            ''' Second key pair, with the same widths as TcfSsn0 and TcfSsn: 1 and 9 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TcfSsn02() As Char     'Integer '  0C     9                         COMP      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend TcfSsn2() As Char     'Integer '  15     99999999                  COMP       
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfRefYear() As Char    'String  '  25     XX         A                CHAR*2        
            ''' <summary>
            ''' Two characters in this layout, while the QDBI branch pads the same value to four and
            ''' sends it through VBStrToQDBIYear instead.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfNo() As Char    'String  '  31     XXXX       W349270            CHAR * 4      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfSite() As Char   'String  '  39     XXXX                         CHAR * 4      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfDiSsn3() As Char    'String   '  4D     XX                        CHAR * 2      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfRefYear3() As Char    'String  '  4F     XX                        CHAR * 2      
            ''' <summary>
            ''' Six characters, the width passed to VarToHPUnsignedNum for TcfFormNo in both
            ''' layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend TcfFormNo() As Char      'Integer'           999999                     COMP       
            ''' <summary>
            ''' Forty characters here, while the QDBI branch pads the same value to 50 for its own
            ''' record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)>
            Friend TcfAcctclass() As Char    'String  '  62     X(40)                      CHAR * 40     
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfFormSeqNoX() As Char     'String '  8A     XXXX                       CHAR * 4      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfPppSeqNo() As Char     'String '  8E     XX         W349270           CHAR * 2      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TcfPpaSeqNo() As Char      'String  '  90     XX                        CHAR * 2      
            ''' <summary>
            ''' Four characters here, while the QDBI branch pads TcfAuditId to 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfAuditId() As Char    'String   '  92     XXXX                       CHAR * 4      
            ''' <summary>
            ''' Holds the value produced by VBDateToCOMP rather than a text date, and FromString
            ''' reads it back with COMPToVBDate.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfAuditDate() As Char       'String'  '  96     99999999                  COMP      
            ''' <summary>
            ''' Holds the result of VarToCOMP with width 8, read back by COMPToVar.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TcfAuditTime() As Char      'String ' 9A     99999999                  COMP      

            ''' <summary>
            ''' Returns the marshalled image of this record as a string. Marshal.SizeOf gives the
            ''' byte count, the structure is copied into an unmanaged buffer of that size and then
            ''' back into a managed byte array, and ByteArrayToString turns the bytes into the
            ''' result. The 19 arrays declare 104 characters in all, and each array must hold
            ''' exactly its SizeConst length for the marshalling to succeed.
            ''' </summary>
            Friend Function AsString() As String
                'this routine handles seriallization of the HP structure into a byte array
                'then into a String object (POTENTIALLY not safe but fast!!! can change to serialize and bytetostr later)

                Dim impStr As String
                Dim ary() As Byte  'allocate memory for serialized structure that we are going to throw into a byte
                Dim len As Int32
                Dim buff As System.IntPtr
                Try
                    ' len and the array bound both come from SizeOf of the same structure, so the
                    ' Copy below fills ary exactly, with no spare or missing bytes.
                    len = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim ary(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    '                      this length (as an integer actual byte length of structure) with HP layouts
                    buff = System.Runtime.InteropServices.Marshal.AllocHGlobal(len)   'unmanaged allocatation, 
                    ' The inner Try/Finally frees the unmanaged buffer whether or not
                    ' StructureToPtr or Copy throws, so a marshalling error does not leak the
                    ' allocation, and the outer Catch still reports it.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buff, True)  'build unmanaged thing
                        '                       'now recursively copy the information into ary in managed land
                        System.Runtime.InteropServices.Marshal.Copy(buff, ary, 0, len)  'finally gets here . . serialized!!!
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buff)     ' discard this junk
                    End Try
                    ' Runs after the buffer is freed, because it works only on the managed copy in
                    ' ary.
                    impStr = ByteArrayToString(ary)   ' stuffs serialized info for HP into a String
                Catch ex As System.Exception
                    ' On any failure the user sees a message box first, then the caller gets an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception object is not attached.
                    MsgBox("Error in " & "Internal AsString.  " &
                "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "Internal AsString.  " &
                    "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return impStr
            End Function
        End Structure


        ''' <summary>
        ''' Fills one of two interim records from this structure's fields and returns that record's
        ''' string. The format name is trimmed and upper-cased, so " qdbi" selects the QDBI record,
        ''' and every other name, including an empty one, selects the HP record. String fields are
        ''' right-padded with spaces to the record width before conversion, and Nothing is replaced
        ''' by that many spaces. For example, a TcfNo of "12" is passed on as "12" plus two spaces,
        ''' and a missing TcfNo as four spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            'this function will take a data structure and format it to a requested formatting type.
            Dim strTemp As String = Trim(UCase(DataFormatString))
            ' In the QDBI record, TcfDiSsn is padded to 3 and passed through InflateString with
            ' fill "0", TcfRefYear goes through VBStrToQDBIYear with a four-character pattern, and
            ' two widths differ from the HP layout: TcfAcctclass is 50 and TcfAuditId is 8.
            If strTemp = "QDBI" Then
                Try
                    With sQDBIInt
                        If TcfDiSsn IsNot Nothing Then .TcfDiSsn = QSSHPNET.InflateString(TcfDiSsn.PadRight(3), 3, "0", False) Else .TcfDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Numeric fields are not padded; they go straight to VarToHPUnsignedNum
                        ' with their digit width, here 9.
                        .TcfSsn = QSSHPNET.VarToHPUnsignedNum(TcfSsn, 9, 0)
                        If TcfRefYear IsNot Nothing Then .TcfRefYear = QSSHPNET.VBStrToQDBIYear(TcfRefYear.PadRight(4), "XXXX") Else .TcfRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        ' PadRight only lengthens, so a value already longer than the width
                        ' reaches VBStrToHPStr at its full length, and that helper decides what is
                        ' kept.
                        If TcfNo IsNot Nothing Then .TcfNo = QSSHPNET.VBStrToHPStr(TcfNo.PadRight(4), 4) Else .TcfNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If TcfSite IsNot Nothing Then .TcfSite = QSSHPNET.VBStrToHPStr(TcfSite.PadRight(4), 4) Else .TcfSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .TcfFormNo = QSSHPNET.VarToHPUnsignedNum(TcfFormNo, 6, 0)
                        If TcfAcctclass IsNot Nothing Then .TcfAcctclass = QSSHPNET.VBStrToHPStr(TcfAcctclass.PadRight(50), 50) Else .TcfAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If TcfFormSeqNoX IsNot Nothing Then .TcfFormSeqNoX = QSSHPNET.VBStrToHPStr(TcfFormSeqNoX.PadRight(4), 4) Else .TcfFormSeqNoX = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If TcfPppSeqNo IsNot Nothing Then .TcfPppSeqNo = QSSHPNET.VBStrToHPStr(TcfPppSeqNo.PadRight(2), 2) Else .TcfPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfPpaSeqNo IsNot Nothing Then .TcfPpaSeqNo = QSSHPNET.VBStrToHPStr(TcfPpaSeqNo.PadRight(2), 2) Else .TcfPpaSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfAuditId IsNot Nothing Then .TcfAuditId = QSSHPNET.VBStrToHPStr(TcfAuditId.PadRight(8), 8) Else .TcfAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' In this branch the audit date and time use the unsigned-number
                        ' converters, which FromString's QDBI branch mirrors with
                        ' HPUnsignedNumToVBDate and HPUnsignedNumToVar.
                        .TcfAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TcfAuditDate)
                        .TcfAuditTime = QSSHPNET.VarToHPUnsignedNum(TcfAuditTime, 8, 0)

                    End With
                    ' The string comes from the QDBI record, not from this structure, so its
                    ' layout is whatever that record defines.
                    AsString = sQDBIInt.AsString()
                Catch ex As System.Exception
                    ' Same report-and-rethrow as the other conversions; a caller catching
                    ' ApplicationException can tell which step failed only from the message text.
                    MsgBox("Error in " & "public AsString.  " &
                    "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "public AsString.  " &
                "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                ' In the HP record, the widths used below match the SizeConst values declared in
                ' HPStruct, for example TcfAcctclass 40 and TcfAuditId 4.
                Try
                    With sHPInt
                        If TcfDiSsn IsNot Nothing Then .TcfDiSsn = QSSHPNET.VBStrToHPStr(TcfDiSsn.PadRight(2), 2) Else .TcfDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' TcfSsn0 and TcfSsn02 are assigned only in this branch; the QDBI branch
                        ' above has no line for them.
                        .TcfSsn0 = QSSHPNET.VarToHPUnsignedNum(TcfSsn0, 1, 0)
                        .TcfSsn = QSSHPNET.VarToHPUnsignedNum(TcfSsn, 9, 0)
                        If TcfDiSsn2 IsNot Nothing Then .TcfDiSsn2 = QSSHPNET.VBStrToHPStr(TcfDiSsn2.PadRight(2), 2) Else .TcfDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .TcfSsn02 = QSSHPNET.VarToHPUnsignedNum(TcfSsn02, 1, 0)
                        .TcfSsn2 = QSSHPNET.VarToHPUnsignedNum(TcfSsn2, 9, 0)
                        If TcfRefYear IsNot Nothing Then .TcfRefYear = QSSHPNET.VBStrToHPStr(TcfRefYear.PadRight(2), 2) Else .TcfRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfNo IsNot Nothing Then .TcfNo = QSSHPNET.VBStrToHPStr(TcfNo.PadRight(4), 4) Else .TcfNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If TcfSite IsNot Nothing Then .TcfSite = QSSHPNET.VBStrToHPStr(TcfSite.PadRight(4), 4) Else .TcfSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If TcfDiSsn3 IsNot Nothing Then .TcfDiSsn3 = QSSHPNET.VBStrToHPStr(TcfDiSsn3.PadRight(2), 2) Else .TcfDiSsn3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfRefYear3 IsNot Nothing Then .TcfRefYear3 = QSSHPNET.VBStrToHPStr(TcfRefYear3.PadRight(2), 2) Else .TcfRefYear3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .TcfFormNo = QSSHPNET.VarToHPUnsignedNum(TcfFormNo, 6, 0)
                        If TcfAcctclass IsNot Nothing Then .TcfAcctclass = QSSHPNET.VBStrToHPStr(TcfAcctclass.PadRight(40), 40) Else .TcfAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If TcfFormSeqNoX IsNot Nothing Then .TcfFormSeqNoX = QSSHPNET.VBStrToHPStr(TcfFormSeqNoX.PadRight(4), 4) Else .TcfFormSeqNoX = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If TcfPppSeqNo IsNot Nothing Then .TcfPppSeqNo = QSSHPNET.VBStrToHPStr(TcfPppSeqNo.PadRight(2), 2) Else .TcfPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfPpaSeqNo IsNot Nothing Then .TcfPpaSeqNo = QSSHPNET.VBStrToHPStr(TcfPpaSeqNo.PadRight(2), 2) Else .TcfPpaSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If TcfAuditId IsNot Nothing Then .TcfAuditId = QSSHPNET.VBStrToHPStr(TcfAuditId.PadRight(4), 4) Else .TcfAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' The audit date and time use the COMP converters here, and FromString
                        ' must read them with the matching COMPToVBDate and COMPToVar.
                        .TcfAuditDate = QSSHPNET.VBDateToCOMP(TcfAuditDate)
                        .TcfAuditTime = QSSHPNET.VarToCOMP(TcfAuditTime, 8, 0)

                    End With
                    AsString = sHPInt.AsString()
                Catch ex As System.Exception
                    MsgBox("Error in " & "public AsString.  " &
                    "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "public AsString.  " &
                "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function
        ''' <summary>
        ''' Builds a new D_TC_BATCH_FORM from a record string, choosing the layout by the same
        ''' trimmed, upper-cased format test as AsString, so a string must be read back with the
        ''' format name it was written with. The string is first parsed by the chosen interim
        ''' record, which overwrites this instance's sQDBIInt or sHPInt. Each part is then converted
        ''' back: HPStrToVBStr for text, HPUnsignedNumToVar for numbers, and the layout's own date
        ''' and time converters. The other fields of this instance are left as they were, and the
        ''' result is the new structure.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_TC_BATCH_FORM

            Try
                ' Starts from the structure built by the constructor taking Nothing, so any field
                ' not assigned below keeps what that constructor leaves; in the QDBI branch that
                ' means TcfSsn0 and TcfSsn02.
                Dim rtnstr As D_TC_BATCH_FORM = New D_TC_BATCH_FORM(Nothing)

                Dim strtemp As String = Trim(UCase(DataFormatString))
                If strtemp = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Uses DeflateString with width 2 and fill "0" for the field that AsString
                    ' wrote with InflateString at width 3.
                    rtnstr.TcfDiSsn = QSSHPNET.DeflateString(sQDBIInt.TcfDiSsn, 2, "0", True)
                    rtnstr.TcfSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TcfSsn, 0)
                    rtnstr.TcfDiSsn2 = QSSHPNET.DeflateString(sQDBIInt.TcfDiSsn, 2, "0", True)
                    rtnstr.TcfSsn2 = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TcfSsn, 0)
                    ' QDBIYearToVBStr is given the pattern "XX", while AsString wrote the year
                    ' with "XXXX".
                    rtnstr.TcfRefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.TcfRefYear, "XX")
                    rtnstr.TcfNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfNo)
                    rtnstr.TcfSite = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfSite)
                    rtnstr.TcfDiSsn3 = QSSHPNET.DeflateString(sQDBIInt.TcfDiSsn, 2, "0", True)
                    rtnstr.TcfRefYear3 = QSSHPNET.QDBIYearToVBStr(sQDBIInt.TcfRefYear, "XX")
                    rtnstr.TcfFormNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TcfFormNo, 0)
                    rtnstr.TcfAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfAcctclass)
                    rtnstr.TcfFormSeqNoX = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfFormSeqNoX)
                    rtnstr.TcfPppSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfPppSeqNo)
                    rtnstr.TcfPpaSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfPpaSeqNo)
                    rtnstr.TcfAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.TcfAuditId)
                    rtnstr.TcfAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TcfAuditDate)
                    rtnstr.TcfAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TcfAuditTime, 0)

                Else
                    ' sHPInt is replaced by the parsed record before any field is read, so every
                    ' value below comes from str.
                    sHPInt = sHPInt.FromString(str)
                    rtnstr.TcfDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.TcfDiSsn)
                    rtnstr.TcfSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.TcfSsn0, 0)
                    rtnstr.TcfSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.TcfSsn, 0)
                    rtnstr.TcfDiSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.TcfDiSsn2)
                    rtnstr.TcfSsn02 = QSSHPNET.HPUnsignedNumToVar(sHPInt.TcfSsn02, 0)
                    rtnstr.TcfSsn2 = QSSHPNET.HPUnsignedNumToVar(sHPInt.TcfSsn2, 0)
                    rtnstr.TcfRefYear = QSSHPNET.HPStrToVBStr(sHPInt.TcfRefYear)
                    rtnstr.TcfNo = QSSHPNET.HPStrToVBStr(sHPInt.TcfNo)
                    rtnstr.TcfSite = QSSHPNET.HPStrToVBStr(sHPInt.TcfSite)
                    rtnstr.TcfDiSsn3 = QSSHPNET.HPStrToVBStr(sHPInt.TcfDiSsn3)
                    rtnstr.TcfRefYear3 = QSSHPNET.HPStrToVBStr(sHPInt.TcfRefYear3)
                    rtnstr.TcfFormNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.TcfFormNo, 0)
                    rtnstr.TcfAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.TcfAcctclass)
                    rtnstr.TcfFormSeqNoX = QSSHPNET.HPStrToVBStr(sHPInt.TcfFormSeqNoX)
                    rtnstr.TcfPppSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.TcfPppSeqNo)
                    rtnstr.TcfPpaSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.TcfPpaSeqNo)
                    rtnstr.TcfAuditId = QSSHPNET.HPStrToVBStr(sHPInt.TcfAuditId)
                    ' COMPToVBDate and COMPToVar pair with the VBDateToCOMP and VarToCOMP calls in
                    ' the HP branch of AsString.
                    rtnstr.TcfAuditDate = QSSHPNET.COMPToVBDate(sHPInt.TcfAuditDate)
                    rtnstr.TcfAuditTime = QSSHPNET.COMPToVar(sHPInt.TcfAuditTime, 0)

                End If

                Return rtnstr
            Catch ex As System.Exception
                MsgBox("Error in " & "Public FromString.  " &
                "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in " & "Public FromString.  " &
                "Class>PERPAY and structure>D_TC_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the result always comes from this instance's own fields,
        ''' serialized by AsString in the named format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new structure from FromString as IMasterfileRetriever; because
        ''' D_TC_BATCH_FORM is a structure, the interface reference holds a boxed copy that is
        ''' independent of this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return DirectCast(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

    End Structure

End Class
