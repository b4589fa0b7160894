Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Math
Imports System.Object
Imports System.Runtime.InteropServices
Imports System.String
Imports System.Text
Imports System.Web.HttpUtility
Imports System.Xml.XPath
Partial Public Class RETSYS

#Region " Structure D_PERS_RATES"

'Comment:  PERSONNEL RATES FILE

Partial Public Structure D_PERS_RATES
  Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " MARSHALLED STRUCTURE FOR QDB I/O"

  ''' <summary>
  ''' Sequential layout with ANSI chars makes each Char one byte, so the field order and SizeConst
  ''' values set the displacements shown and the 259-byte total (last field at 251, 8 long).
  ''' Reordering or resizing any field shifts every later field and changes the record size.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
  Private Structure QDBIStruct  'Length[259]

#Region " Properties and Methods "

#Region " Members "
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
    Friend DprDiNo() As Char                     ' Displacement[0]     Length[3]    'DIVISION NUMBER
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
    Friend DprRateId() As Char                   ' Displacement[3]     Length[4]    'RATE ID
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
    Friend DprRateIdType() As Char               ' Displacement[7]     Length[2]    'RATE ID TYPE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprBeginDate() As Char                ' Displacement[9]     Length[8]    'BEGIN DATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprEndDate() As Char                  ' Displacement[17]    Length[8]    'END DATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprEeRate() As Char                   ' Displacement[25]    Length[8]    'EE RATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprEeDeduct() As Char                 ' Displacement[33]    Length[8]    'EE DEDUCT
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprEeMin() As Char                    ' Displacement[41]    Length[8]    'EE MINIMUM
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprEeMinFactor() As Char              ' Displacement[49]    Length[8]    'EE MINIMUM FACTOR
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprSurvBenRate() As Char              ' Displacement[57]    Length[8]    'SURVIVOR BENEFIT RATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprErRate() As Char                   ' Displacement[65]    Length[8]    'ER RATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
    Friend DprMaxRateType_1() As Char            ' Displacement[73]    Length[2]    'MAXIMUM RATE TYPE (1 THRU 3)
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
    Friend DprMaxRateType_2() As Char            ' Displacement[75]    Length[2]    'MAXIMUM RATE TYPE (1 THRU 3)
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
    Friend DprMaxRateType_3() As Char            ' Displacement[77]    Length[2]    'MAXIMUM RATE TYPE (1 THRU 3)
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprMaxAmount_1() As Char              ' Displacement[79]    Length[8]    'MAXIMUM AMOUNT 1 THRU 3
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprMaxAmount_2() As Char              ' Displacement[87]    Length[8]    'MAXIMUM AMOUNT 1 THRU 3
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprMaxAmount_3() As Char              ' Displacement[95]    Length[8]    'MAXIMUM AMOUNT 1 THRU 3
    ''' <summary>
    ''' These 36 reserved bytes fill 103 through 138, which keeps the revenue limit rates at 139 and
    ''' 147.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=36)> _
    Friend DprRfuX36() As Char                   ' Displacement[103]   Length[36]   'RESERVED
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRevLimitRate() As Char             ' Displacement[139]   Length[8]    'REVENUE LIMIT RATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRevLimitRedRate() As Char          ' Displacement[147]   Length[8]    'REVENUE LIMIT REDUCTION RATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuRates_1() As Char               ' Displacement[155]   Length[8]    'RESERVED RATES
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuRates_2() As Char               ' Displacement[163]   Length[8]    'RESERVED RATES
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuRates_3() As Char               ' Displacement[171]   Length[8]    'RESERVED RATES
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuRates_4() As Char               ' Displacement[179]   Length[8]    'RESERVED RATES
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_1() As Char             ' Displacement[187]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_2() As Char             ' Displacement[195]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_3() As Char             ' Displacement[203]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_4() As Char             ' Displacement[211]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_5() As Char             ' Displacement[219]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprRfuAmounts_6() As Char             ' Displacement[227]   Length[8]    'RESERVED AMOUNTS
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprAuditId() As Char                  ' Displacement[235]   Length[8]    'AUDIT ID
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprAuditDate() As Char                ' Displacement[243]   Length[8]    'AUDIT DATE
    <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
    Friend DprAuditTime() As Char                ' Displacement[251]   Length[8]    'AUDIT TIME
#End Region ' Members 

#Region " Constructor "

#End Region ' Constructor


#Region " member functions "

    ''' <summary>
    ''' For QDB, return as a string of characters.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function AsString() As String

      Try
        'Marshall size for QDB is 259 (need to have buffer size of 259).
        Dim Len As Integer = Marshal.SizeOf(Me)
        Dim mbuf(0 To Marshal.SizeOf(Me) - 1) As Byte
        Dim ptr As IntPtr = Marshal.AllocHGlobal(Len)
        Try
          Marshal.StructureToPtr(Me, ptr, True)
          ' The record's bytes come back in field order, so byte N of the result is displacement N
          ' of the record.
          Marshal.Copy(ptr, mbuf, 0, Len)
        Finally
          Marshal.FreeHGlobal(ptr)
        End Try
        Return ByteArrayToString(mbuf)
      Catch ex As Exception
        ' After the dialog, callers always see an ApplicationException whatever failed. The first
        ' error's message and stack trace go along only as text.
        MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function 'AsString

    ''' <summary>
    ''' For QDB, return structure from string of characters.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function FromString(ByVal [str] As String) As QDBIStruct

      Try
        Dim size As Integer = Marshal.SizeOf(Me)
        ' The string is written out as ANSI bytes, one per character, and PtrToStructure then
        ' reads 259 bytes from that buffer. A shorter string is first padded with spaces to one
        ' full record of 259 characters.
        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If([str] Is Nothing, [str], [str].PadRight(size)))
        '
        Dim boxed As Object = Marshal.PtrToStructure(ptr, Me.GetType())
        Dim [data] As QDBIStruct = If(boxed Is Nothing, New QDBIStruct(), CType(boxed, QDBIStruct))
        '
        Marshal.FreeHGlobal(ptr)
        Return [data]
      Catch ex As Exception
        MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function 'FromString

    ' pack
    Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

      Try
        Dim LenStruct As Integer = Marshal.SizeOf(sQDBIInt)
        Dim mStr As String
        ' A null array gives a record-length string of blanks, sized from sQDBIInt, instead of an
        ' empty string.
        If byteArray Is Nothing Then Return New String(Space(1), LenStruct)

        mStr = ""
        For Each bytex As Byte In byteArray
          ' Chr maps each byte to a character through the current ANSI code page. FromString reads
          ' through the ANSI conversion as well, so a round trip keeps the text only while both
          ' use the same code page.
          mStr = mStr & Chr(bytex).ToString
        Next

        Return mStr
      Catch ex As Exception
        MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function ' ByteArrayToString

    ' unpack
    Private Shared Function StringToByteArray(ByVal str As String) As Byte()

      Try
        ' UnicodeEncoding gives UTF-16 little-endian, two bytes per character. For example, 259
        ' characters become 518 bytes, which is not the one-byte-per-character record layout.
        Return New UnicodeEncoding().GetBytes([str])
      Catch ex As Exception
        MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function 'StringToByteArray

#End Region ' member functions

#End Region ' Properties and Methods

  End Structure 'QDBIStruct

#End Region ' MARSHALLED STRUCTURE FOR QDB I/O

End Structure 'D_PERS_RATES

#End Region ' Structure D_PERS_RATES 
#Region " Structure D_PERS_RATES_GRP"

'Comment:  PERSONNEL RATES FILE

Partial Public Structure D_PERS_RATES_GRP
  Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Members "
  Public Tag As Object
  Public ExtraData As Dictionary(Of String, Object)
  Public IsDirty As Boolean
  Public DprgDiNo As String
  Public DprgGroup As String
  Public DprgDistNo As String
  Public DprgGroupNo As String
  Public DprgRateId As String
  Public DprgRateIdType As String
  Public DprgBeginDate As Date
  Public DprgEndDate As Date
  Public DprgEeRate As Object
  Public DprgEeDeduct As Double
  Public DprgEeMin As Double
  Public DprgEeMinFactor As Object
  Public DprgSurvBenRate As Double
  Public DprgErRate As Object
  <VBFixedArray(2), ArraySize(2)> _
  Public DprgMaxRateType() As String
  <VBFixedArray(2), ArraySize(2)> _
  Public DprgMaxAmount() As Double
  Public DprgRfuX36 As String
  Public DprgRevLimitRate As Object
  Public DprgRevLimitRedRate As Object
  <VBFixedArray(3), ArraySize(3)> _
  Public DprgRfuRates() As Object
  <VBFixedArray(5), ArraySize(5)> _
  Public DprgRfuAmounts() As Double
  Public DprgAuditId As String
  Public DprgAuditDate As Date
  Public DprgAuditTime As Integer

  ''' <summary>
  ''' These shared instances give Marshal.SizeOf a value to measure each layout from.
  ''' </summary>
  Private Shared sHPInt As HPStruct = New HPStruct()
  Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
