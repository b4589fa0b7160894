' Converts an employee credential record between fixed-width legacy text and a .NET structure with
' typed string, integer and Date fields. D_EMP_CRED.FromString picks an intermediate layout from
' the format name: "QDBI" goes through QDBIStruct, and any other name goes through the nested
' HPStruct. Each raw char field of that layout is then turned into a typed value by a QSSHPNET
' helper. HPStruct moves text in and out of its fixed 176-byte layout by marshalling it through
' unmanaged memory. Both layouts are held in shared fields, so each parse overwrites them. Every
' layer shows an error in a message box and rethrows it wrapped in an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports LorroZo.QSSNETBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure D_EMP_CRED
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Set by both parse paths from different helpers. The QDBI path passes it through
        ''' DeflateString with 2, "0" and True, and the HP path reads it with HPStrToVBStr from a
        ''' 2-char field at bytes 0-1.
        ''' </summary>
        Public EcrdDiSsn As String
        ''' <summary>
        ''' Only the HP path assigns this, from the single char at byte 2. After a QDBI parse it
        ''' keeps whatever value the D_EMP_CRED(Nothing) constructor gave it.
        ''' </summary>
        Public EcrdSsn0 As Integer
        ''' <summary>
        ''' Both paths read unsigned digits through HPUnsignedNumToVar and cast the result to
        ''' Integer. The HP field is 9 chars, so its largest value is 999,999,999, which fits below
        ''' Integer's limit of 2,147,483,647.
        ''' </summary>
        Public EcrdSsn As Integer
        Public EcrdSeqNo As String
        Public EcrdCrCode As String
        ''' <summary>
        ''' All four date fields come from different encodings depending on the format. QDBI input
        ''' uses HPUnsignedNumToVBDate, while HP input uses COMPToVBDate on 4-char fields.
        ''' </summary>
        Public EcrdDateBegin As Date
        Public EcrdDateExpire As Date
        Public EcrdDateReg As Date
        Public EcrdDateOrig As Date
        Public EcrdCertLevel As String
        Public EcrdCertType As String
        Public EcrdDocument As String
        ''' <summary>
        ''' FromString writes indexes 0 through 11, which is twelve slots, filled from the layout
        ''' fields EcrdAuthCode_1 to EcrdAuthCode_12. So the array must already have twelve elements
        ''' when a value is built.
        ''' </summary>
        <ArraySize(11)> Dim EcrdAuthCode() As String
        ''' <summary>
        ''' Filled the same way as EcrdAuthCode, with index n taken from layout field
        ''' EcrdRenewCode_(n+1). That gives twelve 4-char codes in the HP layout.
        ''' </summary>
        <ArraySize(11)> Dim EcrdRenewCode() As String
        ''' <summary>
        ''' This field and the two flags after it each come from a 2-char field through HPStrToVBStr
        ''' in both paths.
        ''' </summary>
        Public EcrdAutoLoadFlag As String
        Public EcrdRfuFlag1 As String
        Public EcrdRfuFlag2 As String
        Public EcrdAuditId As String
        Public EcrdAuditDate As Date
        ''' <summary>
        ''' The HP path converts this with COMPToVar and the QDBI path with HPUnsignedNumToVar. Both
        ''' cast the result to Integer, so a value outside Integer range raises an exception that
        ''' FromString wraps.
        ''' </summary>
        Public EcrdAuditTime As Integer
        ''' <summary>
        ''' One copy is shared by all D_EMP_CRED values and calls. The HP branch of FromString
        ''' replaces it on every parse, and ByteArrayToString reads its marshalled size.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' One copy is shared by all D_EMP_CRED values and calls. FromString replaces it on every
        ''' QDBI parse before copying its fields out.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Builds and returns a new value and never changes Me. The format is compared after
        ''' trimming and uppercasing, so " qdbi " selects the QDBI branch, while "HP", an empty
        ''' string or any other name takes the HP branch.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CRED

            Try

                ' Every field the chosen branch does not assign keeps the value this constructor
                ' gives it.
                Dim ReturnValue As New D_EMP_CRED(Nothing)
                Dim pDataFormatString As String = Trim(UCase(DataFormatString))

                If pDataFormatString = "QDBI" Then

                    ' QDBIStruct.FromString returns a new layout value, which is stored back into
                    ' the shared field before any conversion reads it.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ReturnValue.EcrdDiSsn = _
                       LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.EcrdDiSsn), 2, "0", True)

                    ReturnValue.EcrdSsn = _
                       CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EcrdSsn), 0), Integer)

                    ReturnValue.EcrdSeqNo = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdSeqNo))

                    ReturnValue.EcrdCrCode = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdCrCode))

                    ReturnValue.EcrdDateBegin = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate( _
                          New String(sQDBIInt.EcrdDateBegin))

                    ReturnValue.EcrdDateExpire = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate( _
                          New String(sQDBIInt.EcrdDateExpire))

                    ReturnValue.EcrdDateReg = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate( _
                          New String(sQDBIInt.EcrdDateReg))

                    ReturnValue.EcrdDateOrig = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate( _
                          New String(sQDBIInt.EcrdDateOrig))

                    ReturnValue.EcrdCertLevel = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdCertLevel))

                    ReturnValue.EcrdCertType = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdCertType))

                    ReturnValue.EcrdDocument = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdDocument))

                    ReturnValue.EcrdAuthCode(0) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_1))

                    ReturnValue.EcrdAuthCode(1) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_2))

                    ReturnValue.EcrdAuthCode(2) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_3))

                    ReturnValue.EcrdAuthCode(3) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_4))

                    ReturnValue.EcrdAuthCode(4) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_5))

                    ReturnValue.EcrdAuthCode(5) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_6))

                    ReturnValue.EcrdAuthCode(6) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_7))

                    ReturnValue.EcrdAuthCode(7) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_8))

                    ReturnValue.EcrdAuthCode(8) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_9))

                    ReturnValue.EcrdAuthCode(9) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_10))

                    ReturnValue.EcrdAuthCode(10) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_11))

                    ReturnValue.EcrdAuthCode(11) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdAuthCode_12))

                    ReturnValue.EcrdRenewCode(0) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_1))

                    ReturnValue.EcrdRenewCode(1) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_2))

                    ReturnValue.EcrdRenewCode(2) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_3))

                    ReturnValue.EcrdRenewCode(3) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_4))

                    ReturnValue.EcrdRenewCode(4) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_5))

                    ReturnValue.EcrdRenewCode(5) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_6))

                    ReturnValue.EcrdRenewCode(6) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_7))

                    ReturnValue.EcrdRenewCode(7) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_8))

                    ReturnValue.EcrdRenewCode(8) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_9))

                    ReturnValue.EcrdRenewCode(9) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_10))

                    ReturnValue.EcrdRenewCode(10) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_11))

                    ReturnValue.EcrdRenewCode(11) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sQDBIInt.EcrdRenewCode_12))

                    ReturnValue.EcrdAutoLoadFlag = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdAutoLoadFlag))

                    ReturnValue.EcrdRfuFlag1 = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdRfuFlag1))

                    ReturnValue.EcrdRfuFlag2 = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdRfuFlag2))

                    ReturnValue.EcrdAuditId = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sQDBIInt.EcrdAuditId))

                    ReturnValue.EcrdAuditDate = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate( _
                          New String(sQDBIInt.EcrdAuditDate))

                    ' The time is read as an unsigned number with 0 as the second argument, the
                    ' same call used for EcrdSsn.
                    ReturnValue.EcrdAuditTime = _
                         CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar( _
                         New String(sQDBIInt.EcrdAuditTime), _
                        0), Integer)


                Else

                    ' HPStruct.FromString pads a short input with blanks and reads only the first
                    ' 176 bytes of a longer one. Fields are then cut at fixed offsets rather than
                    ' by any delimiter.
                    sHPInt = sHPInt.FromString(str)

                    ReturnValue.EcrdDiSsn = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdDiSsn))

                    ' This is the only assignment of EcrdSsn0. It is the one field the HP layout
                    ' carries that the QDBI branch leaves alone.
                    ReturnValue.EcrdSsn0 = _
                       CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EcrdSsn0), 0), Integer)

                    ReturnValue.EcrdSsn = _
                       CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EcrdSsn), 0), Integer)

                    ReturnValue.EcrdSeqNo = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdSeqNo))

                    ReturnValue.EcrdCrCode = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdCrCode))

                    ' The HP layout stores each date in 4 chars. The four dates sit at bytes
                    ' 22-25, 26-29, 30-33 and 34-37.
                    ReturnValue.EcrdDateBegin = _
                       LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate( _
                          New String(sHPInt.EcrdDateBegin))

                    ReturnValue.EcrdDateExpire = _
                       LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate( _
                          New String(sHPInt.EcrdDateExpire))

                    ReturnValue.EcrdDateReg = _
                       LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate( _
                          New String(sHPInt.EcrdDateReg))

                    ReturnValue.EcrdDateOrig = _
                       LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate( _
                          New String(sHPInt.EcrdDateOrig))

                    ReturnValue.EcrdCertLevel = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdCertLevel))

                    ReturnValue.EcrdCertType = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdCertType))

                    ReturnValue.EcrdDocument = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdDocument))

                    ' The twelve auth codes occupy bytes 62-109, four per code. So EcrdAuthCode_1
                    ' is bytes 62-65 and EcrdAuthCode_12 is bytes 106-109.
                    ReturnValue.EcrdAuthCode(0) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_1))

                    ReturnValue.EcrdAuthCode(1) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_2))

                    ReturnValue.EcrdAuthCode(2) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_3))

                    ReturnValue.EcrdAuthCode(3) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_4))

                    ReturnValue.EcrdAuthCode(4) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_5))

                    ReturnValue.EcrdAuthCode(5) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_6))

                    ReturnValue.EcrdAuthCode(6) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_7))

                    ReturnValue.EcrdAuthCode(7) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_8))

                    ReturnValue.EcrdAuthCode(8) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_9))

                    ReturnValue.EcrdAuthCode(9) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_10))

                    ReturnValue.EcrdAuthCode(10) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_11))

                    ReturnValue.EcrdAuthCode(11) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdAuthCode_12))

                    ' The twelve renew codes follow directly at bytes 110-157. EcrdRenewCode_1 is
                    ' bytes 110-113 and EcrdRenewCode_12 is bytes 154-157.
                    ReturnValue.EcrdRenewCode(0) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_1))

                    ReturnValue.EcrdRenewCode(1) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_2))

                    ReturnValue.EcrdRenewCode(2) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_3))

                    ReturnValue.EcrdRenewCode(3) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_4))

                    ReturnValue.EcrdRenewCode(4) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_5))

                    ReturnValue.EcrdRenewCode(5) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_6))

                    ReturnValue.EcrdRenewCode(6) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_7))

                    ReturnValue.EcrdRenewCode(7) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_8))

                    ReturnValue.EcrdRenewCode(8) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_9))

                    ReturnValue.EcrdRenewCode(9) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_10))

                    ReturnValue.EcrdRenewCode(10) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_11))

                    ReturnValue.EcrdRenewCode(11) = _
                      LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                         New String(sHPInt.EcrdRenewCode_12))

                    ReturnValue.EcrdAutoLoadFlag = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdAutoLoadFlag))

                    ReturnValue.EcrdRfuFlag1 = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdRfuFlag1))

                    ReturnValue.EcrdRfuFlag2 = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdRfuFlag2))

                    ReturnValue.EcrdAuditId = _
                       LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr( _
                          New String(sHPInt.EcrdAuditId))

                    ReturnValue.EcrdAuditDate = _
                       LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate( _
                          New String(sHPInt.EcrdAuditDate))

                    ' The HP audit time is the last field in the layout, bytes 172-175. Unlike the
                    ' QDBI branch, it is decoded with COMPToVar.
                    ReturnValue.EcrdAuditTime = _
                         CType(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar( _
                         New String(sHPInt.EcrdAuditTime), _
                          0), Integer)


                End If
                ' The structure is returned by value, so the caller gets its own copy of the
                ' scalar fields whatever later parses do to the shared layout fields.
                Return ReturnValue

            Catch excpError As Exception

                ' When the failure comes from HPStruct.FromString, that method has already shown
                ' one message box and thrown an ApplicationException. So the user sees a second
                ' box, and the new message contains the inner message text.
                MsgBox("Error in Public FromString.  " & _
                   "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                    excpError.Message.ToString & "<stacktrace>" &
                    excpError.StackTrace.ToString)

                Throw (New ApplicationException(
                   "Error in Public FromString.  " & _
                   "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                   excpError.Message.ToString & "<stacktrace>" &
                   excpError.StackTrace.ToString))

            End Try


        End Function

        ''' <summary>
        ''' Serializes this structure by delegating to its own AsString overload that takes the
        ''' format name. The returned text is whatever that overload produces for the format.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Parses the text through FromString with the same format rules. The resulting D_EMP_CRED
        ''' value is boxed as IMasterfileRetriever for the caller.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Fields marshal in declaration order, each Char array taking exactly SizeConst
        ''' single-byte ANSI chars. Adding, removing or resizing a field shifts every later offset
        ''' and changes the 176-byte total that FromString pads to.
        ''' </summary>
        Private Structure HPStruct
            '  Moves class values into an intermediate structure (sHPInt)
            '  and sHPStruct to allow for translation to Hash Pound delimited strings
            '  for interfacing with the TELTANOR legacy system.

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdDiSsn() As Char
            ''' <summary>
            ''' Sits at byte 2, right after the 2-char EcrdDiSsn at bytes 0-1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcrdSsn0() As Char
            ''' <summary>
            ''' Nine chars at bytes 3-11, followed by EcrdSeqNo at bytes 12-13 and EcrdCrCode at
            ''' bytes 14-21.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrdSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdCrCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdDateBegin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdDateExpire() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdDateReg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdDateOrig() As Char
            ''' <summary>
            ''' The 2-char level and 2-char type sit at bytes 38-39 and 40-41.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdCertLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdCertType() As Char
            ''' <summary>
            ''' The widest field in the layout, 20 chars at bytes 42-61.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EcrdDocument() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_12() As Char
            ''' <summary>
            ''' The three 2-char flags take bytes 158-163.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdRfuFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdRfuFlag2() As Char
            ''' <summary>
            ''' The audit id, date and time take the last 12 bytes, 164-175. That brings the total
            ''' to 176.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuditTime() As Char


            ''' <summary>
            ''' Does the reverse of FromString: it marshals this layout into unmanaged memory,
            ''' copies out the 176 bytes and turns each byte into one char. The result is always
            ''' iSize characters long.
            ''' </summary>
            Friend Function AsString() As String
                '  Returns Hash Pound delimited segment strings
                '  for interfacing with the TELTANOR legacy system.

                Try

                    Dim iSize As Integer
                    Dim byteArray() As Byte
                    Dim pArea As IntPtr

                    ' The byte array is sized to the same marshalled size, so the Copy below fills
                    ' it exactly, with no trailing or missing bytes.
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

                    '  Create a new pointer and allocate memory for
                    '  the size of sHPStruct and assign
                    '  all class values to sHPStruct with the
                    '  StructureToPtr method.

                    pArea = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' Writes each char array as ANSI bytes at its fixed offset in the
                        ' unmanaged block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pArea, True)

                        '  Copy pArea (the pointer) data to the
                        '  array of bytes.

                        System.Runtime.InteropServices.Marshal.Copy(pArea, byteArray, 0, iSize)

                        '  Free the allocated memeory previously assigned
                        '  to pArea.  If you exit the method without
                        '  releasing the memory you will have a memory
                        '  leak.  memeory leaks = bad.

                    Finally
                        ' This sits in a Finally block, so the block is released even when
                        ' StructureToPtr or Copy throws. The outer Catch then reports that error.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pArea)
                    End Try

                    '  Return the byteArray as a string.

                    Return ByteArrayToString(byteArray)


                Catch excpError As Exception

                    MsgBox("Error in Internal AsString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                        excpError.Message.ToString & "<stacktrace>" &
                        excpError.StackTrace.ToString)

                    Throw (New ApplicationException(
                       "Error in Internal AsString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                       excpError.Message.ToString & "<stacktrace>" &
                       excpError.StackTrace.ToString))


                End Try

            End Function


            ''' <summary>
            ''' Reads no field of Me and uses it only for its size and type, so calling it on the
            ''' default shared sHPInt is enough. A 150-char input is padded with 26 blanks. Of a
            ''' 200-char input, only the first 176 bytes reach the returned layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                '  Returns HPStruct from an HP Delimited file

                Try

                    ' iSize sets both the pad length and the number of bytes PtrToStructure
                    ' consumes.
                    Dim iSize As Integer
                    Dim pArea As IntPtr
                    Dim ReturnValue As HPStruct

                    ' PtrToStructure below reads iSize bytes from a buffer that
                    ' StringToHGlobalAnsi sizes from str itself, its ANSI bytes plus a terminating
                    ' zero. So str is padded with blanks to at least iSize characters, 176 for
                    ' this layout.
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    '  Create a pointer and allocate memory for
                    '  the size of HPStruct and assign all the
                    '  values from the Hash Pound delimited
                    '  string to the pointer(pArea) with the
                    '  StringToHGlobalAnsi method.

                    pArea = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(iSize))

                    '  Assign the values held at the pointer (pArea)
                    '  to the HPStruct with the PtrToStructure
                    '  method.

                    ReturnValue = CType(
                       System.Runtime.InteropServices.Marshal.PtrToStructure(pArea, Me.GetType()),
                        HPStruct)

                    '  Free the allocated memeory previously assigned
                    '  to pArea.  If you exit the method without
                    '  releasing the memory you will have a memory
                    '  leak.  memeory leaks = bad.

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pArea)

                    ' The returned value holds fresh char arrays read from unmanaged memory. It
                    ' shares nothing with the input string.
                    Return ReturnValue

                Catch excpError As Exception


                    ' The error is shown here and then rethrown as an ApplicationException, which
                    ' D_EMP_CRED.FromString catches and reports again.
                    MsgBox("Error in Internal FromString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                        excpError.Message.ToString & "<stacktrace>" &
                        excpError.StackTrace.ToString)

                    Throw (New ApplicationException(
                       "Error in Internal FromString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                       excpError.Message.ToString & "<stacktrace>" &
                       excpError.StackTrace.ToString))


                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one char, so the output length equals the byte count, 176 for an
            ''' AsString result.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) _
             As String

                Try

                    ' Taken from the shared sHPInt, which has the same 176-byte layout. It is used
                    ' only to size the blank result for a Nothing array.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Dim mem As System.Text.StringBuilder
                    Dim bits As Byte

                    If byteArray Is Nothing Then
                        ' A Nothing array yields 176 blanks. Option Strict Off lets the one-char
                        ' string from Space(1) convert to the Char this String constructor takes.
                        Return New String(Space(1), iSize)
                    End If


                    mem = New System.Text.StringBuilder
                    For Each bits In byteArray
                        ' Chr interprets bytes above 127 through the current ANSI code page. Bytes
                        ' 0-127 map to the same character codes.
                        mem.Append(Chr(bits))
                    Next
                    ' StringBuilder collects the chars so the output is built once rather than by
                    ' repeated string concatenation.
                    Return mem.ToString

                Catch excpError As Exception


                    ' Shows the error and rethrows it wrapped, the same pattern as the other
                    ' members of this structure.
                    MsgBox("Error in ByteArrayToString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                        excpError.Message.ToString & "<stacktrace>" &
                        excpError.StackTrace.ToString)

                    Throw (New ApplicationException(
                       "Error in ByteArrayToString.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                       excpError.Message.ToString & "<stacktrace>" &
                       excpError.StackTrace.ToString))


                End Try


            End Function


            ''' <summary>
            ''' Encodes with UTF-16 little-endian, two bytes per char, so "AB" becomes 41 00 42 00.
            ''' That is not the one-byte-per-char form ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim uc As New System.Text.UnicodeEncoding()
                    Return uc.GetBytes(str)

                Catch excpError As Exception


                    ' Shows the error and rethrows it as an ApplicationException, matching the
                    ' other members of this structure.
                    MsgBox("Error in StringToByteArray.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                        excpError.Message.ToString & "<stacktrace>" &
                        excpError.StackTrace.ToString)

                    Throw (New ApplicationException(
                       "Error in StringToByteArray.  " & _
                       "Class>PERPAY and structure>D_EMP_CRED.  message>" & _
                       excpError.Message.ToString & "<stacktrace>" &
                       excpError.StackTrace.ToString))


                End Try

            End Function


        End Structure

    End Structure
End Class
