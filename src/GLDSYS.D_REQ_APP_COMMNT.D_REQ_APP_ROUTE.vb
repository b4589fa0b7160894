' Two partial structures nested in GLDSYS hold fixed-width record layouts. D_REQ_APP_COMMNT
' carries a nested QDBIStruct with helpers that move data between strings, byte arrays and its
' marshaled layout through unmanaged memory. D_REQ_APP_ROUTE is a routing record whose public
' fields note their stored character widths. Its GetSize reports the marshaled size of one of two
' shared layout instances, chosen by a format name. Every helper shows a message box and then
' rethrows as ApplicationException, with the original message and stack trace folded into the
' text.
Imports System.Collections.Generic
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared.BaseTypes
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase.BaseFunctions

Partial Public Class GLDSYS


    Partial Public Structure D_REQ_APP_COMMNT
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Pads the input with spaces to the marshaled size of this structure, so
            ''' PtrToStructure always finds at least that many bytes in the ANSI buffer. For
            ''' example, with a 40-byte layout and a 10-character string, 30 spaces are appended
            ''' first. Longer strings are not cut; only the leading layout bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim obj As Object = Marshal.PtrToStructure(pStr, Me.GetType)
                    FromString = If(obj IsNot Nothing, CType(obj, QDBIStruct), Nothing)
                    ' The unmanaged copy is released only after the structure has been read from
                    ' it.
                    Marshal.FreeHGlobal(pStr)
                Catch ex As Exception
                    ' Callers receive a new ApplicationException whose text includes the original
                    ' message and stack trace; the original is not attached as an inner exception.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, so the result has as many characters as
            ''' the array has bytes. A missing array instead yields spaces as long as the marshaled
            ''' size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iLen)
                    End If
                    Dim myStr As New System.Text.StringBuilder
                    For Each aByte As Byte In byteArray
                        myStr.Append(Chr(aByte))
                    Next
                    Return myStr.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, with no
            ''' preamble. So "AB" becomes 65,0,66,0, and passing that back through ByteArrayToString
            ''' gives four characters, not two.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

        Partial Public Structure D_REQ_APP_ROUTE
            Implements IMasterfileRetriever
            'Metadata here is generated. Please do not change anything manually'
            'Master dataset is REQAPPRT.DB.ENGSYS. Remap and schema changes may cause errors in generating this. If you remap the dataset, the first table in the relationship is the master'
            'All child tables should use D_REQ_APP_ROUTE in their definitions'

            'Copy the record below for child tables'
        
            <System.Xml.Serialization.XmlIgnore>
            Public Tag As Object
            ''' <summary>
            ''' Like Tag, this is left out of XML serialization. It is allocated only by Sub
            ''' New(dummy); a structure created any other way leaves it Nothing.
            ''' </summary>
            <System.Xml.Serialization.XmlIgnore>
            Public ExtraData As Generic.Dictionary(Of String, Object)
            Public IsDirty As Boolean

            '*********************
            'Master Detail Record
            '*********************
            Public Sub New(dummy As String)
                ' Every field starts at its default before Tag and ExtraData are allocated. The
                ' dummy argument is ignored; it exists because a structure cannot declare a
                ' parameterless Sub New.
                Tag = New Object
                ExtraData = New Generic.Dictionary(Of String, Object)
            End Sub

            ''' <summary>
            ''' Each trailing char(n) note gives the field's width in the stored record. The fields
            ''' themselves impose no length limit.
            ''' </summary>
            Public RqarRefDist As String 'char(2)
            Public RqarPrRefYear As String 'char(2)
            Public RqarPrRefNo As String 'char(3)
            Public RqarRefZero As String 'char(3)
            Public RqarDiNo As String 'char(4)
            Public RqarYrNo As String 'char(2)
            Public RqarPrNo As String 'char(3)
            Public RqarZero As String 'char(1)
            Public RqarSeries As String 'char(2)
            Public RqarSeq As String 'char(5)
            Public RqarSuffix As String 'char(1)
            Public RqarDiQueue As String 'char(4)
            Public RqarQueue As String 'char(4)
            Public RqarReferred As String 'char(4)
            Public RqarReferredRfu As String 'char(1)
            Public RqarDiRefQ As String 'char(4)
            Public RqarRefQueue As String 'char(4)
            Public RqarStatus As String 'char(1)
            ''' <summary>
            ''' Held as a Date even though the stored form is eight characters.
            ''' </summary>
            Public RqarDate As Date 'char(8)
            Public RqarDiUser As String 'char(3)
            Public RqarUser As String 'char(3)
            Public RqarPoAssign As String 'char(1)
            Public RqarMiscFlagRfu As String 'char(1)
            Public RqarRefSeq As String 'char(2)
            Public RqarDiRule As String 'char(4)
            Public RqarRule As String 'char(4)
            Public RqarPoAsnFlag As String 'char(1)
            Public RqarPoAsnNo As String 'char(5)
            Public RqarPoAsnUser As String 'char(10)
            Public RqarRfu As String 'char(6)
            Public RqarAuditDate As Date 'char(8)
            ''' <summary>
            ''' Held as an Integer even though the stored form is six characters.
            ''' </summary>
            Public RqarAuditTime As Integer 'char(6)
            Public RqarAuditId As String 'char(6)

            ''' <summary>
            ''' These shared instances exist so that GetSize can measure the two layouts with
            ''' Marshal.SizeOf.
            ''' </summary>
            Private Shared sHPInt As New HPStruct
            Private Shared sQDBIInt As New QDBIStruct
            ''' <summary>
            ''' The format name is upper-cased and trimmed before the comparison, so " qdbi "
            ''' selects the QDBI layout. Any other value falls through to the HP layout.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Each branch has its own handler, so the error text names which layout
                        ' failed to measure.
                        Return Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_APP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If
            End Function


            
            '/**REQAPPRT -    D.B FOR APPROPRIATION REQUEST*/
        End Structure

    End Class
