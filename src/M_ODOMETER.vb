' Holds the per-record extras Tag, ExtraData and IsDirty, a constructor that creates Tag and an
' empty ExtraData dictionary, and a shared GetSize that reports the packed byte length of the QDBI
' or HP layout for a format name.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure M_ODOMETER : Implements IMasterfileRetriever
        '==================================================================================================================================
        ' Internal record
        '==================================================================================================================================
        Public Tag As Object	'MemberVariableDelayed
        ''' <summary>
        ''' Stays Nothing unless the one-argument constructor ran, because a structure's default
        ''' value leaves reference fields empty.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)	'MemberVariableDelayed
        ''' <summary>
        ''' Starts as False in every construction path, and nothing in this code sets it.
        ''' </summary>
        Public IsDirty As Boolean	'MemberVariableDelayed
        '==================================================================================================================================
        ' Constructor....Need to declare it because there's additionally-initialized defined
        '==================================================================================================================================
        Public Sub New(ByVal dummy As String)
            ' Visual Basic structures cannot declare a parameterless constructor, so the ignored
            ' dummy argument is what lets this code create Tag and ExtraData. A structure made
            ' without it has both fields set to Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#Region "Common Routines"
        ''' <summary>
        ''' The name is trimmed and upper-cased here, as AsString does, so "qdbi" or " QDBI"
        ''' returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Return size of structure + FILLER (if any)
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the declared layout of the shared sQDBIInt, so the
                    ' result depends on its field widths and not on any data stored in it.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "M_ODOMETER" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "M_ODOMETER" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other name, including an empty one, returns the HP layout size.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "M_ODOMETER" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "M_ODOMETER" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#Region "Moved to Separate File"
#End Region

        '==================================================================================================================================
        ' ================================== END COMMON ROUTINES ================================================================
        '==================================================================================================================================
#End Region

    End Structure

End Class
