' Serializes a D_METADATA record into a fixed-width character string in one of two layouts chosen
' by a format name. "QDBI", after trimming and uppercasing, picks the QDBI layout, and any other
' value, Nothing included, picks the HP layout. AsString copies each public field into the
' matching shared staging structure, sQDBIInt or sHPInt. Text is space-padded to a fixed width,
' while numbers and dates go through the QSSHPNET helpers; the method then returns that
' structure's own AsString. GetSize reports Marshal.SizeOf of the same staging structure for the
' same format choice, and every error is shown in a message box and rethrown as an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    ''' <summary>
    ''' sort of like the Table BO for the D_METADATA dataset.
    ''' </summary>
    ''' <remarks>fields are original in-case and may need to be converted to VB standard camelCase for your project.
    ''' usage note: keep this distinct and typed code makes it more obvious that string encoding is required when read, written or marshalled.</remarks>
    Partial Public Structure D_METADATA
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are reference fields, so a D_METADATA made with the default structure
        ''' initializer leaves both Nothing; only the String constructor below allocates them.
        ''' </summary>
        Public [Tag] As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The argument is ignored; calling this constructor is what gives Tag and ExtraData real
        ''' objects before they are used.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            MyClass.Tag = New Object
            MyClass.ExtraData = New Dictionary(Of String, Object)
        End Sub
        Public IsDirty As Boolean
#Region " variables "
#End Region
#Region " static variables "
#End Region

#Region "Sizeof"
        ''' <summary>
        ''' The comparison trims and uppercases, as AsString does, so " qdbi " selects QDBI.
        ''' Nothing therefore returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer 'IMasterFileStructure.GetSize
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the instance measures the unmanaged layout declared for
                    ' the QDBI staging structure, not its managed size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The user sees the error first; the new ApplicationException carries the
                    ' original message and stack trace only as text, not as InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The HP branch labels itself GetSizeMPE in the error text, so search for that
                    ' name when tracing a failure here.
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region

