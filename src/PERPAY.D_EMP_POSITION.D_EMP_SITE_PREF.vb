Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.DBUtil
Imports LorroZo.TELTANORGlobalConstants
Imports LorroZo.TELTANORGlobalParameters

Partial Public Class PERPAY

#Region "Stage 1 Brute Generation"
    '''<summary> Structure <c>D_EMP_POSITION</c>, a part of the class <c>PERPAY</c>. </summary>
    '''<remarks> Represents a row in table <c>EMPPOSITION</c> in database <c>D_EMP_POSITION</c>. 
    ''' Key columns are <list type=" "><listheader><term>NAME</term><description>DESCRIPTION</description></listheader><item><term>DISSN</term><description></description></item><item><term>SSN</term><description></description></item><item><term>POSITION</term><description></description></item><item><term>FROMDATE</term><description></description></item></list>. 
    ''' </remarks>
    Partial Public Structure D_EMP_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Structure Fields"
#End Region

#Region "Retrieve / Start"
#End Region

#Region "Retrieve / Next"
#End Region

        Partial Private Structure QDBIStruct

            '''<remarks> Converts a string to a byte array - used in CDS and RDS. </remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Encoding.Unicode is UTF-16 little-endian with two bytes per character, so
                    ' "AB" gives the bytes 41 00 42 00. A Nothing argument makes GetBytes throw,
                    ' and that exception lands in the handler below.
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    ' The message box is modal and is shown before the throw, so the caller sees
                    ' the exception only after the user closes the box. The new
                    ' ApplicationException carries the original message and stack trace as text,
                    ' but not the original exception object.
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_POSITION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_POSITION" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    '''<summary> Structure <c>D_EMP_SITE_PREF</c>, a part of the class <c>PERPAY</c>. </summary>
    '''<remarks> Represents a row in table <c>EMPSITEPREF</c> in database <c>D_EMP_SITE_PREF</c>. 
    ''' Key columns are <list type=" "><listheader><term>NAME</term><description>DESCRIPTION</description></listheader><item><term>DISSN</term><description></description></item><item><term>SSN</term><description></description></item><item><term>DIST</term><description></description></item><item><term>SITE</term><description></description></item></list>. 
    ''' Columns with transformations are <list type=" "><listheader><term>NAME</term><description>DBVIEWS</description></listheader><item><term>DISSN</term><description>D_EMP_SITE_PREF.DiSsn</description></item><item><term>DIST</term><description>D_EMP_SITE_PREF.DiSsn</description></item></list>. 
    ''' </remarks>
    Partial Public Structure D_EMP_SITE_PREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structure Fields"

        '''<summary> An extra tag which may be used to store any data the developer wishes. </summary>
        Public Tag As Object

        '''<summary> Additional data storage individual designed by the developer as needed. </summary>
        Public ExtraData As Generic.Dictionary(Of String, Object)

        '''<summary> Indicates whether the record has been changed. </summary>
        Public IsDirty As Boolean

        '''<summary> Column <c>DISSN</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>DISSN</c>:<br />
        ''' DiSsn
        ''' </b></p>
        ''' Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 2            </c><br />
        ''' Default value: <c> 00           </c><br />
        ''' </remarks>
        Public DiSsn As String

        '''<summary> Column <c>SSN0</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>SSN0</c>:<br />
        ''' First digit of Ssn
        ''' </b></p>
        ''' Data type:     <c> smallint         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 1            </c><br />
        ''' Default value: <c> 0           </c><br />
        ''' </remarks>
        Public Ssn0 As Int32

        '''<summary> Column <c>SSN</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>SSN</c>:<br />
        ''' SSN - Social Security Number
        ''' </b></p>
        ''' Data type:     <c> int         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 9            </c><br />
        ''' Default value: <c> 0           </c><br />
        ''' </remarks>
        Public Ssn As Int32

        '''<summary> Column <c>DIST</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>DIST</c>:<br />
        ''' Distribution Code
        ''' </b></p>
        ''' Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 2            </c><br />
        ''' Computation:   <c> DiSsn             </c><br />
        ''' </remarks>
        Public Dist As String

        '''<summary> Column <c>SITE</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>SITE</c>:<br />
        ''' Site
        ''' </b></p>
        ''' Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 4            </c><br />
        ''' Default value: <c>             </c><br />
        ''' </remarks>
        Public Site As String

        '''<summary> Column <c>RATING</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>RATING</c>:<br />
        ''' Employee's eval rating for a disability
        ''' </b></p>
        ''' Data type:     <c> int         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 2            </c><br />
        ''' Default value: <c> 55           </c><br />
        ''' </remarks>
        Public Rating As Int32

        '''<summary> Column <c>DATESTAMP</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>DATESTAMP</c>:<br />
        ''' Last Update to this record
        ''' </b></p>
        ''' Data type:     <c> datetime         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 4            </c><br />
        ''' </remarks>
        Public DateStamp As DateTime

        '''<summary> Column <c>EXCLUDEFLAG</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>EXCLUDEFLAG</c>:<br />
        ''' Process in pay or not - Process or Exclude Flag
        ''' 1 = Exclude 0 = Process
        ''' </b></p>
        ''' Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 1            </c><br />
        ''' Default value: <c> 0           </c><br />
        ''' </remarks>
        Public ExcludeFlag As String

        '''<summary> Column <c>RFU</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 1            </c><br />
        ''' </remarks>
        Public Rfu As String

        '''<summary> Column <c>AUDITID</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>AUDITID</c>:<br />
        ''' AuditId - Who did it
        ''' </b></p>
        ''' Data type:     <c> char         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 4            </c><br />
        ''' Default value: <c>    </c><br />
        ''' </remarks>
        Public AuditId As String

        '''<summary> Column <c>AUDITDATE</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>AUDITDATE</c>:<br />
        ''' AuditDate - when it was done
        ''' </b></p>
        ''' Data type:     <c> datetime         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 4            </c><br />
        ''' </remarks>
        Public AuditDate As DateTime

        '''<summary> Column <c>AUDITTIME</c> in table <c>EMPSITEPREF</c>. </summary>
        '''<remarks> <p><b>
        ''' Comment for column <c>AUDITTIME</c>:<br />
        ''' AuditTime - when it was done
        ''' </b></p>
        ''' Data type:     <c> int         </c><br />
        ''' Nullable:      <c> False        </c><br />
        ''' Column Size:   <c> 8            </c><br />
        ''' Default value: <c> 0           </c><br />
        ''' </remarks>
        Public AuditTime As Int32

        ''' <summary>
        ''' These are shared scratch records for the two layouts. Every AsString and FromString call
        ''' on any instance overwrites them, so their contents hold only until the next conversion.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

        '''<summary> Creates a new structure with an initialized tag and extra data storage. </summary>
        Public Sub New(ByVal dummy As String)
            ' Structures cannot declare a parameterless Sub New, so callers pass any value here to
            ' get a non-Nothing Tag and ExtraData. A record created without this constructor has
            ' both as Nothing.
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

