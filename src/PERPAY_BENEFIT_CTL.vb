' Declares the in-memory fields of the BENEFIT_CTL record and reports its marshaled size for one
' of two record formats. The constructor that takes a string fills the bookkeeping fields and
' sizes the arrays, while GetSize measures one of two shared layout instances, chosen by the
' format name.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORWinSys
Imports System.Runtime.InteropServices


Partial Public Class PERPAY

#Region " BENEFIT_CTL "
   Partial Public Structure BENEFIT_CTL : Implements IMasterfileRetriever

#Region " IMASTERFILERETRIEVER "
      Public Tag As Object
      Public ExtraData As Generic.Dictionary(Of String, Object)
      Public IsDirty As Boolean

      ''' <summary>
      ''' Structures cannot declare a parameterless constructor, so the ignored string argument
      ''' selects this initializer; a structure made with New() alone leaves Tag, ExtraData and the
      ''' arrays as Nothing and IsDirty False.
      ''' </summary>
      Sub New(ByVal dummy As String)
         Me.New()
         Tag = New Object
         ExtraData = New Generic.Dictionary(Of String, Object)
         ' ReDim with an upper bound of 99 gives 100 elements, indices 0 to 99, matching the
         ' ArraySize attribute on the field; Bcname gets 12.
         ReDim DiSig(99)
         ReDim Bcname(11)
         ReDim DiSig1(99)
      End Sub
#End Region  ' ImasterfileRetriever

      Public Key As String
#Region " DATA ITEMS DEFINITION "

      <ArraySize(99)> Public DiSig() As Integer
      <ArraySize(11)> Public Bcname() As String
      Public Filler As String
      Public AuditId As String
      Public AuditDate As Date
      Public AuditTime As Integer
      <ArraySize(99)> Public DiSig1() As Integer

#End Region   ' data items definition

      ''' <remarks>
      '''     Return the size (in bytes) of the class (public parts only).
      ''' </remarks>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         Dim iSize As Integer

         ' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI layout; any
         ' other value, including an empty string, falls through to the HP layout.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               iSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               iSize = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If

         Return iSize
      End Function

   End Structure

#Region " HP and Q Structures "
   Partial Public Structure BENEFIT_CTL
#Region " HP INTERFACE"
      ''' <summary>
      ''' Within this file these shared instances are only passed to Marshal.SizeOf in GetSize.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
#End Region   ' HP Interface

#Region " QDB INTERFACE "
      Private Shared sQDBIInt As New QDBIStruct
#End Region  ' QDB interface

   End Structure
#End Region   ' HP and Q Structures

#End Region   ' BENEFIT_CTL


End Class
