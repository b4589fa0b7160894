Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

Partial Public Structure M_LIST_MASTER : Implements IMasterfileRetriever
  Partial Private Structure HPStruct
    ''' <summary>
    ''' Serializes the record through unmanaged memory. StructureToPtr lays out the fields at their
    ''' marshalled widths, and the bytes are then copied back. The result has one character per
    ''' byte, so its length equals Marshal.SizeOf of the structure.
    ''' </summary>
    Friend Function AsString() As String


      Try
        Dim Size As Integer = Marshal.SizeOf(Me)
        Dim dummy As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
        Dim i As IntPtr = Marshal.AllocHGlobal(Size)
        Try
          Marshal.StructureToPtr(Me, i, True)
          Marshal.Copy(i, dummy, 0, Size)
        Finally
          Marshal.FreeHGlobal(i)
        End Try
        AsString = ByteArrayToString(dummy)
      Catch ex As Exception
        ' MsgBox is modal, so the ApplicationException is raised only after the dialog is closed.
        ' The original exception survives only as text inside the message.
        MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function
    ''' <summary>
    ''' Builds a record from a string that holds one character per record byte. StringToHGlobalAnsi
    ''' writes ANSI bytes plus a terminating null, and PtrToStructure reads Marshal.SizeOf bytes
    ''' from the start. str must therefore be at least that long for every field to come from it.
    ''' </summary>
    Friend Function FromString(ByVal str As String) As HPStruct

      Try

        Dim thisSize As Integer = Marshal.SizeOf(Me)
        Dim BytePointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(thisSize)))
        ' The result is a new value; Me is not written.
        Dim result As HPStruct = CType(Marshal.PtrToStructure(BytePointer, Me.GetType), HPStruct)
        Marshal.FreeHGlobal(BytePointer)
        FromString = result
      Catch ex As Exception
        MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
    ''' <summary>
    ''' Turns each byte into one character with Chr, so bytes 0 to 127 keep their code. A Nothing
    ''' array gives as many spaces as Marshal.SizeOf(sHPInt).
    ''' </summary>
    Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

      Try

        Dim lenStruct As Integer = Marshal.SizeOf(sHPInt)
        If byteArray Is Nothing Then
          Return (New String(CChar(Space(1)), lenStruct))
        Else
          Dim sb As New StringBuilder
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          Return (sb.ToString)
        End If
      Catch ex As Exception
        MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

      End Try

    End Function
    ''' <summary>
    ''' This is not the inverse of ByteArrayToString. Encoding.Unicode writes UTF-16, two bytes per
    ''' character, so a 9-character string gives 18 bytes.
    ''' </summary>
    Private Shared Function StringToByteArray(ByVal str As String) As Byte()
      ' Copy to a byte array 
      Try
        Return Encoding.Unicode.GetBytes(str)

      Catch ex As Exception
        MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

      End Try
    End Function

  End Structure
  ''' <summary>
  ''' Marshalled image of the QDBI list-master record. Structures default to sequential layout, so
  ''' the declaration order of the fields below is the byte order of the record, and moving a field
  ''' moves its bytes. The widths add up to 81 (3+6+30+8+10×1+8+8+8), which is the total in the
  ''' table, as long as each Char marshals as one byte.
  ''' </summary>
  Private Structure QDBIStruct
    'HP File Code:
    '    90
    'HP Hex File Code:
    '     5A
    'Item No.	Ref	Bytes	DB Name	Format	Description	VALUE(S)	        Default	Help Msg No
    '1	                        1	9	PPLMKEY		Key		
    '	1	3	PPLMDINO	DS-9	DI No.		0 THRU 999	0	5000
    '	4	6	PPLMLIST	DS-6	List No.		0 THRU 999999	0	5001
    '2	        9	30	PPLMNAME	DS-30	List Name			5002
    '3	        39	8	PPLMNAMEABBR	DS-8	List Abbreviated Name			5003
    '4	        47	1	PPLMMISCFLAG1	S9	Flag			0	5004
    '5	        48	1	PPLMMISCFLAG2	S9	Flag			0	5005
    '6	        49	1	PPLMMISCFLAG3	S9	Flag			0	5006
    '7	        50	1	PPLMMISCFLAG4	S9	Flag			0	5007
    '8	        51	1	PPLMMISCFLAG5	S9	Flag			0	5008
    '9	        52	1	PPLMMISCFLAG6	S9	Flag			0	5009
    '10	        53	1	PPLMMISCFLAG7	S9	Flag			0	5010
    '11	        54	1	PPLMMISCFLAG8	S9	Flag			0	5011
    '12	        55	1	PPLMMISCFLAG9	S9	Flag			0	5012
    '13	        56	1	PPLMMISCFLAG10	S9	Flag			0	5013
    '14	        57	8	PPLMAUDITID	DS-8	Last Update User Id			5014
    '15	        65	8	PPLMAUDITDATE	NUMBER	Last Update Date			5015
    '16	        73	8	PPLMAUDITTIME	NUMBER	Last Update Time			5016
    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   1
    ' Item Thru:   16
    ' Total Bytes: 81
    ' HP File Code: 90
    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   1
    ' Item Thru:   1
    ' Total Bytes: 9
    '    1	3	PPLMDINO	       DS-9	      DI No.		0 THRU 999	0	5000

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
    Friend PplmDiNo() As System.Char

    '    1	3	PPLMDINO	       DS-9	      DI No.		0 THRU 999	0	5000
    '    4	6	PPLMLIST         DS-6    	List No.		0 THRU 999999	0	5001

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
    Friend PplmList() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   2
    ' Item Thru:   2
    ' Total Bytes: 30
    '2	        9	30	PPLMNAME	  DS-30	  	      List Name			5002

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
    Friend PplmName() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   3
    ' Item Thru:   3
    ' Total Bytes: 8
    '3	       39	8	PPLMNAMEABBR	DS-8	    	List Abbreviated Name			5003

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
    Friend PplmNameAbbr() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   4
    ' Item Thru:   4
    ' Total Bytes: 1
    '4	        47	1	PPLMMISCFLAG1	S9	            Flag			0	5004

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag1() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   5
    ' Item Thru:   5
    ' Total Bytes: 1
    '5	        48	1	PPLMMISCFLAG2	S9	            Flag			0	5005

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag2() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   6
    ' Item Thru:   6
    ' Total Bytes: 1
    '6	        49	1	PPLMMISCFLAG3	S9	            Flag			0	5006

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag3() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   7
    ' Item Thru:   7
    ' Total Bytes: 1
    '7	        50	1	PPLMMISCFLAG4	S9	            Flag			0	5007

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag4() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   8
    ' Item Thru:   8
    ' Total Bytes: 1
    '8	        51	1	PPLMMISCFLAG5	S9	            Flag			0	5008

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag5() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   9
    ' Item Thru:   9
    ' Total Bytes: 1
    '9	        52	1	PPLMMISCFLAG6	S9	            Flag			0	5009

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag6() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   10
    ' Item Thru:   10
    ' Total Bytes: 1
    '10	        53	1	PPLMMISCFLAG7	S9	            Flag			0	5010

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag7() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   11
    ' Item Thru:   11
    ' Total Bytes: 1
    '11	        54	1	PPLMMISCFLAG8	S9	            Flag			0	5011

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag8() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   12
    ' Item Thru:   12
    ' Total Bytes: 1
    '12	        55	1	PPLMMISCFLAG9	S9	            Flag			0	5012

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag9() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   13
    ' Item Thru:   13
    ' Total Bytes: 1
    '13	        56	1	PPLMMISCFLAG10	S9	            Flag			0	5013

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
    Friend PplmMiscFlag10() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   14
    ' Item Thru:   14
    ' Total Bytes: 8
    '14	        57	8	PPLMAUDITID	DS-8	    	Last Update User Id			5014

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
    Friend PplmAuditId() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   15
    ' Item Thru:   15
    ' Total Bytes: 8
    '15	        65	8	PPLMAUDITDATE	NUMBER	    	Last Update Date			5015

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
    Friend PplmAuditDate() As System.Char

    'Implementing PP-LIST-MASTER (QDBI) 
    ' Item From:   16
    ' Item Thru:   16
    ' Total Bytes: 8
    '16	        73	8	PPLMAUDITTIME	NUMBER	    	Last Update Time			5016

    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
    Friend PplmAuditTime() As System.Char

    ''' <summary>
    ''' Same path as HPStruct.AsString: one character per marshalled byte of this 81-byte layout.
    ''' </summary>
    Friend Function AsString() As String
      Try
        Dim Size As Integer = Marshal.SizeOf(Me)
        Dim dummy As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
        Dim i As IntPtr = Marshal.AllocHGlobal(Size)
        Try
          Marshal.StructureToPtr(Me, i, True)
          Marshal.Copy(i, dummy, 0, Size)
        Finally
          Marshal.FreeHGlobal(i)
        End Try
        AsString = ByteArrayToString(dummy)
      Catch ex As Exception
        MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
    ''' <summary>
    ''' A str shorter than Marshal.SizeOf(Me) characters, one per byte, is first padded with
    ''' spaces. The parsed value is returned and Me is left as it was.
    ''' </summary>
    Friend Function FromString(ByVal str As String) As QDBIStruct
      Try

        Dim thisSize As Integer = Marshal.SizeOf(Me)
        Dim BytePointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(thisSize)))
        Dim result As QDBIStruct = CType(Marshal.PtrToStructure(BytePointer, Me.GetType), QDBIStruct)
        Marshal.FreeHGlobal(BytePointer)
        FromString = result
      Catch ex As Exception
        MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
    Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
      Try
        ' When the array is Nothing, the fallback length comes from sQDBIInt, not from the
        ' caller's array.
        Dim lenStruct As Integer = Marshal.SizeOf(sQDBIInt)
        If byteArray Is Nothing Then
          Return (New String(CChar(Space(1)), lenStruct))
        Else
          Dim sb As New StringBuilder
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          Return (sb.ToString)
        End If
      Catch ex As Exception
        MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

      End Try
    End Function

    ''' <summary>
    ''' UTF-16 output, two bytes per character, unlike the one-byte-per-character strings that
    ''' AsString produces.
    ''' </summary>
    Private Shared Function StringToByteArray(ByVal str As String) As Byte()

      'Copy to a byte array
      Try
        Return Encoding.Unicode.GetBytes(str)

      Catch ex As Exception
        MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

      End Try
    End Function
  End Structure

End Structure
Partial Public Structure M_LOCATION_EXT : Implements IMasterfileRetriever
  ''' <summary>
  ''' Sub New(String) sets these. A default-initialized value holds Nothing in both.
  ''' </summary>
  Public Tag As Object
  Public ExtraData As Dictionary(Of String, Object)

