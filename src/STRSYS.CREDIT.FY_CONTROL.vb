' Converts between byte buffers and strings, and holds one fiscal-year control record whose size
' in the QDBI or HP layout is taken from a shared template instance. The byte-to-text helper maps
' each byte to one character; the text-to-byte helper writes two UTF-16 bytes per character. Each
' method shows its error in a message box before rethrowing it as an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class STRSYS

#Region "Masterfiles"
    Partial Public Structure CREDIT
        Implements TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' The blank result for a Nothing buffer takes its length from the unmanaged
                    ' size of the shared QDBI template.
                    Dim sLength As Integer = Marshal.SizeOf(CREDIT.sQDBIInt)

                    If byteArray Is Nothing Then
                        ' With Option Strict off, the one-character Space(1) string is taken as a
                        ' Char, so the result is sLength spaces.
                        Return New String(Space(1), sLength)
                    End If

                    Dim aBuffer As New StringBuilder
                    ' Byte values 0 to 127 give the character with that code; higher values go
                    ' through Chr's code-page mapping.
                    For i As Integer = 0 To byteArray.Length - 1
                        aBuffer.Append(Chr(byteArray(i)))
                    Next

                    Return (aBuffer.ToString())

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>CREDIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>CREDIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim uEncoding As UnicodeEncoding = New UnicodeEncoding()
                    ' UnicodeEncoding is UTF-16 little-endian without a byte-order mark, so "AB"
                    ' becomes 65,0,66,0.
                    Return uEncoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>CREDIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>CREDIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure FY_CONTROL
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Sets up the reference fields and gives each per-period array twelve slots.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 11 gives indices 0 to 11, matching the ArraySize(11)
            ' attribute.
            ReDim TransType(11)
            ReDim TrStartDate(11)
            ReDim TrEndDate(11)
        End Sub

        ''' <summary>
        ''' Only "QDBI", after trimming and ignoring case, selects the QDBI layout, so " qdbi " also
        ''' selects it. Every other string, including an empty one, gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on an instance gives its unmanaged marshalled size, not the
                    ' managed size.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(FY_CONTROL.sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(FY_CONTROL.sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public DateOpen As Date
        Public DateClosed As Date
        Public Status As String
        ''' <summary>
        ''' TransType, TrStartDate and TrEndDate share one index for each of the twelve periods.
        ''' </summary>
        <ArraySize(11)> Public TransType() As String
        <ArraySize(11)> Public TrStartDate() As Date
        <ArraySize(11)> Public TrEndDate() As Date
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String


        Public TimeStamp As Integer
        Public Rfu As String

        ''' <summary>
        ''' These shared instances serve GetSize as templates for measuring each layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
    End Structure
#End Region


End Class
