Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    ''''' <summary>
    ''''' Contains employee's college attendance information.
    ''''' </summary>
    ''''' <remarks>
    ''''' Stored in D-EMP-DEGREE.DAT;2.
    ''''' Keys:
    ''''' DEG-INST
    ''''' DEG-SSN
    ''''' Referenced in BD-EMP-DEGREE.DAT;2.  Has 0 DataFields, 0 Strings and 0 Prompts.
    ''''' </remarks>
    Partial Public Structure D_EMP_DEGREE
        Implements IMasterfileRetriever

    ''' <summary>
    ''' Tag and ExtraData are Nothing unless the record is built with New(dummy). A
    ''' default-initialized structure leaves them unset.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)

    Public IsDirty As Boolean
                        '       DEBT MANAGEMENT FICA Social Security Number
                        '       SOCIAL SECURITY NUMBER   ( DUPLICATES ALLOWED )
                        '       PROCESSING STATUS
                        '       INSTITUTION NUMBER              NORMAL
                        '                                       EXTENSION
                        '       DEGREE CODE
                        '       DATE DEGREE WAS RECEIVED, CURRENTLY RECIEVING, OR ANTICIPATED.
                        '       MAJOR
                        '       MINOR
                        '       DEGREE-UNITS

    ''' <summary>
    ''' These instances exist for Marshal.SizeOf, which depends on the layout type and not on the
    ''' field contents.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' A structure cannot declare a parameterless Sub New, so a parameter is needed to get a
    ''' constructor that fills the reference fields. The dummy value is ignored.
    ''' </summary>
    Public Sub New(dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' After trimming and upper-casing, only "QDBI" selects the QDBI size. Any other value,
    ''' including Nothing or an empty string, returns the HP size.
    ''' </summary>
    Public Shared Function GetSize(DataFormatString As String) As Integer
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                GetSize = Marshal.SizeOf(sQDBIInt)
            Catch Ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
        Else
            Try
                GetSize = Marshal.SizeOf(sHPInt)
            Catch Ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
        End If
    End Function

    End Structure


End Class