#End Region ' Members

#Region " Constructor "

  ''' <summary>
  ''' A structure cannot declare a parameterless constructor, so the argument only picks this
  ''' overload. A default instance leaves Tag, ExtraData and all four arrays as Nothing.
  ''' </summary>
  Public Sub New(ByVal dummy As String)
    Tag = New Object()
    ExtraData = New Dictionary(Of String, Object)()
    ' ReDim takes the upper bound, so (2) gives three elements, one for each MAXIMUM RATE TYPE and
    ' MAXIMUM AMOUNT field in the record.
    ReDim DprgMaxRateType(2)
    ReDim DprgMaxAmount(2)
    ' An upper bound of 3 gives four elements, matching DprRfuRates_1 through _4.
    ReDim DprgRfuRates(3)
    ' An upper bound of 5 gives six elements, matching DprRfuAmounts_1 through _6.
    ReDim DprgRfuAmounts(5)
  End Sub

#End Region ' Constructor

#Region " member functions "

  Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

    ' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDB layout,
    ' which is 259 bytes. Any other value, including Nothing, returns the HP layout size.
    If Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.UCase(DataFormatString)) = "QDBI" Then
      Try
        Return Marshal.SizeOf(sQDBIInt)
      Catch ex As Exception
        MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    Else
      Try
        Return Marshal.SizeOf(sHPInt)
      Catch ex As Exception
        MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_RATES_GRP.  " _
         & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End If

  End Function 'GetSize

#End Region ' member functions


#Region " MARSHALLED STRUCTURE FOR HP I/O"


#End Region ' MARSHALLED STRUCTURE FOR HP I/O


#Region " MARSHALLED STRUCTURE FOR QDB I/O"

#End Region ' MARSHALLED STRUCTURE FOR QDB I/O

End Structure 'D_PERS_RATES_GRP

#End Region ' Structure D_PERS_RATES_GRP 
End Class
