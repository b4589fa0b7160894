' Holds one deduction-schedule master file record as a structure of public fields. The fields
' include arrays for payroll entries and employer/employee factors, plus numbered employer and
' employee flags. The dummy-parameter constructor allocates the reference-type fields, because a
' default-initialized structure leaves them Nothing. GetSize reports the unmanaged byte size of
' either the QDBI or the HP record layout, measured from shared instances of those layout
' structures.
Imports TELTANOR.TELTANORNetBase
Imports System
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


	''' <summary>
	''' M_DED_SCHEDULE class will contain the Deduction Schedule master file methods.
	''' An instace of this structure can be used for each record
	''' in the  master file.
	''' </summary>

	Partial Public Structure M_DED_SCHEDULE
		Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and the arrays stay Nothing unless the dummy-parameter constructor runs,
        ''' so code using them on a default instance must allocate them first.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MdsDiNo As String
        Public MdsYrNo As String
        Public MdsDedSched As String
        Public MdsSeqNo As String
        Public MdsDedSchedDesc As String
        Public MdsClass As String
        <ArraySize(12)> Public MdsPayroll() As String
        <ArraySize(12)> Public MdsPayrollFlag() As String
        <ArraySize(12)> Public MdsEmprFactor() As Double
        <ArraySize(12)> Public MdsEmpeFactor() As Double
        Public MdsEmprFlag1 As String
        Public MdsEmpeFlag1 As String
        Public MdsEmprFlag2 As String
        Public MdsEmpeFlag2 As String
        Public MdsEmprFlag3 As String
        Public MdsEmpeFlag3 As String
        Public MdsEmprFlag4 As String
        Public MdsEmpeFlag4 As String
        Public MdsEmprFlag5 As String
        Public MdsEmpeFlag5 As String
        Public MdsEmprFlag6 As String
        Public MdsEmpeFlag6 As String
        Public MdsEmprFlag7 As String
        Public MdsEmpeFlag7 As String
        Public MdsEmprFlag8 As String
        Public MdsEmpeFlag8 As String
        Public MdsEmprFlag9 As String
        Public MdsEmpeFlag9 As String
        Public MdsEmprFlag10 As String
        Public MdsEmpeFlag10 As String
        Public MdsEmprFlag11 As String
        Public MdsEmpeFlag11 As String
        Public MdsEmprFlag12 As String
        Public MdsEmpeFlag12 As String
        Public MdsEmprFlag13 As String
        Public MdsEmpeFlag13 As String
        <ArraySize(12)> Public MdsUserField() As String
        Public MdsRfu As String
        Public MdsAuditId As String
        Public MdsAuditDate As Date
        Public MdsAuditTime As Integer

        ''' <summary>
        ''' These shared instances exist so Marshal.SizeOf can measure each layout; GetSize does not
        ''' read their field values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so the
        ''' string argument only selects this initializer and is otherwise unused.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 12 sets the upper bound, so each array gets 13 elements, indices 0
            ' through 12.
            ReDim MdsPayroll(12)
            ReDim MdsPayrollFlag(12)
            ReDim MdsEmprFactor(12)
            ReDim MdsEmpeFactor(12)
            ReDim MdsUserField(12)
        End Sub

        ''' <summary>
        ''' After trimming and upper-casing, only "QDBI" selects the QDBI layout; any other value,
        ''' including Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' UCase runs before Trim and the comparison is exact after both, so " qdbi " also
            ' matches.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf returns the unmanaged size from the structure's marshaling
                    ' layout, which can differ from its managed size.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The error is shown in a message box and then rethrown, so callers still
                    ' receive an ApplicationException carrying the original message and stack
                    ' trace.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_DED_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