#Region "Database accesses"

#Region "Retrieve and its helper functions"
#End Region


#End Region

#Region "Helper Functions"

        '''<summary> Returns the record size for the given data format. </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            Dim size As Int32
            ' The format name is trimmed and uppercased here, as AsString and FromString do. So
            ' "qdbi" or " QDBI" gets the QDBI size of 54 here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    size = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    size = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return size
        End Function

        '''<summary> Converts this structure to a record string in the given data format. </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim result As String
            ' After trimming and uppercasing, any format other than QDBI is written in the HP
            ' layout, including an empty or Nothing format.
            Dim format As String = Trim(UCase(DataFormatString))
            If format = "QDBI" Then
                Try
                    ' Each width below mirrors the SizeConst of the matching QDBIStruct field
                    ' (DiSsn 3, Ssn 9, Site 4, Rating 4, AuditId 8), so change both together. Ssn0
                    ' and Dist are not written in this layout.
                    With sQDBIInt
                        ' A Nothing string is written as spaces of the slot width, so the record
                        ' keeps its fixed length. PadRight never shortens, so a value longer than
                        ' its slot reaches the converter at full length.
                        If DiSsn IsNot Nothing Then
                            ' DiSsn is a 2-character column but has a 3-character QDBI slot, so it
                            ' is widened with InflateString using "0". FromString reverses this
                            ' with DeflateString back to 2 characters.
                            .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If Site IsNot Nothing Then
                            .Site = CType(QSSHPNET.VBStrToHPStr(Site.PadRight(4), 4), Char())
                        Else
                            .Site = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .Rating = CType(QSSHPNET.VarToHPUnsignedNum(Rating, 4, 0), Char())
                        .DateStamp = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStamp), Char())
                        If ExcludeFlag IsNot Nothing Then
                            .ExcludeFlag = CType(QSSHPNET.VBStrToHPStr(ExcludeFlag.PadRight(1), 1), Char())
                        Else
                            .ExcludeFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(1), 1), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    result = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Each width here mirrors HPStruct, so AuditId is 4 characters instead of the
                    ' 8 used for QDBI. Rating, DateStamp, AuditDate and AuditTime go through the
                    ' COMP converters into 2- and 4-character slots, rather than the unsigned
                    ' numeric text used for QDBI.
                    With sHPInt
                        If DiSsn IsNot Nothing Then
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Site IsNot Nothing Then
                            .Site = CType(QSSHPNET.VBStrToHPStr(Site.PadRight(4), 4), Char())
                        Else
                            .Site = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Rating is converted with 4 digits into the 2-character Rating slot, and
                        ' AuditTime with 8 digits into the 4-character slot.
                        .Rating = CType(QSSHPNET.VarToCOMP(Rating, 4, 0), Char())
                        .DateStamp = CType(QSSHPNET.VBDateToCOMP(DateStamp), Char())
                        If ExcludeFlag IsNot Nothing Then
                            .ExcludeFlag = CType(QSSHPNET.VBStrToHPStr(ExcludeFlag.PadRight(1), 1), Char())
                        Else
                            .ExcludeFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Rfu.PadRight(1), 1), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    result = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return result
        End Function

        '''<summary> Builds a structure from a record string in the given data format. </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_SITE_PREF
            Dim result As D_EMP_SITE_PREF
            Try
                Dim record As New D_EMP_SITE_PREF(Nothing)
                Dim format As String = Trim(UCase(DataFormatString))
                If format = "QDBI" Then
                    ' Parsing goes through the shared scratch record, and the result is always a
                    ' new D_EMP_SITE_PREF. The fields of this instance are neither read nor
                    ' changed.
                    sQDBIInt = sQDBIInt.FromString(str)
                    record.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    ' CInt narrows the converted value to Int32. The largest 9-digit Ssn,
                    ' 999,999,999, fits under the Int32 maximum of 2,147,483,647, and so does an
                    ' 8-digit AuditTime.
                    record.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                    ' The QDBI layout has no Dist slot, so Dist is filled from the DiSsn slot,
                    ' matching the column's DiSsn computation. Ssn0 has no slot either and stays
                    ' 0.
                    record.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    record.Site = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Site))
                    record.Rating = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Rating), 0))
                    record.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    record.ExcludeFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExcludeFlag))
                    record.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    record.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    record.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    record.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    record.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                    record.Ssn0 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0))
                    record.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                    record.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    record.Site = QSSHPNET.HPStrToVBStr(New String(sHPInt.Site))
                    record.Rating = CInt(QSSHPNET.COMPToVar(New String(sHPInt.Rating), 0))
                    record.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                    record.ExcludeFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ExcludeFlag))
                    record.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                    record.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    record.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    record.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                result = record
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' This converts the current instance, and the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed structure is returned boxed as IMasterfileRetriever, and this instance is
        ''' left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields are laid out in declaration order with one byte per character under the default
        ''' ANSI marshalling. That gives a 38-byte HP record: DiSsn 0-1, Ssn0 2, Ssn 3-11, Dist
        ''' 12-13, Site 14-17, Rating 18-19, DateStamp 20-23, ExcludeFlag 24, Rfu 25, AuditId 26-29,
        ''' AuditDate 30-33 and AuditTime 34-37. Reordering or resizing a field moves every later
        ''' offset in the record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Site() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Rating() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ExcludeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Dim result As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' The unmanaged block and the byte array are both Marshal.SizeOf(Me) long, so
                    ' Copy transfers exactly one record, 38 bytes for this structure.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    result = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Dim result As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to a full record, because
                    ' PtrToStructure reads the whole 38-byte HPStruct layout from the ANSI copy of
                    ' the string. Each character is narrowed to one byte through the system ANSI
                    ' code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim record As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    result = record
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of HP size, 38 spaces, instead of an
                    ' empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Appending one character per byte makes the result as long as the
                        ' structure, 38 characters for HPStruct. Chr maps bytes above 127 through
                        ' the current ANSI code page.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This uses the same UTF-16 encoding as Encoding.Unicode, two bytes per
                    ' character.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record is laid out the same way and is 54 bytes: DiSsn 0-2, Ssn 3-11, Site
            ''' 12-15, Rating 16-19, DateStamp 20-27, ExcludeFlag 28, Rfu 29, AuditId 30-37,
            ''' AuditDate 38-45 and AuditTime 46-53. It has no slots for Ssn0 or Dist.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Site() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rating() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ExcludeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Dim result As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    result = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_SITE_PREF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

        End Structure

#End Region

    End Structure
#End Region
End Class
