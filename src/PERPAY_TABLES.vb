' Formats a person information table entry as a fixed-width record in one of two layouts, chosen
' by a format string that is either "QDBI" or anything else. AsString copies each field of Me,
' padded or space-filled, into the layout structure sQDBIInt or sHPInt. It then returns that
' structure's own AsString, so the structure keeps the last record written. GetSize reports the
' width for the same choice without formatting anything, and the constructor only prepares the Tag
' and ExtraData holders.
Imports TELTANOR.Data.ModelDefinition
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.QSSNETShared
Partial Public Class PERPAY

    Partial Public Structure M_PI_TABLE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing in a default value of this structure; only New(dummy)
        ''' creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Starts False in a new value, and neither the constructor nor AsString changes it.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' Takes an unused string because a VB Structure cannot declare its own parameterless
        ''' constructor. Me.New() first resets every field to its default, and then the two holders
        ''' are created.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.New()
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString, the text is trimmed and case-folded first, so "qdbi" or
        ''' " QDBI" also selects the newer size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other text, including an empty string, falls through to the size of sHPInt.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try

                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Every value other than QDBI, including an empty string, takes the Case Else layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try

                        With sQDBIInt
                            ' MpiDiNo is padded to 3 and sent through InflateString with "0" and
                            ' False, and a Nothing value becomes 3 spaces first. The other text
                            ' fields go through VBStrToHPStr instead.
                            If Me.MpiDiNo IsNot Nothing Then .MpiDiNo = InflateString(Me.MpiDiNo.PadRight(3), 3, "0", False).ToCharArray Else .MpiDiNo = InflateString(Space(3), 3, "0", False).ToCharArray
                            ' Each text field is right-padded with spaces to its width first; for
                            ' example, a MpiKeyType of "A" becomes "A " before VBStrToHPStr with
                            ' width 2.
                            If Me.MpiKeyType IsNot Nothing Then .MpiKeyType = VBStrToHPStr(Me.MpiKeyType.PadRight(2), 2).ToCharArray Else .MpiKeyType = VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.MpiKeyValue IsNot Nothing Then .MpiKeyValue = VBStrToHPStr(Me.MpiKeyValue.PadRight(8), 8).ToCharArray Else .MpiKeyValue = VBStrToHPStr(Space(8), 8).ToCharArray
                            If Me.MpiName IsNot Nothing Then .MpiName = VBStrToHPStr(Me.MpiName.PadRight(30), 30).ToCharArray Else .MpiName = VBStrToHPStr(Space(30), 30).ToCharArray
                            If Me.MpiData IsNot Nothing Then .MpiData = VBStrToHPStr(Me.MpiData.PadRight(50), 50).ToCharArray Else .MpiData = VBStrToHPStr(Space(50), 50).ToCharArray

                            If Me.MpiAuditId IsNot Nothing Then .MpiAuditId = VBStrToHPStr(Me.MpiAuditId.PadRight(8), 8).ToCharArray Else .MpiAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                            ' In this layout the audit date and time go through the HP
                            ' unsigned-number converters, with 8 and 0 passed for the time.
                            .MpiAuditDate = VBDateToHPUnsignedNum(Me.MpiAuditDate).ToCharArray
                            .MpiAuditTime = VarToHPUnsignedNum(Me.MpiAuditTime, 8, 0).ToCharArray


                        End With
                        ' Reads back the structure just filled, so the string reflects this call's
                        ' values.
                        Return (sQDBIInt.AsString)
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try

                        With sHPInt
                            ' In this layout MpiDiNo is two characters wide and goes through
                            ' VBStrToHPStr rather than InflateString.
                            If Me.MpiDiNo IsNot Nothing Then .MpiDiNo = VBStrToHPStr(Me.MpiDiNo.PadRight(2), 2).ToCharArray Else .MpiDiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.MpiKeyType IsNot Nothing Then .MpiKeyType = VBStrToHPStr(Me.MpiKeyType.PadRight(2), 2).ToCharArray Else .MpiKeyType = VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.MpiKeyValue IsNot Nothing Then .MpiKeyValue = VBStrToHPStr(Me.MpiKeyValue.PadRight(8), 8).ToCharArray Else .MpiKeyValue = VBStrToHPStr(Space(8), 8).ToCharArray
                            If Me.MpiName IsNot Nothing Then .MpiName = VBStrToHPStr(Me.MpiName.PadRight(30), 30).ToCharArray Else .MpiName = VBStrToHPStr(Space(30), 30).ToCharArray
                            If Me.MpiData IsNot Nothing Then .MpiData = VBStrToHPStr(Me.MpiData.PadRight(50), 50).ToCharArray Else .MpiData = VBStrToHPStr(Space(50), 50).ToCharArray

                            ' MpiAuditId is 4 wide here, against 8 in the QDBI layout.
                            If Me.MpiAuditId IsNot Nothing Then .MpiAuditId = VBStrToHPStr(Me.MpiAuditId.PadRight(4), 4).ToCharArray Else .MpiAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                            ' Audit date and time use the COMP converters here in place of the
                            ' unsigned-number ones.
                            .MpiAuditDate = VBDateToCOMP(Me.MpiAuditDate).ToCharArray
                            .MpiAuditTime = VarToCOMP(Me.MpiAuditTime, 8, 0).ToCharArray


                        End With
                        Return (sHPInt.AsString)
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure


End Class
