' Gives the STORES_SYSTEM structure a constructor that prepares its tag, extra-data dictionary and
' date array, plus a shared lookup returning the unmanaged byte size of one of two shared record
' layouts chosen by format name.
Partial Public Class STRSYS
    Partial Public Structure STORES_SYSTEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)()
            ' Bound 11 gives DateControl twelve elements, indices 0 through 11.
            ReDim DateControl(11)
        End Sub

        Private Shared sHPInt As New HPStruct

        Private Shared sQDBIInt As New QDBIStruct

        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' Case and surrounding spaces are ignored, so " qdbi " matches; any other string,
            ' empty included, gets the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' Shows the failure to the user, then throws an ApplicationException carrying
                    ' the same message and stack trace.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
