' Turns a PERPAY employee-assignment record, held in ordinary .NET fields, into one of two
' fixed-width text layouts (QDBI or the default NSK one) for code working through
' IMasterfileRetriever. AsString pads and converts each field with shared helper functions, copies
' it into a Shared layout structure (sQDBIInt or sHPInt) and returns that structure's own string
' form. GetSize reports the marshalled size of the same structure. A record must be built with
' New(dummy) so that PatEaDOW and ExtraData exist before AsString runs. A second partial block
' gives D_EMP_ABT_LV_CAT's private QDBIStruct two byte/string helpers, and each Try block shows a
' message box and then rethrows as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Constants
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Public Structure D_EMP_ABT_LV_CAT
        Implements IMasterfileRetriever   'Beginning of Interface Block

        'End Interface Block

        Partial Private Structure QDBIStruct

            '************************************************************************
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                ' Builds the string one character per byte through Chr, so a 4-byte array gives a
                ' 4-character string. Bytes 0 to 127 map to the matching ASCII character, and
                ' higher bytes go through the current ANSI code page.
                Try
                    ' The size is taken before the null check but is used only when byteArray is
                    ' Nothing, to return a blank string as long as the marshalled sQDBIInt.
                    Dim byteCount As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' CChar(Space(1)) is a single space character, repeated byteCount times.
                        Return New String(CChar(Space(1)), byteCount)
                    End If
                    Dim sb As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    ' The dialog blocks until it is dismissed. The rethrown ApplicationException
                    ' carries the message and stack trace only as text, not as an InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding with default settings writes UTF-16 little-endian with no
                    ' byte order mark, two bytes per character, so "AB" gives the bytes 41 00 42
                    ' 00. A Nothing str makes GetBytes throw ArgumentNullException, which the
                    ' Catch reports.
                    Return New Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            '************************************************************************
        End Structure
    End Structure
End Class

