Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORDatabaseManagement
Imports LorroZo.TELTANORSecurity
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS

#Region "Structures"

    Partial Public Structure CREDIT_MEMO

        'QDBI 8/7/2019 has no subkeys

        Partial Private Structure QDBIStruct

            'internal function to convert a string to the structure
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    'Get the size of this structure
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'create an unmanaged array from the passed string
                    Dim structAddr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    'now create an instance of the struct and pcopy the data into it
                    Dim obj As Object = Marshal.PtrToStructure(structAddr, Me.GetType())
                    'and return it back as a QDBIStruct
                    Dim newStruct As QDBIStruct = If(obj Is Nothing, New QDBIStruct, DirectCast(obj, QDBIStruct))
                    'Free the allocated memory
                    Marshal.FreeHGlobal(structAddr)
                    'and return the filled struct
                    Return newStruct

                Catch ex As Exception

                    'throw an application exception now....

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    'and push it out to the next layer....
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function 'FromString

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                'returns a string from a byte array
                Try
                    'find the string size
                    Dim StringSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    'get the string...
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), StringSize)
                    Dim d As Byte
                    Dim c As String = ""
                    For Each d In byteArray
                        c &= Chr(d).ToString

                    Next
                    Return c

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    'throw an application exception now....
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'get the string representation
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    'throw an application exception now....

                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CREDIT_MEMO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure CSSF_OPTION
        Implements TELTANORNetBase.IMasterfileRetriever
        'required for TELTANORNetbase
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'QDBI 2/11/2016 has no subkeys

        Public Key As String    '2 Bytes                                                                                                     (Key As Character String * 2;)
        Public CssfDiNo As String
        Public SuperName As String
        Public AreaCode As String
        Public PersNo As String
        Public StrsNo As String
        Public Cash As String
        Public ApSetup As String
        Public ApPaid As String
        Public ArSetup As String
        Public ArPost As String
        Public FundBal As String  'fund balance
        Public StoresBal As String
        Public AppCtl As String
        Public RevCtl As String
        Public ExpCtl As String
        Public IncCtl As String
        Public EncCtl As String
        Public Stores As String
        Public ArReserve As String
        Public PyLiab As String
        Public StoresRcv As String
        Public ApPaidAbate As String
        Public ArPostAbate As String
        Public PayEncRsv As String
        Public ApyEncRsv As String
        Public UtLiabOb As String    '2 Bytes                                                                                                     (UtLiabOb As Character String * 2;)
        Public UtLiabSo As String    '2 Bytes                                                                                                     (UtLiabSo As Character String * 2;)
        Public RevCash As String
        Public GlRBeg As String
        Public GlREnd As String
        Public GlBeg As String
        Public GlEnd As String
        Public GlABeg As String
        Public GlAEnd As String
        Public GlLBeg As String
        Public GlLEnd As String
        Public GlWBeg As String
        Public GlWEnd As String
        Public IncBeg As String
        Public IncEnd As String
        Public ExpBeg As String
        Public ExpEnd As String
        Public PayBeg As String
        Public PayEnd As String
        Public ApTrBeg As String
        Public ApTrEnd As String
        Public BenBeg As String                                                                                                           '(BenBeg As Integer Ptr   Not Implemented ;)
        Public BenEnd As String
        Public GlBcBeg As String
        Public GlBcEnd As String
        Public GlAcBeg As String
        Public GlAcEnd As String
        Public GlNoBeg As String
        Public GlNoEnd As String
        Public PayAccrual As String
        <ArraySize(19)> Public TrustFund() As String      '2 Bytes      
        <ArraySize(19)> Public TrustCdCtl() As String      '2 Bytes 
        <ArraySize(19)> Public TrustSubfund() As String      '2 Bytes 
        <ArraySize(19)> Public TrustLiabOb() As String      '2 Bytes 
        Public Filler As String    '23 Bytes                                                                                                 (Filler As Character String * 23;)
        Public AuditId As String
        Public Rfu2 As String
        Public Rfu3 As String
        Public Rfu4 As String
        Public Rfu5 As String
        Public Rfu6 As String
        Public Rfu7 As String
        Public Rfu8 As String
        Public Rfu9 As String
        Public Rfu10 As String

        'Constructor
        Public Sub New(ByVal dummy As String)
            'initialize the structure here....
            '                              (Key As Character String * 2;)
            '                              (CssfDiNo As Character String * 13;)
            '                              (SuperName As Character String * 31;)
            '                              (AreaCode As Character String * 7;)
            '                              (PersNo As Character String * 13;)
            '                              (StrsNo As Character String * 13;)
            '                              (Cash As Character String * 13;)
            '                              (ApSetup As Character String * 13;)
            '                              (ApPaid As Character String * 13;)
            '                              (ArSetup As Character String * 13;)
            '                              (ArPost As Character String * 13;)
            '                              (FundBal As Character String * 13;)
            '                              (StoresBal As Character String * 13;)
            '                              (AppCtl As Character String * 13;)
            '                              (RevCtl As Character String * 13;)
            '                              (ExpCtl As Character String * 13;)
            '                              (IncCtl As Character String * 13;)
            '                              (EncCtl As Character String * 13;)
            '                              (Stores As Character String * 13;)
            '                              (ArReserve As Character String * 13;)
            '                              (PyLiab As Character String * 13;)
            '                              (StoresRcv As Character String * 13;)
            '                              (ApPaidAbate As Character String * 13;)
            '                              (ArPostAbate As Character String * 13;)
            '                              (PayEncRsv As Character String * 13;)
            '                              (ApyEncRsv As Character String * 13;)
            '                              (UtLiabOb As Character String * 2;)
            '                              (UtLiabSo As Character String * 2;)
            '                              (RevCash As Character String * 13;)
            '                              (GlRBeg As Character String * 13;)
            '                              (GlREnd As Character String * 13;)
            '                              (GlBeg As Character String * 13;)
            '                              (GlEnd As Character String * 13;)
            '                              (GlABeg As Character String * 13;)
            '                              (GlAEnd As Character String * 13;)
            '                              (GlLBeg As Character String * 13;)
            '                              (GlLEnd As Character String * 13;)
            '                              (GlWBeg As Character String * 13;)
            '                              (GlWEnd As Character String * 13;)
            '                              (IncBeg As Character String * 13;)
            '                              (IncEnd As Character String * 13;)
            '                              (ExpBeg As Character String * 13;)
            '                              (ExpEnd As Character String * 13;)
            '                              (PayBeg As Character String * 13;)
            '                              (PayEnd As Character String * 13;)
            '                              (ApTrBeg As Character String * 13;)
            '                              (ApTrEnd As Character String * 13;)
            '   (BenBeg As Integer Ptr   Not Implemented ;)                   (BenBeg As Character String * 13;)
            '                              (BenEnd As Character String * 13;)
            '                              (GlBcBeg As Character String * 13;)
            '                              (GlBcEnd As Character String * 13;)
            '                              (GlAcBeg As Character String * 13;)
            '                              (GlAcEnd As Character String * 13;)
            '                              (GlNoBeg As Character String * 13;)
            '                              (GlNoEnd As Character String * 13;)
            '                              (PayAccrual As Character String * 13;)
            '                              (TrustFund(1 To 19) As Character String * 2;)
            '       bytes_1_to_3           (TrustCdCtl(1 To 19) As Character String * 2;)
            '       bytes_1_to_3           (TrustSubfund(1 To 19) As Character String * 2;)
            '       bytes_1_to_3           (TrustLiabOb(1 To 19) As Character String * 2;)
            '                              (Filler As Character String * 23;)
            '       bytes_1_to_3           (AuditId As Character String * 8;)
            '                              (Rfu2 As Character String * 13;)
            '                              (Rfu3 As Character String * 13;)
            '                              (Rfu4 As Character String * 13;)
            '                              (Rfu5 As Character String * 13;)
            '                              (Rfu6 As Character String * 13;)
            '                              (Rfu7 As Character String * 13;)
            '                              (Rfu8 As Character String * 13;)
            '                              (Rfu9 As Character String * 13;)
            '                              (Rfu10 As Character String * 13;)

            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            'initialize the arrays
            ReDim TrustFund(19)
            ReDim TrustCdCtl(19)
            ReDim TrustSubfund(19)
            ReDim TrustLiabOb(19)

        End Sub

        'static function to return proper array size of this structure.  defaults to HP, uses QDBI if specified.
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' 2/7/2013  Always pass QDBI or HP to this function...   WinIsis3000 should not be used.

            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"


                    Try

                        GetSize = Marshal.SizeOf(sQDBIInt)


                    Catch ex As Exception


                        MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        'throw an application exception now....
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

                Case Else

                    Try

                        GetSize = Marshal.SizeOf(sHPInt)


                    Catch ex As Exception


                        MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        'throw an application exception now....
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

            End Select

            Return GetSize

        End Function  'GetSize

        'now declare integer classes for each database type
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


    End Structure


#End Region

End Class
