Imports LorroZo.QSSNETShared
Imports LorroZo.QSSNETBase
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase.Utilities


Partial Public Class PERPAY
    Partial Public Structure D_EMP_EVALUATION
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this overload exists to
        ''' create Tag and ExtraData, and its argument is ignored. An instance made any other
        ''' way has both set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Blank shared instances, kept only so that Marshal.SizeOf can measure each layout.
        ''' </summary>
        Private Shared sHPInt As D_EMP_EVALUATION.HPStruct = New D_EMP_EVALUATION.HPStruct
        Private Shared sQDBIInt As D_EMP_EVALUATION.QDBIStruct = New D_EMP_EVALUATION.QDBIStruct
        ''' <summary>
        ''' Returns the record length in bytes for a data format. Only "QDBI", after Trim and
        ''' UCase, selects the QDBI layout. Any other value, including an empty string or
        ''' Nothing, gives the HP size.
        ''' Errors are shown to the user and then raised again as ApplicationException.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim lSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    lSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    lSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            GetSize = lSize
        End Function


    End Structure

End Class
