Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase

Partial Public Class PERPAY

   Partial Public Structure PCFREC : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

      Dim Tag As Object
      Public ExtraData As Dictionary(Of String, Object)

      Public IsDirty As Boolean

      ''' <summary>
      ''' These shared instances exist only to be passed to Marshal.SizeOf and carry no record data.
      ''' </summary>
      Private Shared sHPInt As HPStruct = New HPStruct()
      Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

      ''' <summary>
      ''' A Visual Basic structure cannot declare a parameterless Sub New, so the argument is
      ''' ignored and exists only to allow this constructor. A PCFREC made without it has Nothing
      ''' for the arrays, ExtraData and Tag.
      ''' </summary>
      Public Sub New(dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
         ' ReDim takes the upper bound, so these arrays hold 8 and 10 elements, indices 0 to 7 and
         ' 0 to 9.
         ReDim PcfFteCode(7)
         ReDim PcfBonusCode(9)
         ReDim PcfBonusPay(9)
         ReDim PcfBonusRet(9)
      End Sub

      ''' <summary>
      ''' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
      ''' other value, including Nothing or an empty string, returns the HPStruct size.
      ''' </summary>
      Public Shared Function GetSize(DataFormatString As String) As Integer
         ' Returns the byte size of the structure as defined in the assembly.  Either MPE or QDBI data format
         ' Define the Data format either MPE or QDBI first before calling this function. 
         ' DataFormatString is either MPE or QDBI
         ' This function returns the size according to the DataFormat defined.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               GetSize = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PCFREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PCFREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         Else
            Try
               GetSize = Marshal.SizeOf(Of HPStruct)(sHPInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PCFREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PCFREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         End If
      End Function

   End Structure

End Class