#Region "As String"
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Normalizing once here means " qdbi" and "QDBI" both take the QDBI branch, while any
            ' other value, an empty string included, builds the HP layout.
            Dim sTmp As String = Trim(UCase(DataFormatString))
            If sTmp = "QDBI" Then
                Try
                    ' sQDBIInt is shared, the same structure GetSize measures, so each call
                    ' overwrites whatever the previous call left in it before serializing.
                    With sQDBIInt
                        ' Every text field follows one pattern: pad to the field width, then
                        ' convert with VBStrToHPStr at that width, and a Nothing field becomes all
                        ' spaces. For example a Key of "AB12" becomes "AB12" followed by 74
                        ' spaces, 78 in all. PadRight never shortens, so a longer value reaches
                        ' VBStrToHPStr at its full length.
                        If Me.Key IsNot Nothing Then
                            .Key = CType(QSSHPNET.VBStrToHPStr((Me.Key).PadRight(78), 78), Char())
                        Else
                            .Key = CType(QSSHPNET.VBStrToHPStr(Space(78), 78), Char())
                        End If

                        If Me.Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr((Me.Desc).PadRight(60), 60), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                        End If

                        ' In this layout numeric fields go through VarToHPUnsignedNum with 8
                        ' digits and 0 decimals, where the HP branch uses VarToCOMP with the same
                        ' digits.
                        .Seq = CType(QSSHPNET.VarToHPUnsignedNum(Me.Seq, 8, 0), Char()) '8 0 (Unsigned Number)

                        If Me.Caption IsNot Nothing Then
                            .Caption = CType(QSSHPNET.VBStrToHPStr((Me.Caption).PadRight(60), 60), Char())
                        Else
                            .Caption = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                        End If

                        .Length = CType(QSSHPNET.VarToHPUnsignedNum(Me.Length, 8, 0), Char()) '8 0 (Unsigned Number)

                        If Me.LegalValues IsNot Nothing Then
                            .LegalValues = CType(QSSHPNET.VBStrToHPStr((Me.LegalValues).PadRight(128), 128), Char())
                        Else
                            .LegalValues = CType(QSSHPNET.VBStrToHPStr(Space(128), 128), Char())
                        End If

                        If Me.AuditId IsNot Nothing Then
                            ' AuditId is 8 characters wide in the QDBI layout but only 4 in the HP
                            ' layout below.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr((Me.AuditId).PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        ' Dates use their own helper rather than the numeric converter applied to
                        ' AuditTime just below.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate), Char()) '8 0 D (VB Date)

                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char()) '8 0 (Integer)

                        If Me.Required IsNot Nothing Then
                            .Required = CType(QSSHPNET.VBStrToHPStr((Me.Required).PadRight(1), 1), Char())
                        Else
                            .Required = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Me.Numeric IsNot Nothing Then
                            .Numeric = CType(QSSHPNET.VBStrToHPStr((Me.Numeric).PadRight(1), 1), Char())
                        Else
                            .Numeric = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Me.Filler IsNot Nothing Then
                            .Filler = CType(QSSHPNET.VBStrToHPStr((Me.Filler).PadRight(18), 18), Char())
                        Else
                            .Filler = CType(QSSHPNET.VBStrToHPStr(Space(18), 18), Char())
                        End If

                    End With
                    ' The result is the staging structure's own serialization of the values just
                    ' assigned; GetSize("QDBI") measures this same structure.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch fills the same text fields at the same widths except AuditId,
                    ' and also sets Rfu50.
                    With sHPInt
                        If Me.Key IsNot Nothing Then
                            .Key = CType(QSSHPNET.VBStrToHPStr((Me.Key).PadRight(78), 78), Char())
                        Else
                            .Key = CType(QSSHPNET.VBStrToHPStr(Space(78), 78), Char())
                        End If

                        If Me.Desc IsNot Nothing Then
                            .Desc = CType(QSSHPNET.VBStrToHPStr((Me.Desc).PadRight(60), 60), Char())
                        Else
                            .Desc = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                        End If

                        ' Seq, Length and AuditTime use VarToCOMP with 8 digits and 0 decimals
                        ' here, and AuditDate uses VBDateToCOMP, instead of the unsigned-number
                        ' helpers of the QDBI branch.
                        .Seq = CType(QSSHPNET.VarToCOMP(Me.Seq, 8, 0), Char()) '8 0 (Unsigned Number)

                        If Me.Caption IsNot Nothing Then
                            .Caption = CType(QSSHPNET.VBStrToHPStr((Me.Caption).PadRight(60), 60), Char())
                        Else
                            .Caption = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                        End If

                        .Length = CType(QSSHPNET.VarToCOMP(Me.Length, 8, 0), Char()) '8 0 (Unsigned Number)

                        If Me.LegalValues IsNot Nothing Then
                            .LegalValues = CType(QSSHPNET.VBStrToHPStr((Me.LegalValues).PadRight(128), 128), Char())
                        Else
                            .LegalValues = CType(QSSHPNET.VBStrToHPStr(Space(128), 128), Char())
                        End If

                        If Me.AuditId IsNot Nothing Then
                            ' With a width of 4, an AuditId of "AB" becomes "AB" plus 2 spaces
                            ' here, while the QDBI branch pads the same value to 8.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr((Me.AuditId).PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(Me.AuditDate), Char()) '8 0 D (VB Date)

                        .AuditTime = CType(QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0), Char()) '8 0 (Integer)

                        If Me.Required IsNot Nothing Then
                            .Required = CType(QSSHPNET.VBStrToHPStr((Me.Required).PadRight(1), 1), Char())
                        Else
                            .Required = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Me.Numeric IsNot Nothing Then
                            .Numeric = CType(QSSHPNET.VBStrToHPStr((Me.Numeric).PadRight(1), 1), Char())
                        Else
                            .Numeric = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Me.Filler IsNot Nothing Then
                            .Filler = CType(QSSHPNET.VBStrToHPStr((Me.Filler).PadRight(18), 18), Char())
                        Else
                            .Filler = CType(QSSHPNET.VBStrToHPStr(Space(18), 18), Char())
                        End If

                        ' Rfu50 is set only in this branch; the QDBI branch never assigns it, and
                        ' a Nothing value gives 50 spaces.
                        If Me.Rfu50 IsNot Nothing Then
                            .Rfu50 = CType(QSSHPNET.VBStrToHPStr((Me.Rfu50).PadRight(50), 50), Char())
                        Else
                            .Rfu50 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                    End With
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_METADATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

    End Structure
End Class
