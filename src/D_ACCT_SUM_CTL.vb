' Reports the record width of D_ACCT_SUM_CTL for a data format by measuring a shared HPStruct or
' QDBIStruct instance with Marshal.SizeOf. A trimmed, upper-cased "QDBI" picks QDBIStruct and
' anything else picks HPStruct. The constructor fills Tag and ExtraData for each instance.
Partial Public Class GLDSYS
    Partial Public Structure D_ACCT_SUM_CTL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' GetSize measures these shared instances, and every D_ACCT_SUM_CTL shares them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored. A VB Structure cannot declare a parameterless Sub New,
        ''' and without this constructor Tag and ExtraData stay Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimmed, upper-cased match. Any other value, including Nothing or an empty string,
            ' falls through to the HP3000 size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exc As Exception

                    ' A failure shows a message box and then throws an ApplicationException that
                    ' carries the text and stack trace but not the original exception.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exc As Exception

                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
            End If

        End Function

    End Structure

End Class
