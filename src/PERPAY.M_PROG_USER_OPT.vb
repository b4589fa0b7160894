' Holds a record's options together with audit values, and reports how long its text form is in
' the QDBI or HP layout. GetSize measures the shared layout instances and picks one by the
' trimmed, uppercased format name, in the same way as the other record structures.
Imports System.Runtime.InteropServices
Imports LorroZo
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "M_PROG_USER_OPT"
    Partial Public Structure M_PROG_USER_OPT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty carry caller state. The constructor is the only code here
        ''' that sets any of them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Di As String
        Public Prog As String
        Public User As String
        Public Data As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' These shared instances are used here only to measure layout sizes in GetSize.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored; it exists because a structure cannot declare a parameterless
        ''' constructor. A record made with the default New leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and uppercased first, as in M_PROGRAM_GRAD. So "qdbi" or
            ' " QDBI" return the QDBI layout size, while Nothing returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PROG_USER_OPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
#End Region
#Region "Master File DS"


#End Region     ' Master File DS

End Class
