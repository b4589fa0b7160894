' Defines two record structures for the BENMGT master file and the helpers they use. Inside
' M_LEVEL_CODE, a nested QDBIStruct holds shared helpers that convert between byte arrays and
' strings. M_PACKAGE_CODE holds one package record: it has a constructor that prepares its
' reference fields and a GetSize function that returns the marshalled byte size of the layout
' named by a format string. Each helper handles errors the same way: it shows a message box, then
' throws an ApplicationException with the same text.
Partial Public Class BENMGT

    Partial Public Structure M_LEVEL_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Maps each byte to one character through Chr, so the result has as many characters as
            ''' the array has bytes; for example, {65, 66} gives "AB". Chr reads values above 127
            ''' through the current ANSI code page. A Nothing array instead gives a string of spaces
            ''' as long as the marshalled size of the shared QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is computed before the null check, so a failure here is reported
                    ' even when the array is not Nothing.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each item As Byte In byteArray
                        result.Append(Chr(item))
                    Next

                    Return result.ToString

                Catch ex As Exception
                    ' The original exception is not attached as an inner exception; only its
                    ' message and stack trace text are carried forward.
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character: "AB" gives {65, 0, 66, 0}.
            ''' This is not the reverse of ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
    Partial Public Structure M_PACKAGE_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The parameter is never read. A record built with the default structure value skips this
        ''' code, so its Tag, ExtraData and BpkPlan stay Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim BpkPlan(19)
        End Sub

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public BpkDist As String
        Public BpkPackage As String
        Public BpkName As String
        Public BpkNameAbbr As String
        Public BpkDftLevel As String
        Public BpkDftFteCalc As String
        Public BpkDftFteLock As String
        Public BpkDftEmpxRule As String
        Public BpkDftSection125 As String
        Public BpkDftPrimary As String
        Public BpkDftCobra As String
        Public BpkDftUserFieldM As String
        Public BpkDftUserFieldD As String
        Public BpkDftSalCalc As String
        Public BpkDftSalLock As String
        Public BpkDftRfu As String
        ''' <summary>
        ''' The upper bound of 19 gives 20 elements, indices 0 through 19, which matches the ReDim
        ''' in the constructor.
        ''' </summary>
        <ArraySize(19), VBFixedArray(19)> Public BpkPlan() As String
        Public BpkAuditDate As Date
        Public BpkAuditTime As Integer
        Public BpkAuditId As String
        Public BpkRfu As String

        ''' <summary>
        ''' These shared instances are only passed to Marshal.SizeOf to measure each layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI layout. Any
        ''' other value, including an empty string or Nothing, selects the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'default to what performance expects
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
