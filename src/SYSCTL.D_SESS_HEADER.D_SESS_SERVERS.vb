Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class SYSCTL

    Partial Public Structure D_SESS_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text as ANSI with a trailing null, and
                    ' PtrToStructure then reads the full structure size from that block. A
                    ' shorter string is first padded with spaces to that many characters, 202 for
                    ' QDBI.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim result As HPStruct = CType(obj, HPStruct)
                    ' PtrToStructure has already copied each field into new managed arrays, so the
                    ' block can be freed before the result is returned.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    ' MsgBox is modal and blocks this thread until the user dismisses it. The new
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as InnerException.
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' A Nothing array yields spaces as long as the marshalled HP record rather
                    ' than an empty string, keeping the fixed record width.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sResult As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, one character per
                        ' byte. Zero bytes are kept as Chr(0), so the result length always equals
                        ' the byte count, 164 or 202.
                        sResult &= Chr(b).ToString()
                    Next
                    Return sResult
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character in UTF-16 little-endian, so a
                    ' 164-character record gives 328 bytes. It is not the byte-per-character
                    ' inverse of ByteArrayToString.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Pack 1 with an ANSI character set marshals each Char as one byte with no padding, so a
        ''' field's string offset is the sum of the lengths before it. Id 0, Ip 18, SessPin 34,
        ''' UserId 40, LogonDate 70, LogonTime 78, ExpireDate 86, ExpireTime 94, SessKey1 102,
        ''' SessKey2 110, StartSentinal 118, EndSentinal 122, MiscFlag20 126, AuditId 146,
        ''' ServerUserId 154, LastActivityDate 186, LastActivityTime 194, total 202.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' VBFixedArray takes the upper bound, not the length, so 17 means 18 elements and must
            ''' stay one below SizeConst. Change both together or the VB array and the marshalled
            ''' field will differ in length.
            ''' </summary>
            <VBFixedArray(17), MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Id As Char()    'Id;   .D_SESS_HEADER.  --->  names this as the  .D_SESS_HEADER. format  

            <VBFixedArray(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Ip As Char()       'Ip;  INTERNAL_ IP4 PADDED     --->  names this as the   INTERNAL_ IP4 PADDED    format  

            <VBFixedArray(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SessPin As Char() 'SessPin;   SESSION PIN GEN BY PID AND NUMBER GENERATOR   --->  SESSPIN

            <VBFixedArray(29), MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId As Char()   'UserId;  #  evsys  user id  --->  USER_ID

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LogonDate As Char()     'LogonDate;  numeric  date 19001231     --->  LOGON_DATE

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LogonTime As Char()     'LogonTime;  numeric  time 235959   --->  LOGON_TIME

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend ExpireDate As Char()    'ExpireDate;   numeric  date 19001231 --->  EXPIRE_DATE

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend ExpireTime As Char()    'ExpireTime;   numeric  time 020304   --->  EXPIRE_TIME

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SessKey1 As Char()       'SessKey1;   logon date and logon numer generated digits --->  SESSKEY1

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SessKey2 As Char()      'SessKey2;       --->  SESSKEY2

            <VBFixedArray(3), MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend StartSentinal As Char()         'StartSentinal;       --->  START_SENTINAL

            <VBFixedArray(3), MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EndSentinal As Char()    'EndSentinal;       --->  END_SENTINAL

            <VBFixedArray(19), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend MiscFlag20 As Char()     '  MiscFlag20;  see below for breakout    --->  MISC_FLAG[20]

            'Miscellaneous 20 chars
            '01= admin control (admin/audit anomalies   00 -99) //01-09 =audit failure; 10-99=admin warning 
            '      00=none;
            '       9=failed out of crash d_ file    19= out of cr font
            '   23= crash out of supervisor F    34 = bad balance MD (debit<>credit)  pg 8
            '---------------------------------------------------------
            '02=security control (0-9 alpha aud; a-z alph audt trail; A-Z)
            '               01-1, 09-1,   02-D, 25-Y  - used often:
            '              31=1, 37-7,      32-2, 58-:   WR and RW
            '03=device control (do you need to input transactions)
            '  1=POS devices only;  2=manual input allowed;    3=automated input
            '----------------------------------------------------------
            '04=ACCESS CONTROL (which programs are you allowed to execute) (all/portion of quicksign)
            '   1=all programs   2=dependents on program protection level
            '   3=function keys control dependent   4=conditional protect are active
            '----------------------------------------------------------
            '05=WITHHOLDING ACCESS CONTROL (which programs are NOT allowed to execute) (all/portion of quicksign)
            '   0=no programs   b=all but backwards compatible control
            '   c=A, F, Q, X programs only
            'minus = deny specifically
            '----------------------------------------------------------
            '06= reserved hp  05-12-10
            'spaces=is included inthe available_ bitmap    
            'l = this account excluded access to hp programs
            '----------------------------------------------------------
            '07=execute control (what is open)                     
            'b=swap default set pending   1=open everything
            'Db=one user id per session, invoke any program  c= atch for one user ID
            'minus one user id per session, invoke specified programs only   X=append  PASSWORD allowed
            'startswith = one user id per session, invoke programs include  SCORE only   [X,U,E]=open limited
            '----------------------------------------------------------
            '08=FUTURE RECV/SEND CTLS(??????? writer (01-?)  reader (2-7))
            '----------------------------------------------------------
            '09=RESIDENT(SYSDEF/SWAP/MOD) COMMANDS AUTHORITY   WRW RIGHTS
            '0=no W rights    A= all W rights   minus =none EXCEPT RUN WHICH MAY HAVE PASSWORDS
            '----------------------------------------------------------
            '10=EXECUTION priviledges in SWAP (if AUD applies)
            'minus deny SWAP  plus  allow swap (if ACC controls SWAP program)
            '----------------------------------------------------------
            '11=USER LIBRARY VERSION ACTIVE CTL (IS THERE A CRASH FILE FOR THIS USER ID)
            '   minus do not allow Q   ,    A allowed,    B=one Q at a time, bypass ACCESS CTLS,
            '   +=bypass audit and access rules for the input programs, record cannot be updated
            '   1=AUTOMATIC AUDIT INPUT PROGRAMS, record for EXISTS can be updated
            '----------------------------------------------------------
            '12=SESSION BEGIN/END CONTROLS (ALL/PORTION OF QUICKSIGN)
            '0=ALL PORTION  minus  use of BEGSES/ENDSES is suspended  A=minuse and all output frozen
            '----------------------------------------------------------
            '13=SYSTEM ADMINISTRATOR OVERRIDE (all admin raised to level that restriction applied)
            '   A= Authorized System Administrator   a= baseline requires SYSSIG
            '---------------------------------------------------------
            '14= (walkthrough ctl)   0 off    1-9 used for number of simultaneoos walthrough pending
            '-----------------------------------------------------------
            '15=(operations overview) a=allowed   A= granted to system administrator and is allowed
            '---------------------------------------------------------
            '16=TIER--CLIENT (OR SERVER ACCESS GRANTED)  1 = tier client allowed
            '                                           A= all clients allowed
            '----------------------
            '17= FOR AS400 SERVER--USE AFLAGS
            '----------------------
            '18. special cov32 pick up, a= even if censored
            '-----------------------
            '19   1=in ldb/mdb space   7==hashing going on
            '--------------------
            '20= records key check status (ne to notkyd then do check errrcnt>2 then lock
            '  next=errtime,     PASS  HAS X IF WIRE IN  X=PASSED ALONG WIRE IN LINK
            ' '--------------------------end MISC_FLAG[20]  headed up by audit_id item

            'Audit ID item --USE DTE (use updst_dte (length of CDATE<DDATE/DYY, TTIME/TTTT, USER_ID, [bothOFF, instd/updtd,incr/deletd])
            '--(use first 4 bytes of above updst_dte item  plus 4 for time to identify the date--(GETUDTE))
            '{audit_id, varying of char[ {"QDBI", 8} ]    DT_TIME (by calling syslib GETUDTE and passing, then insert
            '                                                       all fields, insert the profile at the end followed by number of fields, profile and correct
            '                                                       field count.  at type, insert the 4 cahr code, QDBI for this master file name

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()

            <VBFixedArray(31), MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
            Friend ServerUserId As Char()

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastActivityDate As Char()

            <VBFixedArray(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LastActivityTime As Char()

            ''' <summary>
            ''' Fields are marshalled in declaration order into one flat block, then copied out byte
            ''' for byte. Each position in the returned string is therefore a fixed field offset.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied out before FreeHGlobal, since the managed array is all
                        ' that survives the free.
                        Marshal.Copy(ptr, bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim result As QDBIStruct = CType(obj, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' A Nothing array yields spaces as long as the marshalled QDBI record, 202
                    ' characters.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim sResult As String = ""
                    For Each b As Byte In byteArray
                        sResult &= Chr(b).ToString()
                    Next
                    Return sResult
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_SESS_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_SESS_SERVERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Id As String
        Public Ip As String
        Public SessPin As String
        Public AppId As String
        Public LogonDate As DateTime
        Public LogonTime As Integer
        Public MiscFlag20 As String
        Public CtlParmsRfu As String

        ''' <summary>
        ''' These are shared scratch records. Every AsString and FromString call on any instance
        ''' writes into them, so they hold whatever the last call put there.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this parameter exists only
        ''' to allow a constructor that creates Tag and ExtraData. FromString relies on it so
        ''' results never have a null ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format is trimmed and upper-cased here, as AsString and FromString do. So "qdbi"
        ''' gets the QDBI size here as well as the QDBI layout there, and any other value, including
        ''' Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim and UCase let " qdbi " select the QDBI layout. Every other value, including
            ' Nothing or an empty string, falls through to the HP layout.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A null string field is written as spaces of the field width, so the
                        ' record keeps its fixed length.
                        If Id IsNot Nothing Then
                            .Id = CType(QSSHPNET.VBStrToHPStr(Id.PadRight(1), 18), Char())
                        Else
                            .Id = CType(QSSHPNET.VBStrToHPStr(Space(1), 18), Char())
                        End If
                        If Ip IsNot Nothing Then
                            .Ip = CType(QSSHPNET.VBStrToHPStr(Ip.PadRight(16), 16), Char())
                        Else
                            .Ip = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If SessPin IsNot Nothing Then
                            .SessPin = CType(QSSHPNET.VBStrToHPStr(SessPin.PadRight(6), 6), Char())
                        Else
                            .SessPin = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If AppId IsNot Nothing Then
                            .AppId = CType(QSSHPNET.VBStrToHPStr(AppId.PadRight(16), 16), Char())
                        Else
                            .AppId = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        ' LogonDate is a value type and has no null branch. An unset value is
                        ' DateTime's default, 1 January 0001, and that is what gets encoded.
                        .LogonDate = CType(QSSHPNET.VBDateToHPUnsignedNum(LogonDate), Char())
                        .LogonTime = CType(QSSHPNET.VarToHPUnsignedNum(LogonTime, 8, 0), Char())
                        If MiscFlag20 IsNot Nothing Then
                            .MiscFlag20 = CType(QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20), Char())
                        Else
                            .MiscFlag20 = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If
                    End With
                    ' Fields not assigned above, such as UserId, the expiry, key and sentinel
                    ' fields, AuditId and the last-activity fields, go out with whatever the
                    ' shared record last held.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    With sHPInt
                        If Id IsNot Nothing Then
                            .Id = CType(QSSHPNET.VBStrToHPStr(Id.PadRight(18), 18), Char())
                        Else
                            .Id = CType(QSSHPNET.VBStrToHPStr(Space(18), 18), Char())
                        End If
                        If Ip IsNot Nothing Then
                            .Ip = CType(QSSHPNET.VBStrToHPStr(Ip.PadRight(16), 16), Char())
                        Else
                            .Ip = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        If SessPin IsNot Nothing Then
                            .SessPin = CType(QSSHPNET.VBStrToHPStr(SessPin.PadRight(6), 6), Char())
                        Else
                            .SessPin = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If AppId IsNot Nothing Then
                            .AppId = CType(QSSHPNET.VBStrToHPStr(AppId.PadRight(16), 16), Char())
                        Else
                            .AppId = CType(QSSHPNET.VBStrToHPStr(Space(16), 16), Char())
                        End If
                        ' The HP record keeps LogonDate and LogonTime in 4 characters each, versus
                        ' 8 in QDBI, so this branch uses the COMP encoders instead of the
                        ' unsigned-number ones.
                        .LogonDate = CType(QSSHPNET.VBDateToCOMP(LogonDate), Char())
                        .LogonTime = CType(QSSHPNET.VarToCOMP(LogonTime, 8, 0), Char())
                        If MiscFlag20 IsNot Nothing Then
                            .MiscFlag20 = CType(QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20), Char())
                        Else
                            .MiscFlag20 = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If
                        ' CtlParmsRfu exists only in the HP layout; the QDBI branch never writes
                        ' it.
                        If CtlParmsRfu IsNot Nothing Then
                            .CtlParmsRfu = CType(QSSHPNET.VBStrToHPStr(CtlParmsRfu.PadRight(80), 80), Char())
                        Else
                            .CtlParmsRfu = CType(QSSHPNET.VBStrToHPStr(Space(80), 80), Char())
                        End If
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_SESS_SERVERS
            Try
                ' The constructor guarantees non-null Tag and ExtraData. IsDirty starts False.
                Dim result As New D_SESS_SERVERS(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                ' The QDBI branch never reads CtlParmsRfu, so it stays Nothing in the result; only
                ' the HP branch fills it.
                If sFormat = "QDBI" Then
                    ' The parsed record is stored back into the shared instance, so a later
                    ' AsString in this format starts from these values.
                    sQDBIInt = sQDBIInt.FromString(str)
                    result.Id = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Id))
                    result.Ip = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ip))
                    result.SessPin = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SessPin))
                    result.AppId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AppId))
                    result.LogonDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.LogonDate))
                    ' CInt throws OverflowException for a value outside the Integer range. The
                    ' Catch below turns that into a message box and an ApplicationException.
                    result.LogonTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LogonTime), 0))
                    result.MiscFlag20 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlag20))
                Else
                    ' The HP layout is the default for any format string other than QDBI, so
                    ' callers must pass QDBI to read a QDBI record.
                    sHPInt = sHPInt.FromString(str)
                    result.Id = QSSHPNET.HPStrToVBStr(New String(sHPInt.Id))
                    result.Ip = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ip))
                    result.SessPin = QSSHPNET.HPStrToVBStr(New String(sHPInt.SessPin))
                    result.AppId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AppId))
                    result.LogonDate = QSSHPNET.COMPToVBDate(New String(sHPInt.LogonDate))
                    result.LogonTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.LogonTime), 0))
                    result.MiscFlag20 = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlag20))
                    result.CtlParmsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.CtlParmsRfu))
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' This serializes the current instance through AsString, using the same format-string
        ''' rules.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString builds a new record, so this instance's own fields stay unchanged. The shared
        ''' scratch record is overwritten.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Partial Private Structure HPStruct
            ''' <summary>
            ''' HP layout offsets: Id 0, Ip 18, SessPin 34, AppId 40, LogonDate 56, LogonTime 60,
            ''' MiscFlag20 64, CtlParmsRfu 84. The fields declared here total 164 bytes.
            ''' </summary>
            <VBFixedArray(17), MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend Id As Char()

            <VBFixedArray(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Ip As Char()

            <VBFixedArray(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SessPin As Char()

            <VBFixedArray(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend AppId As Char()

            <VBFixedArray(3), MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LogonDate As Char()       'numerical

            <VBFixedArray(3), MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LogonTime As Char()     'numerical

            <VBFixedArray(19), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend MiscFlag20 As Char()

            <VBFixedArray(79), MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParmsRfu As Char()

            ''' <summary>
            ''' This calls the ByteArrayToString declared in the other part of HPStruct. The output
            ''' has one character per marshalled byte, 164 for the fields declared here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_SESS_SERVERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
    End Structure

End Class
