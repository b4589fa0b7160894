' Supports fixed-layout record handling for two master-file structures nested in GLDSYS. Private
' helpers convert between byte arrays and strings. The field-relation header has a constructor
' that sizes its array fields and a size query that picks one of two marshalled layouts by a
' format name. Every failure is shown in a message box and then rethrown as an
' ApplicationException whose text carries the original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure M_FIELD_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Builds one character per byte with Chr, so a 4-byte array yields a 4-character
            ''' string; a Nothing array instead yields spaces, as many as the unmanaged size of the
            ''' shared QDBI layout, which is measured before the null check on every call.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim lengthOfByteArray As Integer = Marshal.SizeOf(GLDSYS.M_FIELD_MASTER.sQDBIInt)


                    If byteArray Is Nothing Then
                        Return New String(CChar((Space(1))), lengthOfByteArray)
                    End If


                    Dim stringBuilder As New System.Text.StringBuilder()


                    For Each b As Byte In byteArray
                        stringBuilder.Append(Chr(b))
                    Next


                    Return stringBuilder.ToString()


                Catch excep As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_FIELD_MASTER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' Only the message text is carried over; the caught exception is not attached
                    ' as the inner exception.
                    Throw New  _
                        ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_FIELD_MASTER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)


                End Try


            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character here,
                    ' so "AB" becomes 4 bytes; ByteArrayToString reads one character per byte, so
                    ' passing those bytes back gives 4 characters.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)


                Catch excep As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_FIELD_MASTER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New  _
                        ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_FIELD_MASTER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)


                End Try


            End Function


        End Structure

    End Structure

    Partial Public Structure M_FLDREL_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' The dummy argument is never read; calling this constructor is what gives Tag, ExtraData
        ''' and both arrays values, since a structure created without it leaves them Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes an upper bound, so this gives 6 elements (0 to 5) and the next line
            ' gives 100 (0 to 99), matching the ArraySize attributes on the fields; each element
            ' starts as Nothing.
            ReDim Me.FldrelHFieldId(5)
            ReDim Me.FldrelHDist(99)
        End Sub
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim lengthOfByteArray As Integer


            ' The match ignores case and surrounding spaces, so " qdbi " selects the QDBI layout;
            ' any other value, including an empty string, falls through to the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    lengthOfByteArray = Marshal.SizeOf(sQDBIInt)


                Catch excep As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "M_FLDREL_HEADER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New  _
                        ApplicationException("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "M_FLDREL_HEADER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)


                End Try


            Else


                Try
                    lengthOfByteArray = Marshal.SizeOf(sHPInt)


                Catch excep As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "M_FLDREL_HEADER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New  _
                        ApplicationException("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "M_FLDREL_HEADER" & ".  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)


                End Try


            End If


            Return lengthOfByteArray


        End Function


#Region "   Variables"
        Public Tag As Object

        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public FldrelHId As String
        Public FldrelHName As String
        Public FldrelHFy As String
        Public FldrelHRuleType As String
        Public FldrelHEnabledFlag As String
        <ArraySize(5)> _
        Public FldrelHFieldId As String()
        <ArraySize(99)> _
        Public FldrelHDist As String()
        Public FldrelHAuditDate As DateTime
        Public FldrelHAuditId As String
        Public FldrelHAuditTime As Integer

#End Region

        ''' <summary>
        ''' These shared instances serve here only as arguments to Marshal.SizeOf in GetSize, which
        ''' measures their unmanaged layout; their contents are not read in this code.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

    End Structure

End Class
