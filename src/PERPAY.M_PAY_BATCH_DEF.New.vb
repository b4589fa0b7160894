Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_PAY_BATCH_DEF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' VBFixedArray(19) sets the upper bound, so each array holds 20 entries, indexes 0 to 19.
        ''' </summary>
        <VBFixedArray(19), ArraySize(19)> Public PbdFieldNo() As Integer     '  values 1-20, indicates which variable field num (1-20) to default..
        <VBFixedArray(19), ArraySize(19)> Public PbdFieldValue() As String     ' TEXT 35..   holds the value of the above variable field for the replace.

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the unused argument forces this
        ''' one; a default instance leaves both arrays and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ReDim PbdFieldNo(19)
            ReDim PbdFieldValue(19)
        End Sub

        ''' <summary>
        ''' Only "QDBI", after Trim and UCase, selects the QDBI layout; any other value, including
        ''' Nothing, measures HPStruct. The size comes from the shared layout structures, not this
        ''' structure's fields.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim sizeReturn As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    sizeReturn = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until dismissed; the exception is raised afterwards.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    sizeReturn = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_PAY_BATCH_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return sizeReturn

        End Function

    End Structure

End Class
