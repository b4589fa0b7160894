' Holds a master record of code, name, abbreviation and audit fields, and renders it as
' fixed-width record text in either the QDBI form or the host form, chosen by a format string.
' AsString copies the fields into one of two Shared staging structures and then asks that
' structure for its marshaled text. GetSize reports the length of the same structure, so a caller
' can size a buffer for whichever form it asks for. Because the staging structures are Shared,
' every value of this type writes into the same two instances.
Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY
    Partial Public Structure M_CERTIF_LEVEL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by Sub New. A value made with Dim, or with New and no
        ''' arguments, leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean



        ''' <summary>
        ''' These fields are the record's content; AsString reads them but never changes them.
        ''' </summary>
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer


        ''' <summary>
        ''' Every AsString call reuses these staging instances and overwrites only the fields it
        ''' assigns, and GetSize measures these same instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read; the constructor only creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub



        ''' <summary>
        ''' Returns the marshaled length of the staging structure that AsString would fill for the
        ''' same format string, so the size and the text agree on the form.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The string is trimmed and upper-cased first, as in AsString, so "qdbi" or " QDBI"
            ' gives the QDBI size, while Nothing gives the host size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Chooses the form the same way as GetSize, so any value other than QDBI, including
        ''' Nothing or an empty string, produces host-form text.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DFStr As String
            DFStr = Trim(UCase(DataFormatString))
            If DFStr = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is space-padded to its width before conversion, and
                        ' Nothing becomes that many spaces, so a missing value yields a blank
                        ' field rather than an exception. For example, Code = "A" becomes "A " for
                        ' the two-wide field.
                        If Code IsNot Nothing Then : .Code = VBStrToHPStr(Code.PadRight(2), 2)
                        Else : .Code = VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then : .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else : .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then : .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else : .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditId gets 8 positions in the QDBI form but only 4 in the host form.
                        If AuditId IsNot Nothing Then : .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else : .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The QDBI form stores the audit date and time through the unsigned-number
                        ' helpers, where the host form uses the COMP helpers. AuditTime takes the
                        ' same arguments, 8 and 0, in both forms.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The text is read from the same Shared instance that the With block just
                    ' filled.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Code IsNot Nothing Then : .Code = VBStrToHPStr(Code.PadRight(2), 2)
                        Else : .Code = VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then : .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else : .Name = VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then : .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else : .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then : .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else : .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                    End With
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CERTIF_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
