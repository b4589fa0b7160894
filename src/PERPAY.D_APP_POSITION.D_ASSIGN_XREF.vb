' Converts fixed-layout record structures to and from strings, and holds the fields of one
' cross-reference record. In D_APP_POSITION, AsString marshals QDBIStruct into unmanaged memory,
' copies the bytes out and ByteArrayToString turns each byte into one character. FromString writes
' the string as ANSI bytes to unmanaged memory and reads them back in the structure's layout.
' D_ASSIGN_XREF reports its layout sizes through GetSize and carries the record's public fields.
' Each catch shows a message box and then rethrows as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.ExtensionMethods

Partial Public Class PERPAY


    Partial Public Structure D_APP_POSITION
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The result has one character per marshaled byte, so a 40-byte layout gives a
            ''' 40-character string, the length FromString reads back.
            ''' </summary>
            Friend Function AsString() As String
                Dim value As String
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(GetType(QDBIStruct))
                    ' Sized from the same marshaled size as the unmanaged block, so Copy fills the
                    ' array exactly.
                    Dim bytes(Marshal.SizeOf(GetType(QDBIStruct)) - 1) As Byte
                    Dim hGlobal = Marshal.AllocHGlobal(sizeOfStruct)
                    Try
                        Marshal.StructureToPtr(Me, hGlobal, True)
                        Marshal.Copy(hGlobal, bytes, 0, sizeOfStruct)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(hGlobal)
                    End Try
                    value = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message and stack trace are carried only as text in the new exception,
                    ' not as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return value
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim value As QDBIStruct
                Try
                    Dim sizeOfStruct As Integer = Marshal.SizeOf(GetType(QDBIStruct))
                    ' PadRight never shortens, so a longer string keeps its extra characters, but
                    ' only the layout's bytes are read. With a 10-byte layout, "AB" becomes "AB"
                    ' plus eight spaces.
                    Dim hGlobal = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizeOfStruct)))
                    ' The bytes are read in the layout of this structure. The result is a new
                    ' value, and Me is left unchanged. A shorter input is first padded with spaces
                    ' to the layout size.
                    value = CType(Marshal.PtrToStructure(hGlobal, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(hGlobal)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return value
            End Function

            ''' <summary>
            ''' A Nothing array gives a string of spaces as long as the marshaled size of sQDBIInt.
            ''' Otherwise each byte becomes one character through Chr, with values 0 to 127 mapping
            ''' to their ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim value As String
                Try
                    Dim bytesReqd As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        value = New String(Chr(32), bytesReqd)
                    Else
                        Dim builder As New System.Text.StringBuilder
                        For Each number As Byte In byteArray
                            builder.Append(Chr(number))
                        Next
                        value = builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return value
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives four
                    ' bytes, unlike the one byte per character used by AsString.
                    Dim qEncoder As New System.Text.UnicodeEncoding
                    StringToByteArray = qEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_ASSIGN_XREF

        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Nothing for a structure is its default value, so these shared instances exist from the
        ''' start and give Marshal.SizeOf a value to measure in GetSize.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Returns how many bytes one record takes in the named layout: "QDBI" selects the
        ''' QDBIStruct layout, and every other name selects the HPStruct layout.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the match. Any other value, including
            ' Nothing or "", falls through to the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The record's fields are the Dist, Code and Type values, ten numbered Req and ReqType
        ''' pairs, then the audit id and date, and an audit time kept as an Integer.
        ''' </summary>
        Public PatAxDist As String
        Public PatAxCode As String
        Public PatAxType As String
        Public PatAxReq1 As String
        Public PatAxReqType1 As String
        Public PatAxReq2 As String
        Public PatAxReqType2 As String
        Public PatAxReq3 As String
        Public PatAxReqType3 As String
        Public PatAxReq4 As String
        Public PatAxReqType4 As String
        Public PatAxReq5 As String
        Public PatAxReqType5 As String
        Public PatAxReq6 As String
        Public PatAxReqType6 As String
        Public PatAxReq7 As String
        Public PatAxReqType7 As String
        Public PatAxReq8 As String
        Public PatAxReqType8 As String
        Public PatAxReq9 As String
        Public PatAxReqType9 As String
        Public PatAxReq10 As String
        Public PatAxReqType10 As String
        Public PatAxAuditId As String
        Public PatAxAuditDate As Date
        Public PatAxAuditTime As Integer

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes an
        ''' argument it never reads. Only instances built through it get a Tag and an ExtraData. A
        ''' default-initialized D_ASSIGN_XREF has both set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure


End Class