Partial Public Class PERPAY
    Partial Public Structure D_EMP_ASSIGN
        Implements IMasterfileRetriever   'Beginning of Interface Block

        ''' <summary>
        ''' Interface-block members. New(dummy) sets Tag and ExtraData; a record built with the
        ''' default constructor leaves them Nothing and IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean


        'End Interface Block
        Public PatEaDiSsn As String  'Native, is PATIENT_ID-DI-SSN SsnCode PIC XXX. 
        ''' <summary>
        ''' Written only in the NSK layout, as a one-digit unsigned number.
        ''' </summary>
        Public PatEaSsn0 As Integer   'Enum, not implemented, is PATIENT_ID-SSN-0 SsnCode PIC 9. 
        ''' <summary>
        ''' Written as a nine-digit unsigned number in both layouts.
        ''' </summary>
        Public PatEaSsn As Integer   'Enum, not implemented, is PATIENT_ID-SSN-1-9 SsnCode PIC 9(9). 
        Public PatEaAssgnDi As String  'Native, is PAT-EA-ASSGN-DI DiCode PIC XX. 
        Public PatEaAssgnCode As String  'Native, is PAT-EA-ASSGN-CODE X(8). 
        Public PatEaDi As String  'Native, is PAT-EA-DI-CODE DiCode PIC XX. 
        Public PatEaSch As String  'Native, is PAT-EA-SCHED X(4). 
        Public PatEaMinutes As String  'Native, is PAT-EA-MINUTES X(4). 
        ''' <summary>
        ''' VBFixedArray(5) and ReDim PatEaDOW(5) both give bounds 0 to 5. That makes six
        ''' one-character entries, which AsString writes to PatEaDOW_1 through PatEaDOW_6.
        ''' </summary>
        <ArraySize(5), VBFixedArray(5)>
        Public PatEaDOW() As String
        Public PatEaStartDate As Date
        Public PatEaEndDate As Date
        Public PatEaAuditId As String
        Public PatEaAuditDate As Date
        Public PatEaAuditTime As Integer

        ''' <summary>
        ''' Shared layout buffers, so every D_EMP_ASSIGN value fills the same instance. AsString
        ''' fills one and reads it back within a single call, and GetSize can measure it without any
        ''' record.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A Structure cannot declare its own parameterless Sub New, so the parameter only selects
        ''' this constructor. It allocates PatEaDOW, which AsString indexes without a null check.
        ''' </summary>
        Public Sub New(dummy As String)   'Must provide some parameter to distinguish from default new.  Actual param ignored.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 5 gives six elements, index 0 to 5, all Nothing until set.
            ' AsString sends a Nothing entry as one space.
            ReDim PatEaDOW(5)
        End Sub

        ''' <summary>
        ''' Shared, so a caller can size a buffer before any record exists. The value is the
        ''' marshalled size of the layout structure that AsString fills for the same format name,
        ''' not of this record.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The name is trimmed and uppercased first, as in AsString, so "qdbi" gets the QDBI
            ' size here as well as the QDBI layout in AsString. Any other value, including
            ' Nothing, gives the NSK size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Both branches handle each text field the same way. A non-Nothing value is right-padded
        ''' to the field width, Nothing becomes that many spaces, and the result goes through a
        ''' helper and CType into the Char() field. PadRight only widens: "AB" for an 8-wide field
        ''' becomes "AB" plus six spaces, while a longer value reaches the helper at full length
        ''' with the width passed beside it.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Trimming and uppercasing means " qdbi " selects QDBI, while any other text,
            ' including an empty string, falls to the NSK layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            If PatEaDiSsn IsNot Nothing Then
                                ' QDBI gives PatEaDiSsn three positions through InflateString with
                                ' "0" and False, where NSK uses VBStrToHPStr with two.
                                .PatEaDiSsn = CType(InflateString(PatEaDiSsn.PadRight(3), 3, "0", False), Char())
                            Else
                                .PatEaDiSsn = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If

                            ' QDBI has no PatEaSsn0, PatEaAssgnDi or PatEaDi; only the NSK branch
                            ' writes those three.
                            .PatEaSsn = CType(VarToHPUnsignedNum(PatEaSsn, 9, 0), Char())   'Discarding upper limit error message

                            If PatEaAssgnCode IsNot Nothing Then
                                .PatEaAssgnCode = CType(VBStrToHPStr(PatEaAssgnCode.PadRight(8), 8), Char())
                            Else
                                .PatEaAssgnCode = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If

                            If PatEaSch IsNot Nothing Then
                                .PatEaSch = CType(VBStrToHPStr(PatEaSch.PadRight(4), 4), Char())
                            Else
                                .PatEaSch = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If

                            If PatEaMinutes IsNot Nothing Then
                                .PatEaMinutes = CType(VBStrToHPStr(PatEaMinutes.PadRight(4), 4), Char())
                            Else
                                .PatEaMinutes = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If

                            ' PatEaDOW must be allocated. On a default-built record, PatEaDOW(0)
                            ' throws NullReferenceException, which the Catch below reports and
                            ' rethrows.
                            If PatEaDOW(0) IsNot Nothing Then
                                .PatEaDOW_1 = CType(VBStrToHPStr(PatEaDOW(0).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(1) IsNot Nothing Then
                                .PatEaDOW_2 = CType(VBStrToHPStr(PatEaDOW(1).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(2) IsNot Nothing Then
                                .PatEaDOW_3 = CType(VBStrToHPStr(PatEaDOW(2).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(3) IsNot Nothing Then
                                .PatEaDOW_4 = CType(VBStrToHPStr(PatEaDOW(3).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(4) IsNot Nothing Then
                                .PatEaDOW_5 = CType(VBStrToHPStr(PatEaDOW(4).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(5) IsNot Nothing Then
                                .PatEaDOW_6 = CType(VBStrToHPStr(PatEaDOW(5).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            ' QDBI stores the three dates with VBDateToHPUnsignedNum, where NSK
                            ' uses VBDateToCOMP. An unset Date field is passed as Date's default
                            ' value.
                            .PatEaStartDate = CType(VBDateToHPUnsignedNum(PatEaStartDate), Char())
                            .PatEaEndDate = CType(VBDateToHPUnsignedNum(PatEaEndDate), Char())
                            If PatEaAuditId IsNot Nothing Then
                                ' The QDBI audit id is eight wide; NSK's is four.
                                .PatEaAuditId = CType(VBStrToHPStr(PatEaAuditId.PadRight(8), 8), Char())
                            Else
                                .PatEaAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .PatEaAuditDate = CType(VBDateToHPUnsignedNum(PatEaAuditDate), Char())
                            ' Passed as an 8-digit unsigned number with 0 decimals; NSK sends the
                            ' same width through VarToCOMP.
                            .PatEaAuditTime = CType(VarToHPUnsignedNum(PatEaAuditTime, 8, 0), Char())   'Discarding upper limit error message
                        End With
                        ' Returns the text of the shared structure just filled, which keeps these
                        ' values until the next QDBI call overwrites them.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else   'Assume "NSK"
                    Try
                        With sHPInt
                            If PatEaDiSsn IsNot Nothing Then
                                ' Two positions here, against QDBI's three.
                                .PatEaDiSsn = CType(VBStrToHPStr(PatEaDiSsn.PadRight(2), 2), Char())
                            Else
                                .PatEaDiSsn = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If

                            ' One digit, no decimals; this field exists only in this layout.
                            .PatEaSsn0 = CType(VarToHPUnsignedNum(PatEaSsn0, 1, 0), Char())

                            .PatEaSsn = CType(VarToHPUnsignedNum(PatEaSsn, 9, 0), Char())   'Discarding upper limit error message

                            If PatEaAssgnDi IsNot Nothing Then
                                .PatEaAssgnDi = CType(VBStrToHPStr(PatEaAssgnDi.PadRight(2), 2), Char())
                            Else
                                .PatEaAssgnDi = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If PatEaAssgnCode IsNot Nothing Then
                                .PatEaAssgnCode = CType(VBStrToHPStr(PatEaAssgnCode.PadRight(8), 8), Char())
                            Else
                                .PatEaAssgnCode = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If

                            If PatEaDi IsNot Nothing Then
                                .PatEaDi = CType(VBStrToHPStr(PatEaDi.PadRight(2), 2), Char())
                            Else
                                .PatEaDi = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If PatEaSch IsNot Nothing Then
                                .PatEaSch = CType(VBStrToHPStr(PatEaSch.PadRight(4), 4), Char())
                            Else
                                .PatEaSch = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If

                            If PatEaMinutes IsNot Nothing Then
                                .PatEaMinutes = CType(VBStrToHPStr(PatEaMinutes.PadRight(4), 4), Char())
                            Else
                                .PatEaMinutes = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If

                            If PatEaDOW(0) IsNot Nothing Then
                                .PatEaDOW_1 = CType(VBStrToHPStr(PatEaDOW(0).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_1 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(1) IsNot Nothing Then
                                .PatEaDOW_2 = CType(VBStrToHPStr(PatEaDOW(1).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_2 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(2) IsNot Nothing Then
                                .PatEaDOW_3 = CType(VBStrToHPStr(PatEaDOW(2).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_3 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(3) IsNot Nothing Then
                                .PatEaDOW_4 = CType(VBStrToHPStr(PatEaDOW(3).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_4 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(4) IsNot Nothing Then
                                .PatEaDOW_5 = CType(VBStrToHPStr(PatEaDOW(4).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_5 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            If PatEaDOW(5) IsNot Nothing Then
                                .PatEaDOW_6 = CType(VBStrToHPStr(PatEaDOW(5).PadRight(1), 1), Char())
                            Else
                                .PatEaDOW_6 = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If

                            ' In this layout the dates and the audit time use the COMP converters.
                            .PatEaStartDate = CType(VBDateToCOMP(PatEaStartDate), Char())
                            .PatEaEndDate = CType(VBDateToCOMP(PatEaEndDate), Char())
                            If PatEaAuditId IsNot Nothing Then
                                ' Padded to four, half the QDBI width. A value longer than four
                                ' reaches VBStrToHPStr unshortened.
                                .PatEaAuditId = CType(VBStrToHPStr(PatEaAuditId.PadRight(4), 4), Char())
                            Else
                                .PatEaAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .PatEaAuditDate = CType(VBDateToCOMP(PatEaAuditDate), Char())
                            .PatEaAuditTime = CType(VarToCOMP(PatEaAuditTime, 8, 0), Char())
                        End With
                        ' sHPInt keeps these values until the next NSK call overwrites them.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        'End Interface Block      

    End Structure
End Class
