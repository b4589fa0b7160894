' Turns a TXCAPERS record into a fixed-layout string in one of two formats, picked by a format
' name: "QDBI", or the HP layout for any other value. AsString copies each public field into one
' of two layout structures, converting dates, padded text and numbers with the base library's
' helpers, and then returns that structure's own AsString. GetSize reports the marshalled size of
' the same two layouts, so a caller can size buffers to match the strings it gets. Both layout
' instances are Shared, so every TXCAPERS value fills the same buffer on each call. Every Try
' block here reports a failure in a message box and then throws an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXAZRET

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Each input byte becomes one character through Chr, so the result's length equals the
            ''' array's length. For example, a 3-byte array gives a 3-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String 'returns a string as long as the structure
                Try

                    ' The marshalled size of the shared QDBI layout is measured here, but it is
                    ' used only in the Nothing branch below.
                    Dim sizeInt As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                    'if the byteArray is nothing, return an empty string of the correct length
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank string as long as the QDBI layout, so
                        ' callers never receive Nothing.
                        Return New [String](CChar(Space(1)), sizeInt)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each oneByte As Byte In byteArray
                        sb.Append(Chr(oneByte))
                    Next

                    Return sb.ToString

                Catch ex As Exception
                    ' The user sees a modal box before the caller gets the exception. The new
                    ' ApplicationException carries only the original message and stack trace as
                    ' text and does not set InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXAZRET.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXAZRET.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte() 'must be ascii characters
                'in a string and returns a byte() for a file i/o buffer
                'this is what is used to write the data to the database
                Try


                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte-order mark, so a 10-character string yields 20 bytes.
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXAZRET.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXAZRET.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure TXCAPERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are never copied into either layout by AsString, so they play no part
        ''' in the string it produces.
        ''' </summary>
        Public Tag As Object 'could be anything the consuming app has in mind.  Of course exists at runtime but is never stored.
        'never stored on the database, does exist at run time
        Public ExtraData As Dictionary(Of String, Object) 'used to store extra data requested by Data Definer org.  Not included as part of the base "out of the box" application

        Public IsDirty As Boolean
        Public TxcapersEffDate As System.DateTime
        Public TxcapersAuditDate As System.DateTime
        Public TxcapersAuditId As System.String
        Public TxcapersComment As System.String
        ''' <summary>
        ''' The rate fields are typed Object, unlike the Double amounts, and are handed unchanged to
        ''' the Var* converters.
        ''' </summary>
        Public TxcapersEeRate As System.Object
        Public TxcapersEeDeduct As System.Double
        Public TxcapersEeMinGross As System.Double
        Public TxcapersEeMinRate As System.Object
        Public TxcapersSurvBen As System.Double
        Public TxcapersErRate As System.Object
        Public TxcapersRlRate As System.Object
        Public TxcapersRlRedRate As System.Object
        Public TxcapersVersionFlag As System.String
        Public TxcapersNewEeRate As System.Object
        Public TxcapersNewErRate As System.Object
        Public TxcapersNewRlRate As System.Object
        Public TxcapersNewRlRedRate As System.Object
        Public TxcapersNewSurvBen As System.Double
        Public TxcapersNewEeMaxOa As System.Double
        Public TxcapersNewErMaxOa As System.Double
        Public TxcapersNewEeMaxNoa As System.Double
        Public TxcapersNewErMaxNoa As System.Double

        ''' <summary>
        ''' These are Shared, so one instance of each layout serves every TXCAPERS value. Each
        ''' AsString call overwrites the fields it sets and then reads the whole layout back.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure's implicit parameterless constructor leaves Tag and ExtraData as Nothing.
        ''' Calling this overload with any string, whose value is ignored, creates both.
        ''' </summary>
        Public Sub New(ByVal dummy As String) 'since structure constructor can not be empty, I just define a dummy parameter
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' As in AsString, the name is trimmed and upper-cased before the match, so "qdbi" or
        ''' " QDBI" returns the QDBI size. Any other value, including Nothing, selects the HP
        ''' layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf(Of T)(instance) gives the unmanaged byte size of the layout.
                    ' It depends only on the type, so the values held in the shared instance do
                    ' not change it.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCAPERS.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCAPERS.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'return mpe version
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXCAPERS.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXCAPERS.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The name is normalised once, so "qdbi " picks the same branch as "QDBI". Anything
            ' else, including an empty string, falls through to the HP branch.
            Dim UCaseDataFormatString As String = Trim(UCase(DataFormatString))

            If UCaseDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Dates are converted through VBDateToHPUnsignedNum here, whereas the HP
                        ' branch uses VBDateToCOMP for the same two fields.
                        .TxcapersEffDate = VBDateToHPUnsignedNum(TxcapersEffDate)
                        .TxcapersAuditDate = VBDateToHPUnsignedNum(TxcapersAuditDate)

                        If TxcapersAuditId IsNot Nothing Then
                            ' PadRight only lengthens. "AB" becomes "AB" plus six spaces, while a
                            ' 10-character id reaches VBStrToHPStr at full length with 8 as its
                            ' length argument.
                            .TxcapersAuditId = VBStrToHPStr(TxcapersAuditId.PadRight(8), 8)
                        Else
                            ' Nothing becomes 8 spaces, so the field is always filled rather than
                            ' left with an earlier call's contents in the shared layout.
                            .TxcapersAuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        If TxcapersComment IsNot Nothing Then
                            .TxcapersComment = VBStrToHPStr(TxcapersComment.PadRight(30), 30)
                        Else
                            .TxcapersComment = VBStrToHPStr(Space(30), 30)
                        End If

                        ' Every rate field in this branch uses VarToHPUnsignedNum with the
                        ' arguments 0 and 6. Amounts use VarToQDBISignedNum with 5 and 2, and the
                        ' four New...Max fields use 9 and 2. The HP branch passes the same
                        ' argument pairs to VarToCOMP and VarToCOMP3.
                        .TxcapersEeRate = VarToHPUnsignedNum(TxcapersEeRate, 0, 6)
                        .TxcapersEeDeduct = VarToQDBISignedNum(TxcapersEeDeduct, 5, 2)
                        .TxcapersEeMinGross = VarToQDBISignedNum(TxcapersEeMinGross, 5, 2)
                        .TxcapersEeMinRate = VarToHPUnsignedNum(TxcapersEeMinRate, 0, 6)
                        .TxcapersSurvBen = VarToQDBISignedNum(TxcapersSurvBen, 5, 2)
                        .TxcapersErRate = VarToHPUnsignedNum(TxcapersErRate, 0, 6)
                        .TxcapersRlRate = VarToHPUnsignedNum(TxcapersRlRate, 0, 6)
                        .TxcapersRlRedRate = VarToHPUnsignedNum(TxcapersRlRedRate, 0, 6)

                        If TxcapersVersionFlag IsNot Nothing Then
                            ' The version flag is padded to 4 characters in both formats, unlike
                            ' the audit id.
                            .TxcapersVersionFlag = VBStrToHPStr(TxcapersVersionFlag.PadRight(4), 4)
                        Else
                            .TxcapersVersionFlag = VBStrToHPStr(Space(4), 4)
                        End If

                        .TxcapersNewEeRate = VarToHPUnsignedNum(TxcapersNewEeRate, 0, 6)
                        .TxcapersNewErRate = VarToHPUnsignedNum(TxcapersNewErRate, 0, 6)
                        .TxcapersNewRlRate = VarToHPUnsignedNum(TxcapersNewRlRate, 0, 6)
                        .TxcapersNewRlRedRate = VarToHPUnsignedNum(TxcapersNewRlRedRate, 0, 6)
                        .TxcapersNewSurvBen = VarToQDBISignedNum(TxcapersNewSurvBen, 5, 2)
                        .TxcapersNewEeMaxOa = VarToQDBISignedNum(TxcapersNewEeMaxOa, 9, 2)
                        .TxcapersNewErMaxOa = VarToQDBISignedNum(TxcapersNewErMaxOa, 9, 2)
                        .TxcapersNewEeMaxNoa = VarToQDBISignedNum(TxcapersNewEeMaxNoa, 9, 2)
                        .TxcapersNewErMaxNoa = VarToQDBISignedNum(TxcapersNewErMaxNoa, 9, 2)
                    End With
                    ' The shared layout, now fully assigned, serialises itself. The returned
                    ' string therefore reflects only this call's fields.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCAPERS.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCAPERS.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else  'we assume that the contents of DataFormatString contains the mpe defined value
                Try
                    With sHPInt
                        ' In the HP layout, dates go through VBDateToCOMP instead of the
                        ' unsigned-number form used for QDBI.
                        .TxcapersEffDate = VBDateToCOMP(TxcapersEffDate)
                        .TxcapersAuditDate = VBDateToCOMP(TxcapersAuditDate)
                        If TxcapersAuditId IsNot Nothing Then
                            ' The HP layout holds a 4-character audit id, half the QDBI width, so
                            ' "AB" is padded to "AB" plus two spaces here.
                            .TxcapersAuditId = VBStrToHPStr(TxcapersAuditId.PadRight(4), 4)
                        Else
                            .TxcapersAuditId = VBStrToHPStr(Space(4), 4)
                        End If

                        If TxcapersComment IsNot Nothing Then
                            .TxcapersComment = VBStrToHPStr(TxcapersComment.PadRight(30), 30)
                        Else
                            .TxcapersComment = VBStrToHPStr(Space(30), 30)
                        End If
                        ' Rates go through VarToCOMP and money amounts through VarToCOMP3. Each
                        ' field keeps the same digit arguments as its QDBI counterpart above.
                        .TxcapersEeRate = VarToCOMP(TxcapersEeRate, 0, 6)
                        .TxcapersEeDeduct = VarToCOMP3(TxcapersEeDeduct, 5, 2)
                        .TxcapersEeMinGross = VarToCOMP3(TxcapersEeMinGross, 5, 2)
                        .TxcapersEeMinRate = VarToCOMP(TxcapersEeMinRate, 0, 6)
                        .TxcapersSurvBen = VarToCOMP3(TxcapersSurvBen, 5, 2)
                        .TxcapersErRate = VarToCOMP(TxcapersErRate, 0, 6)
                        .TxcapersRlRate = VarToCOMP(TxcapersRlRate, 0, 6)
                        .TxcapersRlRedRate = VarToCOMP(TxcapersRlRedRate, 0, 6)
                        If TxcapersVersionFlag IsNot Nothing Then
                            .TxcapersVersionFlag = VBStrToHPStr(TxcapersVersionFlag.PadRight(4), 4)
                        Else
                            .TxcapersVersionFlag = VBStrToHPStr(Space(4), 4)
                        End If
                        .TxcapersNewEeRate = VarToCOMP(TxcapersNewEeRate, 0, 6)
                        .TxcapersNewErRate = VarToCOMP(TxcapersNewErRate, 0, 6)
                        .TxcapersNewRlRate = VarToCOMP(TxcapersNewRlRate, 0, 6)
                        .TxcapersNewRlRedRate = VarToCOMP(TxcapersNewRlRedRate, 0, 6)
                        .TxcapersNewSurvBen = VarToCOMP3(TxcapersNewSurvBen, 5, 2)
                        .TxcapersNewEeMaxOa = VarToCOMP3(TxcapersNewEeMaxOa, 9, 2)
                        .TxcapersNewErMaxOa = VarToCOMP3(TxcapersNewErMaxOa, 9, 2)
                        .TxcapersNewEeMaxNoa = VarToCOMP3(TxcapersNewEeMaxNoa, 9, 2)
                        .TxcapersNewErMaxNoa = VarToCOMP3(TxcapersNewErMaxNoa, 9, 2)
                    End With
                    ' As in the QDBI branch, the shared HP instance produces the string. A later
                    ' call on any TXCAPERS value overwrites the instance, but it does not change a
                    ' string already returned.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCAPERS.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCAPERS.  " &
                                                          "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure


End Class
