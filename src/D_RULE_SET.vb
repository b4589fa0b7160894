' Gives D_RULE_SET holders for caller data and a dirty flag, plus a shared GetSize that picks a
' record length from a data format name.
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL
    Partial Public Structure D_RULE_SET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are open slots for callers; the code here only creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty is not set here, so it starts False.
        ''' </summary>
        Public IsDirty As Boolean

        'Direct Indexes
        'Other Indexes
        'Data Masterfiles
        'Audit Fields

        Public Sub New(dummy As String)
            ' dummy is never read. Calling this constructor is what gives Tag and ExtraData
            ' objects, because a default D_RULE_SET leaves both Nothing.
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' After trimming and upper-casing, only "QDBI" selects the QDBI size. Any other value,
        ''' Nothing included, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' For example, " qdbi " upper-cases to " QDBI " and trims to "QDBI", so it takes this
            ' branch, while "HP" goes to the Else.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' On error the message box names this branch GetSizeQDBI, and the other branch
                    ' is named GetSizeMPE.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_RULE_SET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure 'D_RULE_SET
End Class