#Region "IsDirty"
  Public IsDirty As Boolean
#End Region 'IsDirty Code
#Region "Public Varaibles -- Automatically Created"
  ''' <summary>
  ''' The QDBI record pads this to 3 characters and the MPE record pads it to 2.
  ''' </summary>
  Public LoeDiNo As String     'size=2
  Public LoeLoNo As String     'size=4
  ''' <summary>
  ''' AsString reads LoeOrgLevel(0) through LoeOrgLevel(4), which is five elements. Sub New(String)
  ''' creates them with ReDim LoeOrgLevel(4), because ReDim takes the upper bound. A
  ''' default-initialized value leaves the array Nothing, and AsString then fails with
  ''' ApplicationException.
  ''' </summary>
  <ArraySize(4)> _
  Public LoeOrgLevel() As String
  Public LoeRfu As String     'size=50
  ''' <summary>
  ''' The QDBI record gives this 8 characters and the MPE record gives it 4.
  ''' </summary>
  Public LoeAuditId As String     'size=4
  Public LoeAuditDate As Date
  Public LoeAuditTime As Integer
#End Region 'Public Variable -- Automatically Created
#Region "Private HPStruct and QDBIStruct -- Automatically Created"
  ''' <summary>
  ''' These two are shared by every M_LOCATION_EXT value. Each AsString call rewrites the same
  ''' instance and then serializes it.
  ''' </summary>
  Private Shared sHPInt As New HPStruct
  Private Shared sQDBIInt As New QDBIStruct

