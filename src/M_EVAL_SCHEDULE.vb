Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Class PERPAY
    Partial Public Structure M_EVAL_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever

        'Items that DO NOT appear in HP code (but make the .NET behave)

        '	USED FOR TAG INFORMATION
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'End of items that DO NOT appear in HP code but make the .NET behave

        ' KEY ON VAX WAS DIST+CODE
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public ProbRev1 As Int32
        Public ProbRev2 As Int32
        Public ProbRev3 As Int32
        Public ProbRev4 As Int32
        Public RegRev1 As Int32
        Public RegRev2 As Int32
        Public RegRev3 As Int32
        Public RegRev4 As Int32
        'set length to 20 for block outs as this indicates that the controls should be adjusted appropriately
        <ArraySize(19)> _
        Public BlockOutBeg() As Int32
        <ArraySize(19)> _
       Public BlockOutEnd() As Int32
        <ArraySize(19)> _
       Public BlockOutSkipWeeks() As Int32

        'UNAME AND USERID AND AUDIT DATE FOR TRACKING REQUIREMENTS AND PROCESSING SPEED
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32

        ''' <summary>
        ''' GetSize measures these shared instances, and every M_EVAL_SCHEDULE shares them.
        ''' </summary>
        Private Shared sHPInt As New PERPAY.M_EVAL_SCHEDULE.HPStruct
        Private Shared sQDBIInt As New PERPAY.M_EVAL_SCHEDULE.QDBIStruct

        ''' <summary>
        ''' Visual Basic structures can't declare a parameterless Sub New, so dummy is ignored
        ''' and only selects this initializer. A record made any other way leaves Tag, ExtraData
        ''' and the three arrays as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 19 gives indices 0 to 19, so each array has 20 elements,
            ' matching the length of 20 asked for above.
            ReDim BlockOutBeg(19)
            ReDim BlockOutEnd(19)
            ReDim BlockOutSkipWeeks(19)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format name is trimmed and upper-cased first, so lowercase or padded "QDBI" also
            ' returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then   'QDBI
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else  ' Represent it as HP3000
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure
End Class
