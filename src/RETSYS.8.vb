Imports LorroZo.QSSVB60

Partial Public Class RETSYS

    #Region " D_PERS_APPT "
    Partial Public Structure D_PERS_APPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region " D_PERS_APPT class and structures .  Change as needed. "

#Region " QDBI D_PERS_APPT Record Declaration "

#End Region
#Region " HP D_PERS_APPT Record Declaration "

#End Region
#Region " D_PERS_APPT Sizing Util. "
        ''' <summary>
        ''' Get the size of a record in the D_PERS_APPT dataset.
        ''' </summary>
        ''' <param name="DataFormatString">Used to determine the database type.  Either MPE or QDBI values are allowed.</param>
        ''' <returns>The size of the D_PERS_APPT record structure.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim size As Integer
            ' Only "QDBI", after Trim and UCase, selects the QDBI layout; any other value, including
            ' Nothing or empty, sizes the HP/MPE layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size of the structure layout, not of any
                    ' data held.
                    size = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' MsgBox blocks until dismissed, then the error is rethrown; the original
                    ' exception is not attached as inner.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString & "")
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString & "")
                End Try
            Else ' MPE
                Try
                    size = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_APPT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return size
        End Function
#End Region

#End Region

    End Structure
    #End Region

End Class
