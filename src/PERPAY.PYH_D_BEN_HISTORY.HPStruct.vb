Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORShared

Partial Public Class PERPAY
  Partial Structure PYH_D_BEN_HISTORY
    Implements IMasterfileRetriever
    'The following attributes of the data elements found in all supported database formats are as follows (the names of these
    'attributes do not implicitly indicate the data contained;  rather they represent kinds of data each may contain and the 
    'manner in which each is used): 
    'Type of Symbol - this signifies the kind of data the element contains (data, pointer, record length, etc.) 
    'Type of Data - this is similar to the type-of-symbol attribute but is used way at a lower level.  Examples of types of 
    'data are integers (signed/unsigned), reals, display forms, bool, etc. 
    'Size of Symbol - this is a derived attribute and indicates how many digits (binary, decimal, etc.) the value contains. 
    'Allowed Values - what values the symbol can contain (mostly obsolete and not reliable) 
    'Value Meaning - how the value may be interpreted 
    'NOTE: This is a long data name, the standard should be 30 and some are 35, 40, 48. 

    'Name       LengthType ValueMeaning 
    '-------------------- ------ ----------------------------------------------- 
    'DBH-DI-SSN          X(2).  Duplicate SSN file designator in which the employee 
    '                           record may exist.  If blank, then the record resides 
    '                           in the primary SSN file and applicable alternate SSN 
    '                           files. 
    'DBH-SSN-0           X(1).  0 = male;  0 = female 
    'DBH-SSN              X(09). Social Security Number;  alphanumeric.  Alpha-SSNs 
    '                           are also referred to as pseudo SSNs and begin with 
    '                           an alpha character.  These pseudo SSNs may be found 
    '                           on the SSN-DI-SSN-CONVERSION-FILE. 
    'DBH-YEAR-NO          9(02). Year number generally associated with General Ledger. 
    '                           See the BUD-YEAR-NO for information related to this 
    '                           element. 
    'DBH-DI-NO            9(02). The two character categorization of BASIS operations 
    '                           within different departments;  one generally associated 
    '                           with payroll, one associated with accounts payable, 
    '                           etc..  Since the numbers may be duplicated among 
    '                           BASIS operating areas, the DI-YR-NO is used to create 
    '                           a unique key. 
    'DBH-YR-NO            9(02). The four-digit combination of the DI-NO and YEAR-NO 
    '                           elements.  This association is unique to most data 
    '                           sets within the entire BASIS database.  See the DI-NO. 
    '                           and YEAR-NO elements. 
    'DBH-WR-NO-KEY        X(08). Occasionally, the WR-NO is logically split into two 
    '                           pieces;  a KEY and ADDTN.  The use of the keys, if 
    '                           a key is used, is dependent upon the file or record 
    '                           being processed. 
    '                           See the WR-NO data element for policy information. 
    'DBH-DIST              X(02). DIST is a subdivision of a DI.  See BUD-DIST for 
    '                           information related to this data element. 
    'DBH-YEAR              X(02). The year of hire (not unique);  if YEAR is followed 
    '                           by another 9(02) field containing YR_-_NO then YEAR 
    '                           is unique.  See the YEAR_-_NO for more information. 
    'DBH-ACCTCLASS         X(40). N/A 
    'DBH-WR-NO             X(08). A generic term depicting the employee's reference 
    '                           number.  The specific unique key is the YR-NO, PL-NO, 
    '                           WR-NO.  This value is assigned the first time an 
    '                           employee is hired and remains constant for the life 
    '                           of the employee. 
    'DBH-PL-SEQ-NO        X(02)  PL-SEQ-NO is an occurrence of an employee's history. 
    '                           It is possible for an employee to possess multiple 
    '                           occurrences of employment history.  If there is only 
    '                           one occurrence of employment history then the PL-SEQ-NO 
    '                           will normally be 00.  It is possible for an employee 
    '                           to be rehired and as a result have two occurrences 
    '                           of history;  these occurrences are normally incremented 
    '                           by one with each rehire.  The purpose of having multiple 
    '                           occurrences of employee history is to allow an employee 
    '                           to have different job classifications (temp to perm 
    '                           teacher, faculty to hourly, faculty to staff, staff 
    '                           to faculty, same department terminations, etc.) 
    '                           without having to duplicate the employee's master 
    '                           file (PYN-EMPLOYEE-MSTR-FILE or PYP-EMPLOYEE-MSTR-FILE 
    '                           on the recorded data.  Every employee will have at 
    '                           least one occurence in the PYR-SENIORITY-FILE.  The 
    '                           PL-SEQ-NO is defaulted to 00 during the $HR Transaction 
    '                           entering process.  It also normally equals 00 for 
    '                           the first occurrence of employment for a given employee. 
    '                           The PL-SEQ-NO is incremented by one with each rehire 
    '                           if transactions have not previously been entered 
    '                           and posted to update the seniority file. 
    'DBH-AC-SEQ-NO        X(02)  AC-SEQ-NO is a sequence number used to further distinguish 
    '                           between corresponding sets of records whose other 
    '                           key values might be identical. 
    'DBH-CLASS-DI-NO      X(02)  See DI-NO.  This is same thing.  This is the level 
    '                           one DI number associated with the level of file which 
    '                           tracks certain events which are pertinent when data 
    '                           fields are not duplicated.  For instance, a seniority 
    '                           file may have multiple instances where the follow 
    '                           data elements occur: YR-NO, PL-NO, WR-NO.  These are 
    '                           key elements.  It would be possible for the value 
    '                           of POSITION to change from A to B to A again.  To 
    '                           ensure the versions of history entered between various 
    '                           events are not misplaced, CLASS-DI-NO, YR-NO, CLASS-NO 
    '                           is the identifier tied to a subset of data.  For 
    '                           instance in the PYR-EMPLOYEE-MSTR-FILE, all actions 
    '                           entered under CLASS-DI-NO, YR-NO, CLASS-NO where YR-NO 
    '                           = 86 and DI-NO = DV will be translated into that 
    '                           an action under class DV, 86, xx w ill update thedata 
    '                           contained within the 86 yearfile (triplet) will be
    '                           updated. 
    'DBH-CLASS-YR-NO      X(02)  See YR-NO.  This is same thing.  See CLASS-DI-NO for 
    '                           more information. 
    'DBH-CLASS-NO         X(02)  See CLASS-DI-NO for more information. 
    'DBH-AUDIT-ID         X(04)  Identifier automatically assigned by the system upon 
    '                           completion of a transaction entry or batch activity. 
    '                           The audit id is entered on the corresponding records 
    '                           of the audit file.  Audit-id's are assigned sequentially 
    '                           and the id with the highest value is associated with 
    '                           the latest update to the data base.  Computer operations, 
    '                           transaction entry, and posting are regimented in 
    '                           the functions each normally perform and in the sequence 
    '                           in which each is performed.  This discipline allows 
    '                           the operator to sequentially code successive transactions 
    '                           for an employee and have all actions for the employee 
    '                           function smoothly as long as the correct sequence 
    '                           is applied.  For example; if an employee is theb 
    '                           target of two hire transactions with forcasted dates 
    '                           of hire, the transactions would be coded in the 
    '                           order in which they are expected to be effectivized. 
    '                           Once the transactions were entered and posted to 
    '                           the data base, the employee information would reflect 
    '                           the last change made.  Not only are the data values 
    '                           overlayed, but the audit process verifies that certain 
    '                           changes can be made to the file.  For example: A 
    '                           terminated employee (in data base status) cannot 
    '                           be demoted until rehired and still maintain data 
    '                           continuity in the file.  Therefore the last transaction 
    '                           posted to the file can be determined by locating 
    '                           the record containing the highest Audit id in this 
    '                           file.  In addition, the relationship between the 
    '                           date of the transaction and the date of entry and 
    '                           other sequencing tests are verified during the audit 
    '                           proccessing. 
    'DBH-AUDIT-DATE       X(04)  Computer assigned date to indicate when last change 
    '                           was made. 
    'DBH-AUDIT-TIME       X(04)  Computer assigned time to indicate when last change 
    '                           was made. 
    'DBH-VD-NO            X(04)  Vendor code;  validated against vendor masterfile. 
    'DBH-BENEFIT-AMT     $9(06)  Change date in YYYYMMDD form. 
    'DBH-GROSS-TYPE       X(02)  GROSS-TYPE 

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure HPStruct
      'CAUTION***This is how OS writes the file****
      'Name       LengthType ValueMeaning 
      '-------------------- ------ ----------------------------------------------- 
      'DBH-DI-SSN          X(2).  Duplicate SSN file designator in which the employee 
      '                           record may exist.  If blank, then the record resides 
      '                           in the primary SSN file and applicable alternate SSN 
      '                           files. 
      'DBH-SSN-0           X(1).  0 = male;  0 = female 
      'DBH-SSN              X(09). Social Security Number;  alphanumeric.  Alpha-SSNs 
      '                           are also referred to as pseudo SSNs and begin with 
      '                           an alpha character.  These pseudo SSNs may be found 
      '                           on the SSN-DI-SSN-CONVERSION-FILE. 
      'DBH-YEAR-NO          9(02). Year number generally associated with General Ledger. 
      '                           See the BUD-YEAR-NO for information related to this 
      '                           element. 
      'DBH-DI-NO            9(02). The two character categorization of BASIS operations 
      '                           within different departments;  one generally associated 
      '                           with payroll, one associated with accounts payable, 
      '                           etc..  Since the numbers may be duplicated among 
      '                           BASIS operating areas, the DI-YR-NO is used to create 
      '                           a unique key. 
      'DBH-YR-NO            9(02). The four-digit combination of the DI-NO and YEAR-NO 
      '                           elements.  This association is unique to most data 
      '                           sets within the entire BASIS database.  See the DI-NO. 
      '                           and YEAR-NO elements. 
      'DBH-WR-NO-KEY        X(08). Occasionally, the WR-NO is logically split into two 
      '                           pieces;  a KEY and ADDTN.  The use of the keys, if 
      '                           a key is used, is dependent upon the file or record 
      '                           being processed. 
      '                           See the WR-NO data element for policy information. 
      'DBH-DIST              X(02). DIST is a subdivision of a DI.  See BUD-DIST for 
      '                           information related to this data element. 
      'DBH-YEAR              X(02). The year of hire (not unique);  if YEAR is followed 
      '                           by another 9(02) field containing YR_-_NO then YEAR 
      '                           is unique.  See the YEAR_-_NO for more information. 
      'DBH-ACCTCLASS         X(40). N/A 
      'DBH-WR-NO             X(08). A generic term depicting the employee's reference 
      '                           number.  The specific unique key is the YR-NO, PL-NO, 
      '                           WR-NO.  This value is assigned the first time an 
      '                           employee is hired and remains constant for the life 
      '                           of the employee. 
      'DBH-PL-SEQ-NO        X(02)  PL-SEQ-NO is an occurrence of an employee's history. 
      '                           It is possible for an employee to possess multiple 
      '                           occurrences of employment history.  If there is only 
      '                           one occurrence of employment history then the PL-SEQ-NO 
      '                           will normally be 00.  It is possible for an employee 
      '                           to be rehired and as a result have two occurrences 
      '                           of history;  these occurrences are normally incremented 
      '                           by one with each rehire.  The purpose of having multiple 
      '                           occurrences of employee history is to allow an employee 
      '                           to have different job classifications (temp to perm 
      '                           teacher, faculty to hourly, faculty to staff, staff 
      '                           to faculty, same department terminations, etc.) 
      '                           without having to duplicate the employee's master 
      '                           file (PYN-EMPLOYEE-MSTR-FILE or PYP-EMPLOYEE-MSTR-FILE 
      '                           on the recorded data.  Every employee will have at 
      '                           least one occurence in the PYR-SENIORITY-FILE.  The 
      '                           PL-SEQ-NO is defaulted to 00 during the $HR Transaction 
      '                           entering process.  It also normally equals 00 for 
      '                           the first occurrence of employment for a given employee. 
      '                           The PL-SEQ-NO is incremented by one with each rehire 
      '                           if transactions have not previously been entered 
      '                           and posted to update the seniority file. 
      'DBH-AC-SEQ-NO        X(02)  AC-SEQ-NO is a sequence number used to further distinguish 
      '                           between corresponding sets of records whose other 
      '                           key values might be identical. 
      'DBH-CLASS-DI-NO      X(02)  See DI-NO.  This is same thing.  This is the level 
      '                           one DI number associated with the level of file which 
      '                           tracks certain events which are pertinent when data 
      '                           fields are not duplicated.  For instance, a seniority 
      '                           file may have multiple instances where the follow 
      '                           data elements occur: YR-NO, PL-NO, WR-NO.  These are 
      '                           key elements.  It would be possible for the value 
      '                           of POSITION to change from A to B to A again.  To 
      '                           ensure the versions of history entered between various 
      '                           events are not misplaced, CLASS-DI-NO, YR-NO, CLASS-NO 
      '                           is the identifier tied to a subset of data.  For 
      '                           instance in the PYR-EMPLOYEE-MSTR-FILE, all actions 
      '                           entered under CLASS-DI-NO, YR-NO, CLASS-NO where YR-NO 
      '                           = 86 and DI-NO = DV will be translated into that 
      '                           an action under class DV, 86, xx w ill update thedata 
      '                           contained within the 86 yearfile (triplet) will be
      '                           updated. 
      'DBH-CLASS-YR-NO      X(02)  See YR-NO.  This is same thing.  See CLASS-DI-NO for 
      '                           more information. 
      'DBH-CLASS-NO         X(02)  See CLASS-DI-NO for more information. 
      'DBH-AUDIT-ID         X(04)  Identifier automatically assigned by the system upon 
      '                           completion of a transaction entry or batch activity. 
      '                           The audit id is entered on the corresponding records 
      '                           of the audit file.  Audit-id's are assigned sequentially 
      '                           and the id with the highest value is associated with 
      '                           the latest update to the data base.  Computer operations, 
      '                           transaction entry, and posting are regimented in 
      '                           the functions each normally perform and in the sequence 
      '                           in which each is performed.  This discipline allows 
      '                           the operator to sequentially code successive transactions 
      '                           for an employee and have all actions for the employee 
      '                           function smoothly as long as the correct sequence 
      '                           is applied.  For example; if an employee is theb 
      '                           target of two hire transactions with forcasted dates 
      '                           of hire, the transactions would be coded in the 
      '                           order in which they are expected to be effectivized. 
      '                           Once the transactions were entered and posted to 
      '                           the data base, the employee information would reflect 
      '                           the last change made.  Not only are the data values 
      '                           overlayed, but the audit process verifies that certain 
      '                           changes can be made to the file.  For example: A 
      '                           terminated employee (in data base status) cannot 
      '                           be demoted until rehired and still maintain data 
      '                           continuity in the file.  Therefore the last transaction 
      '                           posted to the file can be determined by locating 
      '                           the record containing the highest Audit id in this 
      '                           file.  In addition, the relationship between the 
      '                           date of the transaction and the date of entry and 
      '                           other sequencing tests are verified during the audit 
      '                           proccessing. 
      'DBH-AUDIT-DATE       X(04)  Computer assigned date to indicate when last change 
      '                           was made. 
      'DBH-AUDIT-TIME       X(04)  Computer assigned time to indicate when last change 
      '                           was made. 
      'DBH-VD-NO            X(04)  Vendor code;  validated against vendor masterfile. 
      'DBH-BENEFIT-AMT     $9(06)  Change date in YYYYMMDD form. 
      'DBH-GROSS-TYPE       X(02)  GROSS-TYPE 
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhDiSsn() As Char               'X(02)
      ''' <summary>
      ''' Each Char array is marshaled inline as SizeConst characters. Because the layout uses
      ''' CharSet.Ansi, each character takes one byte. The record width is therefore the sum of the
      ''' SizeConst values: 2+1+9+2+2+2+8+2+2+40+8+2+2+2+2+2+4+4+4+4+4+2+48 = 158 bytes. Widths come
      ''' from SizeConst, not from the picture text in the trailing comments. Every element is one
      ''' byte wide, so no padding appears even though Pack is not set.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DbhSsn0() As Char                'X(01)
      ''' <summary>
      ''' Field order is byte order in the stored record. Inserting, removing, reordering or
      ''' resizing any field shifts every later field and changes the 158-byte total. Offsets are
      ''' DbhDiSsn 0, DbhSsn0 2, DbhSsn 3, DbhYearNo 12, DbhDiNo 14 and DbhYrNo 16.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DbhSsn() As Char                 'X(09)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhYearNo() As Char              '9(02).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhDiNo() As Char                '9(02).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhYrNo() As Char                '9(02).
      ''' <summary>
      ''' Offsets continue as DbhWrNoKey 18, DbhDist 26, DbhYear 28, DbhAcctclass 30 (40 wide,
      ''' ending at 69) and DbhWrNo 70.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhWrNoKey() As Char             'X(08).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhDist() As Char                'X(02).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhYear() As Char                'X(02).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend DbhAcctclass() As Char          'X(40).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhWrNo() As Char                'X(08).
      ''' <summary>
      ''' Offsets are DbhPlSeqNo 78, DbhAcSeqNo 80, DbhClassDiNo 82, DbhClassYrNo 84 and DbhClassNo
      ''' 86.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhPlSeqNo() As Char             'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhAcSeqNo() As Char             'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhClassDiNo() As Char           'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhClassYrNo() As Char           'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhClassNo() As Char             'X(02)
      ''' <summary>
      ''' Offsets are DbhAuditId 88, DbhAuditDate 92, DbhAuditTime 96, DbhVdNo 100, DbhBenefitAmt
      ''' 104 and DbhGrossType 108.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhAuditId() As Char             'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhAuditDate() As Char           'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhAuditTime() As Char           'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhVdNo() As Char                'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhBenefitAmt() As Char          '$9(06)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhGrossType() As Char           'X(02)
      ''' <summary>
      ''' This trailing 48-character field fills offsets 110 through 157 and brings the record to
      ''' 158 bytes. Shrinking or dropping it changes the size every caller sees.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)> Friend DbhRfu50() As Char              'X(48)

      ''' <summary>
      ''' Returns the record as a string with one character per record byte, so the result is always
      ''' exactly Marshal.SizeOf(Me) characters long. Any failure is shown in a message box and
      ''' rethrown as ApplicationException.
      ''' </summary>
      Friend Function AsString() As String
        Try
          'Marshal data from a managed object to an unmanaged block of memory.

          Dim iLen As Integer = Marshal.SizeOf(Me)
          ' The managed array is sized to the same byte count as the unmanaged buffer, so
          ' Marshal.Copy fills it exactly with nothing left over.
          Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
          Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
          ' StructureToPtr converts each Char to a byte in the system ANSI code page. A character
          ' with no mapping in that page does not survive the round trip. Each array must hold at
          ' least its SizeConst elements; a shorter array makes the marshaler throw.
          Try
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, iLen)
            ' The buffer is released only after Marshal.Copy has taken its bytes into arr. Freeing
            ' it earlier would copy from released memory.
          Finally
            Marshal.FreeHGlobal(ptr)
          End Try
          ' Each byte becomes one character, so offsets in the returned string equal the byte
          ' offsets listed on the fields.
          Return ByteArrayToString(arr)
        Catch ex As Exception
          ' MsgBox is modal and blocks this thread until the user dismisses it. The exception is
          ' raised only after that.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          ' Callers always receive ApplicationException here. The original exception is not set as
          ' InnerException, so its type and details survive only as text inside the message.
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Me supplies only its type and size and is not changed. The parsed record is returned as a
      ''' new value, so callers must use the return value.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim iLen As Integer = Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi writes the string as ANSI bytes followed by a terminating null.
          ' A shorter str is first padded with spaces to the record length (158 here), because
          ' the next step reads that many bytes from the buffer. Characters past the record
          ' length are ignored.
          Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
          Dim strTemp As New HPStruct
          ' PtrToStructure reads Marshal.SizeOf bytes in field order and builds new managed Char
          ' arrays of each field's SizeConst length. For example, bytes 3 through 11 become
          ' DbhSsn.
          strTemp = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
          ' The returned structure holds its own managed arrays, so the unmanaged buffer is not
          ' referenced after this point and can be freed.
          Marshal.FreeHGlobal(ptr)
          Return strTemp
        Catch ex As Exception
          ' Same pattern as AsString. The modal box appears first, then ApplicationException
          ' carries the original message and stack trace as text.
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Turns marshaled record bytes into a string with exactly one character per byte, with no
      ''' trimming at null bytes.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' The record length comes from the shared sHPInt instance. Marshal.SizeOf depends only
          ' on the layout, not on the field contents.
          Dim iLen As Integer = Marshal.SizeOf(sHPInt)
          ' When given Nothing, this returns a blank record: iLen spaces, the same width as a
          ' marshaled record.
          If byteArray Is Nothing Then
            Return New String(CChar(Space(1)), iLen)
          End If
          Dim str As String = ""
          ' Chr maps bytes 0–127 to ASCII. Bytes 128–255 are read through the current culture's
          ' ANSI code page. A zero byte becomes Chr(0) and stays embedded in the string.
          For Each bChar As Byte In byteArray
            str &= Chr(bChar).ToString
          Next
          Return (str)
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Produces UTF-16 little-endian bytes with no byte-order mark, two bytes per character. For
      ''' example, "AB" gives 41 00 42 00, and a 158-character record string gives 316 bytes. That
      ''' is not the one-byte-per-character layout that AsString and FromString work with. A Nothing
      ''' argument makes GetBytes throw, and that is rethrown as ApplicationException.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Return New UnicodeEncoding().GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

    End Structure

    ''' <summary>
    ''' Pack:=1 with one-byte ANSI characters gives no padding. The width is
    ''' 3+9+4+8+50+2+2+2+8+8+8+4+8+2 = 118 bytes. Several fields share names with the other layout
    ''' but differ in width (DbhAcctclass is 50 here and 40 there; DbhAuditId is 8 here and 4
    ''' there). A string from one layout must therefore never be parsed with the other.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> Private Structure QDBIStruct
      'CAUTION***This is how OS writes the file****
      'Name       LengthType ValueMeaning 
      '-------------------- ------ ----------------------------------------------- 
      'DBH-DI-SSN          X(2).  Duplicate SSN file designator in which the employee 
      '                           record may exist.  If blank, then the record resides 
      '                           in the primary SSN file and applicable alternate SSN 
      '                           files. 
      'DBH-SSN-0           X(1).  0 = male;  0 = female 
      'DBH-SSN              X(09). Social Security Number;  alphanumeric.  Alpha-SSNs 
      '                           are also referred to as pseudo SSNs and begin with 
      '                           an alpha character.  These pseudo SSNs may be found 
      '                           on the SSN-DI-SSN-CONVERSION-FILE. 
      'DBH-YEAR-NO          9(02). Year number generally associated with General Ledger. 
      '                           See the BUD-YEAR-NO for information related to this 
      '                           element. 
      'DBH-DI-NO            9(02). The two character categorization of BASIS operations 
      '                           within different departments;  one generally associated 
      '                           with payroll, one associated with accounts payable, 
      '                           etc..  Since the numbers may be duplicated among 
      '                           BASIS operating areas, the DI-YR-NO is used to create 
      '                           a unique key. 
      'DBH-YR-NO            9(02). The four-digit combination of the DI-NO and YEAR-NO 
      '                           elements.  This association is unique to most data 
      '                           sets within the entire BASIS database.  See the DI-NO. 
      '                           and YEAR-NO elements. 
      'DBH-WR-NO-KEY        X(08). Occasionally, the WR-NO is logically split into two 
      '                           pieces;  a KEY and ADDTN.  The use of the keys, if 
      '                           a key is used, is dependent upon the file or record 
      '                           being processed. 
      '                           See the WR-NO data element for policy information. 
      'DBH-DIST              X(02). DIST is a subdivision of a DI.  See BUD-DIST for 
      '                           information related to this data element. 
      'DBH-YEAR              X(02). The year of hire (not unique);  if YEAR is followed 
      '                           by another 9(02) field containing YR_-_NO then YEAR 
      '                           is unique.  See the YEAR_-_NO for more information. 
      'DBH-ACCTCLASS         X(40). N/A 
      'DBH-WR-NO             X(08). A generic term depicting the employee's reference 
      '                           number.  The specific unique key is the YR-NO, PL-NO, 
      '                           WR-NO.  This value is assigned the first time an 
      '                           employee is hired and remains constant for the life 
      '                           of the employee. 
      'DBH-PL-SEQ-NO        X(02)  PL-SEQ-NO is an occurrence of an employee's history. 
      '                           It is possible for an employee to possess multiple 
      '                           occurrences of employment history.  If there is only 
      '                           one occurrence of employment history then the PL-SEQ-NO 
      '                           will normally be 00.  It is possible for an employee 
      '                           to be rehired and as a result have two occurrences 
      '                           of history;  these occurrences are normally incremented 
      '                           by one with each rehire.  The purpose of having multiple 
      '                           occurrences of employee history is to allow an employee 
      '                           to have different job classifications (temp to perm 
      '                           teacher, faculty to hourly, faculty to staff, staff 
      '                           to faculty, same department terminations, etc.) 
      '                           without having to duplicate the employee's master 
      '                           file (PYN-EMPLOYEE-MSTR-FILE or PYP-EMPLOYEE-MSTR-FILE 
      '                           on the recorded data.  Every employee will have at 
      '                           least one occurence in the PYR-SENIORITY-FILE.  The 
      '                           PL-SEQ-NO is defaulted to 00 during the $HR Transaction 
      '                           entering process.  It also normally equals 00 for 
      '                           the first occurrence of employment for a given employee. 
      '                           The PL-SEQ-NO is incremented by one with each rehire 
      '                           if transactions have not previously been entered 
      '                           and posted to update the seniority file. 
      'DBH-AC-SEQ-NO        X(02)  AC-SEQ-NO is a sequence number used to further distinguish 
      '                           between corresponding sets of records whose other 
      '                           key values might be identical. 
      'DBH-CLASS-DI-NO      X(02)  See DI-NO.  This is same thing.  This is the level 
      '                           one DI number associated with the level of file which 
      '                           tracks certain events which are pertinent when data 
      '                           fields are not duplicated.  For instance, a seniority 
      '                           file may have multiple instances where the follow 
      '                           data elements occur: YR-NO, PL-NO, WR-NO.  These are 
      '                           key elements.  It would be possible for the value 
      '                           of POSITION to change from A to B to A again.  To 
      '                           ensure the versions of history entered between various 
      '                           events are not misplaced, CLASS-DI-NO, YR-NO, CLASS-NO 
      '                           is the identifier tied to a subset of data.  For 
      '                           instance in the PYR-EMPLOYEE-MSTR-FILE, all actions 
      '                           entered under CLASS-DI-NO, YR-NO, CLASS-NO where YR-NO 
      '                           = 86 and DI-NO = DV will be translated into that 
      '                           an action under class DV, 86, xx w ill update thedata 
      '                           contained within the 86 yearfile (triplet) will be
      '                           updated. 
      'DBH-CLASS-YR-NO      X(02)  See YR-NO.  This is same thing.  See CLASS-DI-NO for 
      '                           more information. 
      'DBH-CLASS-NO         X(02)  See CLASS-DI-NO for more information. 
      'DBH-AUDIT-ID         X(04)  Identifier automatically assigned by the system upon 
      '                           completion of a transaction entry or batch activity. 
      '                           The audit id is entered on the corresponding records 
      '                           of the audit file.  Audit-id's are assigned sequentially 
      '                           and the id with the highest value is associated with 
      '                           the latest update to the data base.  Computer operations, 
      '                           transaction entry, and posting are regimented in 
      '                           the functions each normally perform and in the sequence 
      '                           in which each is performed.  This discipline allows 
      '                           the operator to sequentially code successive transactions 
      '                           for an employee and have all actions for the employee 
      '                           function smoothly as long as the correct sequence 
      '                           is applied.  For example; if an employee is theb 
      '                           target of two hire transactions with forcasted dates 
      '                           of hire, the transactions would be coded in the 
      '                           order in which they are expected to be effectivized. 
      '                           Once the transactions were entered and posted to 
      '                           the data base, the employee information would reflect 
      '                           the last change made.  Not only are the data values 
      '                           overlayed, but the audit process verifies that certain 
      '                           changes can be made to the file.  For example: A 
      '                           terminated employee (in data base status) cannot 
      '                           be demoted until rehired and still maintain data 
      '                           continuity in the file.  Therefore the last transaction 
      '                           posted to the file can be determined by locating 
      '                           the record containing the highest Audit id in this 
      '                           file.  In addition, the relationship between the 
      '                           date of the transaction and the date of entry and 
      '                           other sequencing tests are verified during the audit 
      '                           proccessing. 
      'DBH-AUDIT-DATE       X(04)  Computer assigned date to indicate when last change 
      '                           was made. 
      'DBH-AUDIT-TIME       X(04)  Computer assigned time to indicate when last change 
      '                           was made. 
      'DBH-VD-NO            X(04)  Vendor code;  validated against vendor masterfile. 
      'DBH-BENEFIT-AMT     $9(06)  Change date in YYYYMMDD form. 
      'DBH-GROSS-TYPE       X(02)  GROSS-TYPE 
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DbhDiSsn() As Char              'X(02)
      ''' <summary>
      ''' Offsets are DbhDiSsn 0 (3 wide), DbhSsn 3, DbhYearNo 12 (4 wide) and DbhWrNoKey 16. The
      ''' order of the fields is the order of the bytes, and changing any width shifts everything
      ''' after it.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DbhSsn() As Char                'X(09)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhYearNo() As Char             '9(02).
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhWrNoKey() As Char            'X(08).
      ''' <summary>
      ''' This field starts at offset 24 and spans 50 bytes, ending at 73. Its width follows
      ''' SizeConst, not the X(40) in the trailing comment.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend DbhAcctclass() As Char         'X(40).
      ''' <summary>
      ''' Offsets are DbhPlSeqNo 74, DbhAcSeqNo 76 and DbhClassNo 78.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhPlSeqNo() As Char            'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhAcSeqNo() As Char            'X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhClassNo() As Char            'X(02)
      ''' <summary>
      ''' Offsets are DbhAuditId 80, DbhAuditDate 88, DbhAuditTime 96, DbhVdNo 104, DbhBenefitAmt
      ''' 108 and DbhGrossType 116, which ends the 118-byte record.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhAuditId() As Char            'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhAuditDate() As Char          'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhAuditTime() As Char          'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DbhVdNo() As Char               'X(04)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DbhBenefitAmt() As Char         '$9(06)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DbhGrossType() As Char          'X(02)

      ''' <summary>
      ''' Returns this layout as a string of exactly Marshal.SizeOf(Me) characters, one per byte,
      ''' under the same ANSI conversion rules as the other layout. The result is 118 characters,
      ''' not 158.
      ''' </summary>
      Friend Function AsString() As String
        Try
          'Marshal data from a managed object to an unmanaged block of memory.

          Dim iLen As Integer = Marshal.SizeOf(Me)
          Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
          Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
          ' Each array must hold at least its SizeConst elements for StructureToPtr to marshal it.
          ' Characters outside the system ANSI code page do not round-trip.
          Try
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, iLen)
            ' The buffer is freed after its bytes are copied into arr, or when marshalling throws.
          Finally
            Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(arr)
        Catch ex As Exception
          ' The message box blocks until dismissed. The ApplicationException that follows carries
          ' the original error only as text.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Me provides only the type. The parsed value is returned as a new QDBIStruct and Me is left
      ''' unchanged.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim iLen As Integer = Marshal.SizeOf(Me)

          ' A shorter str is first padded with spaces to 118 characters, because PtrToStructure
          ' reads the full record width from this buffer. Extra characters are ignored.
          Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
          Dim strTemp As New QDBIStruct
          strTemp = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
          ' PtrToStructure has already built managed copies of every field, so freeing the buffer
          ' here does not affect strTemp.
          Marshal.FreeHGlobal(ptr)
          Return strTemp
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Maps each byte to one character so that string offsets match the QDBI byte offsets.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' The width comes from the shared sQDBIInt instance, so a Nothing input yields a blank
          ' record of the QDBI width rather than the HP width.
          Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            Return New String(CChar(Space(1)), iLen)
          End If
          Dim str As String = ""
          For Each bChar As Byte In byteArray
            ' Bytes 128–255 are converted through the current culture's ANSI code page, and null
            ' bytes are kept as Chr(0).
            str &= Chr(bChar).ToString
          Next
          Return (str)
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          ' Returns two bytes per character in UTF-16 little-endian with no byte-order mark. For
          ' example, a 118-character string gives 236 bytes, twice the marshaled record width.
          Return New UnicodeEncoding().GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_BEN_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure
  End Structure
End Class
