' Builds the fixed-width text image of an M_INS_ED_COMP record, in the QDBI layout or, for any
' other format string, the HP layout. AsString pads each field to its width and passes it through
' a QSSHPNET conversion into one of two shared scratch structures. It then returns that
' structure's own AsString as the result. GetSize reports the marshaled size of the same scratch
' structure. Because the scratch structures are Shared, all instances write into the same two
' buffers, and each AsString call overwrites what the previous call left there.
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Public Structure M_INS_ED_COMP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The argument is ignored, and Me.New() zeroes every field first. Only this constructor
        ''' allocates Tag and ExtraData. A record made with New M_INS_ED_COMP(), or left at its
        ''' default value, has both fields as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Tag As Object      ' Use to tag anything you want any way
        ''' <summary>
        ''' AsString and GetSize never read ExtraData, Tag or IsDirty, so none of them enters the
        ''' record image.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ' Use a simple IsDirty Flag to tell if to screen this record to output.
        Public IsDirty As Boolean

#Region "QDBI and MPE Strings"
        ''' <summary>
        ''' These structures exist once for all instances of the structure. AsString fills one of
        ''' them field by field and reads its image back, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region 'TELTANOR-VB-CPYLIB.LBPERPAYLIB-CreationAndStrings -- added strings, sqdbiint, etc.
        ''' <summary>
        ''' Compares DataFormatString after the same Trim and UCase that AsString applies, so
        ''' "qdbi" gets the QDBI size here, matching the QDBI image AsString builds.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the declared layout of the boxed instance, not the
                    ' contents of its arrays. The answer therefore stays the same as AsString
                    ' refills the structure, and it is available before any AsString call.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function ' Shared Function GetSize(ByVal DataFormatString As String) As Integer
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Empty, Nothing or unrecognised format strings fall to Case Else and produce the HP
        ''' image. A failure in any conversion shows a message box and is rethrown as
        ''' ApplicationException.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With LorroZo.Databases.PERPAY.M_INS_ED_COMP.sQDBIInt
                            If (Me.Dist IsNot Nothing) Then
                                ' A Nothing Dist becomes three spaces. PadRight only lengthens, so
                                ' "7" reaches InflateString as "7" plus two spaces, with width 3.
                                ' A value longer than three characters is passed at its full
                                ' length.
                                .Dist = CType(QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False), Char())
                            Else
                                .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' Code goes through VarToHPUnsignedNum with arguments 8 and 0 in both
                            ' branches.
                            .Code = CType(QSSHPNET.VarToHPUnsignedNum(Me.Code, 8, 0), Char())
                            If (Me.Name IsNot Nothing) Then
                                ' Each string field follows the same rule. Nothing becomes spaces
                                ' of the field width, and any other value is right-padded to that
                                ' width before VBStrToHPStr. For Name the width is 30.
                                .Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If (Me.NameAbbr IsNot Nothing) Then
                                .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                            Else
                                .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If (Me.MaxHours IsNot Nothing) Then
                                .MaxHours = CType(QSSHPNET.VBStrToHPStr(Me.MaxHours.PadRight(4), 4), Char())
                            Else
                                .MaxHours = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (Me.AuditId IsNot Nothing) Then
                                ' QDBI gives AuditId 8 characters, so "AB" is sent as "AB" plus
                                ' six spaces. The HP branch below pads the same value only to 4.
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
                            ' The image is taken only after every field above has been written
                            ' into the shared sQDBIInt.
                            AsString = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                Case Else
                    Try
                        With LorroZo.Databases.PERPAY.M_INS_ED_COMP.sHPInt
                            If (Me.Dist IsNot Nothing) Then
                                ' The HP Dist is 2 characters and goes through VBStrToHPStr. The
                                ' QDBI branch instead uses InflateString with width 3 and fill
                                ' "0".
                                .Dist = CType(QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2), Char())
                            Else
                                .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .Code = CType(QSSHPNET.VarToHPUnsignedNum(Me.Code, 8, 0), Char())
                            If (Me.Name IsNot Nothing) Then
                                .Name = CType(QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                            Else
                                .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If (Me.NameAbbr IsNot Nothing) Then
                                .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                            Else
                                .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If (Me.MaxHours IsNot Nothing) Then
                                .MaxHours = CType(QSSHPNET.VBStrToHPStr(Me.MaxHours.PadRight(4), 4), Char())
                            Else
                                .MaxHours = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (Me.AuditId IsNot Nothing) Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' AuditDate and AuditTime use VBDateToCOMP and VarToCOMP here, in
                            ' place of the unsigned-number helpers of the QDBI branch.
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(Me.AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0), Char())
                            ' Returns the HP image from the shared sHPInt once its fields are set.
                            ' A later AsString call on any instance overwrites sHPInt.
                            AsString = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select
        End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    End Structure

End Class
