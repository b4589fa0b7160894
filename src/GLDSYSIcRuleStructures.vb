' Gives M_IC_RULE fields for data a caller attaches to a record, and a size lookup that picks the
' QDBI or HP layout by format name.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Shared
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
	Partial Public Structure M_IC_RULE : Implements  TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are set only by the String constructor. A default instance leaves both
        ''' as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Defaults to False, and nothing in this structure sets it.
        ''' </summary>
        Public IsDirty As Boolean


        ''' <summary>
        ''' The argument is ignored. It only gives the structure a constructor to call, since a
        ''' Visual Basic structure cannot declare a parameterless one.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

		''' <summary>
		''' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
		''' layout size. Any other value, including Nothing or an empty string, returns the HP
		''' layout size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' Only "QDBI" after trimming and upper-casing matches.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_IC_RULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_IC_RULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Any other format name reaches this branch and gets the HP layout size.
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch ex As System.Exception
                MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_IC_RULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_IC_RULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
		End Function
	End Structure
End Class
