Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

#Region "TELTANOR-HiddenPart(For HP-BASE Access only)"
#Region "IRIS/GOLD Configuration Data"
    ''' <summary>
    ''' Description of the system/program:	Warrant changes.
    ''' </summary>
    Partial Public Structure PYH_D_WARRANT_CHG
        Implements TELTANORNetBase.IMasterfileRetriever


#Region "HP Definitions"
        ' These variables will ensure that the structure will not be reinitialized everytime data is read from, or written to the file
        Private Shared sHPInt As HPStruct = New HPStruct()
        ''' <summary>
        ''' Created once per type and shared by all values. GetSize measures these, so their layout
        ''' decides the reported record width.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
#End Region
#Region "Data Items"
        ''' <summary>
        ''' Extra data, not stored in masterfile, that may or may not be useful at runtime.
        ''' </summary>
        ''' <remarks></remarks>
        Public Tag As Object ' anything that can help at runtime
        ''' <summary>
        ''' This stays Nothing unless the value was built through New(dummy).
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object) ' name, object pairs

        ''' <summary>
        ''' Modified by the containing class to indicate that this item of data needs to be writen to the masterfile.
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDirty As Boolean ' not stored in masterfile but may be useful at runtime

        Public WclWrNo As String ' * 4
        Public WclSeqNo As String ' * 2
        Public WclChangeDate As Date ' * ldtt-4
        Public WclDiNo As String ' * 2
        Public WclYrNo As String ' * 4
        Public WclCode As String ' * 1
        Public WclNo As String ' * 1
        Public WclRtcCode As String ' * 1
        Public WclRtcNo As String ' * 1
        Public WclRefStatus As String ' * 1
        Public WclRfu As String ' * 30
        Public WclAuditId As String ' * 4
        Public WclAuditDate As Date ' * ldtt-4
        Public WclAuditTime As Integer ' * 4
#End Region
#Region "Initializers"
        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so the dummy
        ''' argument makes this one possible. Its value is ignored.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Resetting Me clears every data item to its default before Tag and ExtraData are
            ' created.
            Me.New()
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region
#Region "Business Constants/Methods/Functions"
#Region "Sizes of the data items"

        ''' <summary>
        ''' The name is trimmed and upper-cased before the match, so "qdbi" or " QDBI" also gives
        ''' the QDBI width. Any other text, including Nothing, gives the HP width.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' SizeOf returns the marshalled record width of the layout, which is the
                        ' length of one record in that format.
                        Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" &
                           ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" &
                           ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" &
                           ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" &
                           ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

#End Region
#End Region
    End Structure
#End Region
#End Region
End Class