#End Region 'Private HPStruct and QDBIStructure Creation -- Automatically Created
  'NOTE: user-created contstructors will cause problems with the automatically created New() function; do not create a constructor without checking the "New" function to make sure it is "properly" constructing your object
  Sub New(ByVal dummy As String)
    'Below is the constructor, which Visual Studios will create and call "New"
    ReDim LoeOrgLevel(4)
    'Initialize the Tag to an object (if omitted, you will have problems when setting the Tag in calling code)
    Tag = New Object
    ExtraData = New Dictionary(Of String, Object)
  End Sub
  ''' <summary>
  ''' As in AsString, the name is trimmed and upper-cased before the match. "qdbi" or " QDBI"
  ''' returns the QDBI size.
  ''' </summary>
  Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
    If Trim(UCase(DataFormatString)) = "QDBI" Then
      Try

        GetSize = Marshal.SizeOf(sQDBIInt)
      Catch ex As Exception
        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    Else
      Try
        GetSize = Marshal.SizeOf(sHPInt)
      Catch ex As Exception
        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End If

  End Function
  Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
    ' Trimming and upper-casing let " qdbi " select the QDBI branch.
    Dim sDataFormatString As String = Trim(UCase(DataFormatString))

    ' tag (MPE, QDBI)
    If sDataFormatString = "QDBI" Then


      Try
        With sQDBIInt
          ' Nothing becomes three spaces before conversion, so a missing DI number and a blank one
          ' produce the same field.
          If LoeDiNo IsNot Nothing Then .LoeDiNo = TELTANORNetBase.QSSHPNET.InflateString(LoeDiNo.PadRight(3), 3, "0", False) Else .LoeDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
          ' PadRight only widens. A value longer than the width reaches the converter at full
          ' length.
          If LoeLoNo IsNot Nothing Then .LoeLoNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeLoNo.PadRight(4), 4) Else .LoeLoNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(0) IsNot Nothing Then .LoeOrgLevel_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(0).PadRight(4), 4) Else .LoeOrgLevel_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(1) IsNot Nothing Then .LoeOrgLevel_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(1).PadRight(4), 4) Else .LoeOrgLevel_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(2) IsNot Nothing Then .LoeOrgLevel_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(2).PadRight(4), 4) Else .LoeOrgLevel_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(3) IsNot Nothing Then .LoeOrgLevel_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(3).PadRight(4), 4) Else .LoeOrgLevel_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(4) IsNot Nothing Then .LoeOrgLevel_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(4).PadRight(4), 4) Else .LoeOrgLevel_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeRfu IsNot Nothing Then .LoeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeRfu.PadRight(50), 50) Else .LoeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
          If LoeAuditId IsNot Nothing Then .LoeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeAuditId.PadRight(8), 8) Else .LoeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
          ' The date and time go through the unsigned-number converters here and the COMP
          ' converters in the MPE branch, so the two records encode them differently.
          .LoeAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(LoeAuditDate)
          .LoeAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LoeAuditTime, 8, 0)
        End With
        AsString = sQDBIInt.AsString
      Catch ex As Exception
        ' Any failure in the field copies lands here, including a Nothing LoeOrgLevel array.
        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    Else    '' because of the "Trim(UCase(DataFormatString))"; if the len of the string is 0 or different from "QDBI", then it goes to here: the MPE execution
      Try
        With sHPInt
          If LoeDiNo IsNot Nothing Then
            .LoeDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeDiNo.PadRight(2), 2)
          Else
            .LoeDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
          End If
          If LoeLoNo IsNot Nothing Then
            .LoeLoNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeLoNo.PadRight(4), 4)
          Else
            .LoeLoNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          End If
          If LoeOrgLevel(0) IsNot Nothing Then .LoeOrgLevel_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(0).PadRight(4), 4) Else .LoeOrgLevel_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(1) IsNot Nothing Then .LoeOrgLevel_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(1).PadRight(4), 4) Else .LoeOrgLevel_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(2) IsNot Nothing Then .LoeOrgLevel_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(2).PadRight(4), 4) Else .LoeOrgLevel_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(3) IsNot Nothing Then .LoeOrgLevel_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(3).PadRight(4), 4) Else .LoeOrgLevel_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeOrgLevel(4) IsNot Nothing Then .LoeOrgLevel_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeOrgLevel(4).PadRight(4), 4) Else .LoeOrgLevel_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          If LoeRfu IsNot Nothing Then .LoeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeRfu.PadRight(50), 50) Else .LoeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
          ' The audit id is padded to 4 here against 8 in the QDBI branch. The same property feeds
          ' both.
          If LoeAuditId IsNot Nothing Then .LoeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LoeAuditId.PadRight(4), 4) Else .LoeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
          .LoeAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(LoeAuditDate)
          .LoeAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(LoeAuditTime, 8, 0)

        End With
        ' The MPE record is produced through sHPInt, so it shares state with every other caller.
        AsString = sHPInt.AsString
      Catch ex As Exception
        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End If

  End Function

End Structure

End Class
