#Region "Usings"
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
#End Region

Partial Public Class PERPAY

 Partial Public Structure D_PAY_CONT_HDR
  Implements IMasterfileRetriever

 '***** Ascii layout ******
   'H_DI_SSN                  C            3       1 -    3
   'H_SSN_0                   N            4       4 -    7
   'H_SSN                     N            5       4 -    8  - subfile primary key
   'H_DIST_1                  C            1       9 -    9
   'H_SSN_1                   N            1       9 -    9
   'H_SSN_1_0                 N            4      10 -   13
   'H_YEAR                    C            4      13 -   16
   'H_DIST_2                  C            2      17 -   18
   'H_YEAR_2                  C            2      17 -   18
   'H_CONTRACT_TYPE           C            2      17 -   18.
   'H_CONTRACT_NO             C            2      19 -   20
   'H_CONTRACT_NO_REV         C            2      21 -   22
   'H_AUDIT_ID                C            8      23 -   30
   'H_AUDIT_DATE              C            8      31 -   38
   'H_AUDIT_TIME              C            8      39 -   46
   'H_CONTRACT_PAY            C           12      47 -   58  *
   'H_FTD_PAID                C           12      59 -   70  *
   'H_ADJ_PAID                C           12      71 -   82
   'H_FIRST_UPLOAD_DATE       C            8      83 -   90
   'H_LAST_UPLOAD_DATE        C            8      91 -   98
   'H_LAST_CHECK_DATE         C            8      99 -  106
   'H_LAST_CHECK_AMOUNT       C           12     107 -  118  *
   'H_LAST_CHECK_NUM          C            4     119 -  122  *
   'H_STATUS                  C            1     123 -  123
   'H_MF                      C           15     124 -  138  - this T the KEY
   'H_ADJ_CONTRACT            C           12     139 -  150
   'H_RFU                     C           76     151 -  226
  ' 'H Ssn formerly a 5 character field when entered as multi-digits (dist+ssn) got converted into a 4 char zero  fill and 1-0digit  field at 022910

   '***** Internal Structures and Objects *****
   Private Shared sHPInt As HPStruct
   ''' <summary>
   ''' Shared instance kept so GetSize can measure the structure with Marshal.SizeOf.
   ''' </summary>
   Private Shared sQDBIInt As QDBIStruct

   '***** Data Storage *****
   Public Tag As Object
   ''' <summary>
   ''' Created only by the New(dummy) constructor. A default-initialized instance has both ExtraData
   ''' and Tag set to Nothing.
   ''' </summary>
   Public ExtraData As Generic.Dictionary(Of String, Object)

#Region "Fields"
   Public IsDirty As Boolean
   'H Subkey here for the primary file
   Public HDiSsn As String
   ''' <summary>
   ''' In the layout above, HSsn0, HSsn, HDist1, HSsn1 and HSsn10 share columns 4 to 13, and H_YEAR
   ''' starts at 13. Here they are separate fields, and nothing shown keeps them in step.
   ''' </summary>
   Public HSsn0 As Integer
   Public HSsn As Integer
   Public HDist1 As String
   Public HSsn10 As Integer             '////////////////////////////////////////// lost by a factor of 1000 in converstion
   Public HSsn1 As Integer
   Public HYear As String
   Public HDist2 As String
   Public HYear2 As String
   Public HAuditId As String
   Public HAuditDate As Date
   Public HAuditTime As Integer
   'mpe only
   Public HContractType As String
   Public HContractNo As String
   Public HContractNoRev As String
   Public HContractPay As Double
   Public HFtdPaid As Double
   Public HAdjPaid As Double
   Public HFirstUploadDate As Date
   Public HLastUploadDate As Date
   Public HLastCheckDate As Date
   Public HLastCheckAmount As Double
   Public HLastCheckNum As Integer
   Public HStatus As String            '/////////////////////////////////////////////////////////////missing from the converstion
   'In a qdbi gotten from the converstion program I find the above Status code is substituting part of the H MF

   'MPE only
   Public HMf As String
   Public HAdjContract As Double      'rev from mpe
   Public HRfu As String
#End Region

   ''' <summary>
   ''' A structure can't declare a parameterless Sub New, so this one takes an argument it never
   ''' reads. It exists only to set up Tag and ExtraData.
   ''' </summary>
   Public Sub New(ByVal dummy As String)
      Me.Tag = New Object
      Me.ExtraData = New Generic.Dictionary(Of String, Object)
   End Sub

   ''' <summary>
   ''' The value is trimmed and upper-cased first, so "qdbi" also returns the QDBI size. Any other
   ''' value, Nothing included, returns the HP structure size.
   ''' </summary>
   Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      If Trim(UCase(DataFormatString)) = "QDBI" Then
         Try
            GetSize = Marshal.SizeOf(sQDBIInt)
         Catch ex As Exception
            MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      Else
         Try
            GetSize = Marshal.SizeOf(sHPInt)
         Catch ex As Exception
            MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End If
   End Function


 End Structure

 End Class
