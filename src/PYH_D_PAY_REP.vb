' Holds one PYH_D_PAY_REP record as plain .NET fields and converts it to and from two fixed-width
' string formats, QDBI and HP. The format is chosen by a name that is trimmed and uppercased.
' AsString copies each field into one of two shared layout structures, converting strings, dates
' and the audit time to that layout's encoding, and then has the structure produce the string.
' FromString replaces the shared structure with one parsed from the input and decodes each field
' into a fresh record. ObjectToString and StringToObject expose this pair through
' IMasterfileRetriever, and because the layout structures are Shared, every instance and call uses
' the same two buffers.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure PYH_D_PAY_REP
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the dummy-argument constructor. A record made with
        ''' the default constructor has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

#Region "Declarations and Structure"

        Public IsDirty As Boolean
        '----------------------Referenced by Access-------------------------------------------------------------------------------
        Public PyprDiNo As String '<--pic X
        ''' <summary>
        ''' The pic comments give the target field widths. For example, PyprPayName is padded or
        ''' blank-filled to 6 characters before conversion.
        ''' </summary>
        Public PyprPayName As String '<--pic X(6)
        Public PyprDateStart As DateTime '<--pic 9(6) fmt:DT
        Public PyprDateEnd As DateTime '<--pic 9(6) fmt:DT
        Public PyprDiRepCycle As String '<--pic X(2)
        Public PyprReportCycle As String '<--pic X(12)
        Public PyprType As String '<--pic X(4)
        Public PyprRfu As String '<--pic X(50)
        Public PyprAuditId As String '<--pic X(8)
        Public PyprAuditDate As DateTime '<--pic 9(6) fmt:DT
        ''' <summary>
        ''' The audit time holds up to 8 digits. That always fits an Integer, since 99,999,999 is
        ''' below Integer.MaxValue.
        ''' </summary>
        Public PyprAuditTime As Integer '<--pic 9(8) fmt:TI

        ''' <summary>
        ''' These are shared scratch structures. AsString fills them field by field and FromString
        ''' replaces them, so calls on different records, or from different threads, touch the same
        ''' buffers.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#End Region

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so a String parameter is taken and
        ''' never read; FromString passes Nothing. MyClass.New() resets every field to its default
        ''' before Tag and ExtraData are created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            MyClass.New()
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString and FromString, the format name is trimmed and uppercased here, so
        ''' "qdbi" returns the QDBI size. Any name other than QDBI returns the HP record size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size comes from the shared instance's marshaled layout, not from field
                    ' contents, so it is constant for each format.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Every string field is handled the same way. Nothing becomes spaces of the field width,
        ''' and a shorter value is padded with trailing spaces; for example, PyprType "AB" becomes
        ''' "AB  " before conversion to its 4-character field.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            If Me.PyprDiNo Is Nothing Then
                                ' In QDBI the DI number is written to a three-character field
                                ' through InflateString with a "0" fill, while the HP branch
                                ' stores two plain characters. FromString later deflates the QDBI
                                ' form back to width 2.
                                .PyprDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            Else
                                .PyprDiNo = QSSHPNET.InflateString(Me.PyprDiNo.PadRight(3), 3, "0", False)
                            End If
                            If Me.PyprPayName Is Nothing Then
                                .PyprPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PyprPayName = QSSHPNET.VBStrToHPStr(Me.PyprPayName.PadRight(6), 6)
                            End If
                            ' QDBI dates are written as HP unsigned numerics, whereas the HP
                            ' branch uses COMP. A DateTime left at its default value is still
                            ' converted, not skipped.
                            .PyprDateStart = QSSHPNET.VBDateToHPUnsignedNum(Me.PyprDateStart)
                            .PyprDateEnd = QSSHPNET.VBDateToHPUnsignedNum(Me.PyprDateEnd)
                            If Me.PyprReportCycle Is Nothing Then
                                .PyprReportCycle = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                .PyprReportCycle = QSSHPNET.VBStrToHPStr(Me.PyprReportCycle.PadRight(12), 12)
                            End If
                            If Me.PyprType Is Nothing Then
                                .PyprType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PyprType = QSSHPNET.VBStrToHPStr(Me.PyprType.PadRight(4), 4)
                            End If
                            If Me.PyprRfu Is Nothing Then
                                .PyprRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            Else
                                .PyprRfu = QSSHPNET.VBStrToHPStr(Me.PyprRfu.PadRight(50), 50)
                            End If
                            If Me.PyprAuditId Is Nothing Then
                                ' The audit id is 8 characters wide in QDBI but only 4 in the HP
                                ' branch.
                                .PyprAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .PyprAuditId = QSSHPNET.VBStrToHPStr(Me.PyprAuditId.PadRight(8), 8)
                            End If
                            .PyprAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.PyprAuditDate)
                            ' The audit time is converted as an 8-digit unsigned number with 0
                            ' decimal places.
                            .PyprAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.PyprAuditTime, 8, 0)
                        End With
                        ' The filled shared structure produces the record string. The Catch below
                        ' covers both the field conversions and this serialization.
                        Return sQDBIInt.AsString
                        'Handle Exception	
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any other name, including an empty or missing one, uses the HP layout, matching
                ' GetSize.
                Case Else
                    Try
                        With sHPInt
                            If Me.PyprDiNo Is Nothing Then
                                .PyprDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .PyprDiNo = QSSHPNET.VBStrToHPStr(Me.PyprDiNo.PadRight(2), 2)
                            End If
                            If Me.PyprPayName Is Nothing Then
                                .PyprPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PyprPayName = QSSHPNET.VBStrToHPStr(Me.PyprPayName.PadRight(6), 6)
                            End If
                            ' HP dates and the audit time are encoded as COMP values rather than
                            ' unsigned numerics.
                            .PyprDateStart = QSSHPNET.VBDateToCOMP(Me.PyprDateStart)
                            .PyprDateEnd = QSSHPNET.VBDateToCOMP(Me.PyprDateEnd)
                            If Me.PyprDiRepCycle Is Nothing Then
                                .PyprDiRepCycle = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .PyprDiRepCycle = QSSHPNET.VBStrToHPStr(Me.PyprDiRepCycle.PadRight(2), 2)
                            End If
                            If Me.PyprReportCycle Is Nothing Then
                                .PyprReportCycle = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                .PyprReportCycle = QSSHPNET.VBStrToHPStr(Me.PyprReportCycle.PadRight(12), 12)
                            End If
                            If Me.PyprType Is Nothing Then
                                .PyprType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PyprType = QSSHPNET.VBStrToHPStr(Me.PyprType.PadRight(4), 4)
                            End If
                            If Me.PyprRfu Is Nothing Then
                                .PyprRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            Else
                                .PyprRfu = QSSHPNET.VBStrToHPStr(Me.PyprRfu.PadRight(50), 50)
                            End If
                            If Me.PyprAuditId Is Nothing Then
                                ' The HP layout keeps only 4 audit-id characters, so a longer id
                                ' is cut short by the 4-character field here.
                                .PyprAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PyprAuditId = QSSHPNET.VBStrToHPStr(Me.PyprAuditId.PadRight(4), 4)
                            End If
                            .PyprAuditDate = QSSHPNET.VBDateToCOMP(Me.PyprAuditDate)
                            .PyprAuditTime = QSSHPNET.VarToCOMP(Me.PyprAuditTime, 8, 0)
                        End With
                        ' The HP layout structure produces the record string in the same way as
                        ' the QDBI branch.
                        Return sHPInt.AsString
                        'Handle Exception	
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Nothing is read from Me; the result is built from str alone. The only lasting side
        ''' effect is that the shared layout structure now holds the parsed input.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_PAY_REP
            Try
                ' The dummy-argument constructor gives the result its own new Tag and an empty
                ' ExtraData dictionary.
                Dim RetVal As New PYH_D_PAY_REP(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The structure's FromString returns a new value. Assigning it back to
                        ' sQDBIInt is what makes the parsed fields readable below.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' DeflateString with width 2 and a "0" fill reduces the three-character
                        ' QDBI DI number to the two-character form.
                        RetVal.PyprDiNo = QSSHPNET.DeflateString(New [String](sQDBIInt.PyprDiNo), 2, "0", True)
                        RetVal.PyprPayName = QSSHPNET.HPStrToVBStr(New [String](sQDBIInt.PyprPayName))
                        RetVal.PyprDateStart = QSSHPNET.HPUnsignedNumToVBDate(New [String](sQDBIInt.PyprDateStart))
                        RetVal.PyprDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New [String](sQDBIInt.PyprDateEnd))
                        RetVal.PyprDiRepCycle = QSSHPNET.DeflateString(New [String](sQDBIInt.PyprDiNo), 2, "0", True)
                        RetVal.PyprReportCycle = QSSHPNET.HPStrToVBStr(New [String](sQDBIInt.PyprReportCycle))
                        RetVal.PyprType = QSSHPNET.HPStrToVBStr(New [String](sQDBIInt.PyprType))
                        RetVal.PyprRfu = QSSHPNET.HPStrToVBStr(New [String](sQDBIInt.PyprRfu))
                        RetVal.PyprAuditId = QSSHPNET.HPStrToVBStr(New [String](sQDBIInt.PyprAuditId))
                        RetVal.PyprAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New [String](sQDBIInt.PyprAuditDate))
                        ' The decoded unsigned number is converted with CInt. An 8-digit value
                        ' cannot exceed Integer range.
                        RetVal.PyprAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New [String](sQDBIInt.PyprAuditTime), 0))
                    Case Else
                        sHPInt = sHPInt.FromString(str)

                        ' HP strings are decoded with HPStrToVBStr, and dates and the audit time
                        ' are decoded from COMP.
                        RetVal.PyprDiNo = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprDiNo))
                        RetVal.PyprPayName = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprPayName))
                        RetVal.PyprDateStart = QSSHPNET.COMPToVBDate(New [String](sHPInt.PyprDateStart))
                        RetVal.PyprDateEnd = QSSHPNET.COMPToVBDate(New [String](sHPInt.PyprDateEnd))
                        RetVal.PyprDiRepCycle = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprDiRepCycle))
                        RetVal.PyprReportCycle = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprReportCycle))
                        RetVal.PyprType = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprType))
                        RetVal.PyprRfu = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprRfu))
                        RetVal.PyprAuditId = QSSHPNET.HPStrToVBStr(New [String](sHPInt.PyprAuditId))
                        RetVal.PyprAuditDate = QSSHPNET.COMPToVBDate(New [String](sHPInt.PyprAuditDate))
                        RetVal.PyprAuditTime = CInt(QSSHPNET.COMPToVar(New [String](sHPInt.PyprAuditTime), 0))
                End Select
                ' Returned by value, so the caller gets its own copy, independent of the shared
                ' structures.
                Return RetVal

            Catch ex As Exception
                ' The error is shown in a message box and then rethrown as an ApplicationException
                ' with the original message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_PAY_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Serializes this instance. The obj argument is not read, so callers must invoke this
        ''' method on the record they want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. Callers cast it back to
        ''' PYH_D_PAY_REP to read its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
