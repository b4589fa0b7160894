Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

#Region " Structure D_OP_PROFILE_PRM "
    Partial Public Structure D_OP_PROFILE_PRM
        Implements IMasterfileRetriever
        Public Tag As Object               'Pointer for temp data (Not recorded on file)
        Public ExtraData As Generic.Dictionary(Of String, Object)  'Pointer for temp data (Not recorded on file)
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#Region " Constructors "
        Public Sub New(ByVal dummy As String)
            ' The unused dummy argument exists only because a Visual Basic structure cannot
            ' declare a parameterless constructor; every other field starts at its default.
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
            ' Upper bound 19 gives 20 elements (0 to 19), matching ArraySize(19); each element
            ' starts as Nothing.
            ReDim OpmMiscFlag(19)
        End Sub
#End Region

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDBI size;
            ' any other value, including Nothing, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not kept as InnerException; only its message
                    ' and stack text are carried.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_OP_PROFILE_PRM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure
#End Region

End Class
