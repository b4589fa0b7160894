' Turns a D_FORM_CONTROL record into a fixed-width string image in one of two layouts, chosen by a
' format name: "QDBI", or any other name for the HP layout. AsString copies each public field
' through a QSSHPNET conversion helper into one of two shared staging structures, sQDBIInt or
' sHPInt, and returns that structure's own AsString. GetSize reports the marshalled size of the
' same staging structure. The two total arrays must be sized, as the New(dummy) constructor does,
' before AsString is called, since it reads indexes 0 to 4. Every failure shows a message box and
' is then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On
Imports System
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


#Region "PERPAY Datasets"

    ''' <summary>
    ''' Record structure for TEST Dataset
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure D_EMP_TEST
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Holds a QDBIStruct structure. Used to dimension the record without
        ''' having to parse the entire field list
        ''' </summary>
        ''' <remarks>Used with GetSize method</remarks>
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Changes ByteArray to VBString. 
            ''' </summary>
            ''' <param name="byteArray">ByteArray string</param>
            ''' <returns>String</returns>
            ''' <remarks>Not an async method</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim returnedString As String
                Try

                    Dim structSize As Integer

                    ' The marshalled size of sQDBIInt is only used when no bytes are given. A
                    ' Nothing array then yields a string of that many spaces, so the caller still
                    ' gets a blank of record length.
                    structSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        returnedString = New String(CChar(Space(1)), structSize)
                        Exit Try
                    End If

                    Dim charArray As New StringBuilder

                    ' Each byte becomes one character through Chr, so the result has exactly as
                    ' many characters as the array has bytes. An empty array gives an empty
                    ' string.
                    For Each b As Byte In byteArray
                        charArray.Append(Chr(b))
                    Next

                    returnedString = charArray.ToString()

                Catch ex As Exception
                    ' The error is shown to the user first and then rethrown. The new
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as an inner exception.
                    MsgBox("Error in ByteArrayToString. " & " " & _
                      "Class>PERPAY and structure>D_EMP_TEST. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString. " & " " & _
                                    "Class>PERPAY and structure>D_EMP_TEST. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return returnedString
            End Function

            ''' <summary>
            ''' Used to marshal the received body
            ''' </summary>
            ''' <param name="str">VB String</param>
            ''' <returns> returns a Byte array</returns>
            ''' <remarks>Not an async method</remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, low byte first, so this does
                    ' not undo ByteArrayToString. For example, "AB" becomes 65,0,66,0, which
                    ' ByteArrayToString turns into four characters with a Chr(0) after each
                    ' letter. A Nothing string makes GetBytes throw, which ends in the
                    ' ApplicationException below.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray. " & " " & _
                      "Class>PERPAY and structure>D_EMP_TEST. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray. " & " " & _
                                    "Class>PERPAY and structure>D_EMP_TEST. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    ''' <summary>
    ''' Record structure for FORM_CONTROL Dataset
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential)> _
    Partial Public Structure D_FORM_CONTROL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never read by AsString, so they never appear in either
        ''' string image.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DfcDiSsn As String
        Public DfcRefYear As String
        Public DfcFormNo As Integer
        ''' <summary>
        ''' DfcRefDist and DfcRefYear2 are only used by the HP layout; the QDBI branch of AsString
        ''' skips them.
        ''' </summary>
        Public DfcRefDist As String
        Public DfcRefYear2 As String
        Public DfcNo As String
        Public DfcSite As String
        Public DfcFormType As String
        Public Filler As String
        Public DfcDateStart As DateTime
        Public DfcDateEnd As DateTime
        ''' <summary>
        ''' The New(dummy) constructor sizes each total array with ReDim (4), giving five elements,
        ''' 0 to 4. AsString maps these to the _1 to _5 fields of the staging structures.
        ''' </summary>
        <ArraySize(4)> _
        Public DfcControlTotals() As Double
        <ArraySize(4)> _
        Public DfcCalcTotals() As Double
        Public DfcAuditId As String
        Public DfcAuditDate As DateTime
        Public DfcAuditTime As Integer

        ''' <summary>
        ''' Both staging structures are shared by every D_FORM_CONTROL value. Each AsString call
        ''' overwrites the fields the previous call left and reads them straight back, and GetSize
        ''' measures these same instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Initializes the record and its arrays
        ''' </summary>
        ''' <param name="dummy">Not used</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' Visual Basic does not allow a structure to declare a parameterless Sub New, so the
            ' unused dummy argument is what lets this constructor exist. A record made with the
            ' default constructor has Nothing arrays, and AsString on it fails at the first total.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim DfcControlTotals(4)
            ReDim DfcCalcTotals(4)
        End Sub

        ''' <summary>
        ''' Size of the record in the given data format
        ''' </summary>
        ''' <param name="DataFormatString">QDBI or other</param>
        ''' <returns>Record size</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim recordSize As Integer
            ' Trimmed, upper-cased match, as in AsString: "qdbi" or " QDBI" return the QDBI
            ' size, while Nothing returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The size comes from the staging structure of the chosen layout, not from
                ' D_FORM_CONTROL itself, whose public fields include object references and arrays.
                Try
                    recordSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI. " & " " & _
                      "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI. " & " " & _
                                    "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    recordSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE. " & " " & _
                      "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE. " & " " & _
                                    "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return recordSize
        End Function

        ''' <summary>
        ''' string representation of the record in the given data format
        ''' </summary>
        ''' <param name="DataFormatString">QDBI or other</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim returnedString As String
            ' Both branches below test this normalized value, so the format name is matched the
            ' same way as in GetSize.
            Dim dataFormat As String = Trim(UCase(DataFormatString))
            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is padded with PadRight to its layout width, and a
                        ' Nothing field is replaced by that many spaces, so the helper always
                        ' receives a non-null string at least that long. PadRight never cuts, so a
                        ' longer value reaches the helper at full length. For example, DfcNo "A1"
                        ' is passed as "A1  ", while "ABCDE" is passed unchanged with width 4.
                        If DfcDiSsn IsNot Nothing Then
                            .DfcDiSsn = QSSHPNET.InflateString(DfcDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .DfcDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If DfcRefYear IsNot Nothing Then
                            ' The QDBI layout gives the reference year four characters and its own
                            ' year helper. The HP layout copies only two characters as a plain
                            ' string.
                            .DfcRefYear = QSSHPNET.VBStrToQDBIYear(DfcRefYear.PadRight(4), "XXXX")
                        Else
                            .DfcRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' DfcFormNo is converted with the same helper and the same 6 and 0
                        ' arguments in both layouts.
                        .DfcFormNo = QSSHPNET.VarToHPUnsignedNum(DfcFormNo, 6, 0)
                        If DfcNo IsNot Nothing Then
                            .DfcNo = QSSHPNET.VBStrToHPStr(DfcNo.PadRight(4), 4)
                        Else
                            .DfcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DfcSite IsNot Nothing Then
                            .DfcSite = QSSHPNET.VBStrToHPStr(DfcSite.PadRight(4), 4)
                        Else
                            .DfcSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DfcFormType IsNot Nothing Then
                            .DfcFormType = QSSHPNET.VBStrToHPStr(DfcFormType.PadRight(1), 1)
                        Else
                            .DfcFormType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' In this layout, dates and the audit time go through the HP
                        ' unsigned-number helper and totals through the QDBI signed helper. The HP
                        ' branch uses the COMP and COMP3 helpers for the same fields.
                        .DfcDateStart = QSSHPNET.VBDateToHPUnsignedNum(DfcDateStart)
                        .DfcDateEnd = QSSHPNET.VBDateToHPUnsignedNum(DfcDateEnd)
                        ' All ten totals use the same 5 and 2 arguments. Index n of each array
                        ' fills the field numbered n + 1, so DfcControlTotals(4) lands in
                        ' DfcControlTotals_5.
                        .DfcControlTotals_1 = QSSHPNET.VarToQDBISignedNum(DfcControlTotals(0), 5, 2)
                        .DfcControlTotals_2 = QSSHPNET.VarToQDBISignedNum(DfcControlTotals(1), 5, 2)
                        .DfcControlTotals_3 = QSSHPNET.VarToQDBISignedNum(DfcControlTotals(2), 5, 2)
                        .DfcControlTotals_4 = QSSHPNET.VarToQDBISignedNum(DfcControlTotals(3), 5, 2)
                        .DfcControlTotals_5 = QSSHPNET.VarToQDBISignedNum(DfcControlTotals(4), 5, 2)
                        .DfcCalcTotals_1 = QSSHPNET.VarToQDBISignedNum(DfcCalcTotals(0), 5, 2)
                        .DfcCalcTotals_2 = QSSHPNET.VarToQDBISignedNum(DfcCalcTotals(1), 5, 2)
                        .DfcCalcTotals_3 = QSSHPNET.VarToQDBISignedNum(DfcCalcTotals(2), 5, 2)
                        .DfcCalcTotals_4 = QSSHPNET.VarToQDBISignedNum(DfcCalcTotals(3), 5, 2)
                        .DfcCalcTotals_5 = QSSHPNET.VarToQDBISignedNum(DfcCalcTotals(4), 5, 2)
                        If DfcAuditId IsNot Nothing Then
                            ' The audit id is passed with width 8 here and width 4 in the HP
                            ' branch, so the two images hold it in fields of different size.
                            .DfcAuditId = QSSHPNET.VBStrToHPStr(DfcAuditId.PadRight(8), 8)
                        Else
                            .DfcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .DfcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DfcAuditDate)
                        .DfcAuditTime = QSSHPNET.VarToHPUnsignedNum(DfcAuditTime, 8, 0)
                    End With
                    ' The image is built by the staging structure from the values just assigned.
                    ' Because that structure is shared, the string must be taken here, before
                    ' another AsString call fills it again.
                    returnedString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString. " & " " & _
                      "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString. " & " " & _
                                    "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If DfcDiSsn IsNot Nothing Then
                            ' The HP layout keeps two characters for the id field as a plain
                            ' string, against three through InflateString in the QDBI layout.
                            .DfcDiSsn = QSSHPNET.VBStrToHPStr(DfcDiSsn.PadRight(2), 2)
                        Else
                            .DfcDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DfcRefYear IsNot Nothing Then
                            .DfcRefYear = QSSHPNET.VBStrToHPStr(DfcRefYear.PadRight(2), 2)
                        Else
                            .DfcRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DfcFormNo = QSSHPNET.VarToHPUnsignedNum(DfcFormNo, 6, 0)
                        If DfcRefDist IsNot Nothing Then
                            .DfcRefDist = QSSHPNET.VBStrToHPStr(DfcRefDist.PadRight(2), 2)
                        Else
                            .DfcRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DfcRefYear2 IsNot Nothing Then
                            .DfcRefYear2 = QSSHPNET.VBStrToHPStr(DfcRefYear2.PadRight(2), 2)
                        Else
                            .DfcRefYear2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DfcNo IsNot Nothing Then
                            .DfcNo = QSSHPNET.VBStrToHPStr(DfcNo.PadRight(4), 4)
                        Else
                            .DfcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DfcSite IsNot Nothing Then
                            .DfcSite = QSSHPNET.VBStrToHPStr(DfcSite.PadRight(4), 4)
                        Else
                            .DfcSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DfcFormType IsNot Nothing Then
                            .DfcFormType = QSSHPNET.VBStrToHPStr(DfcFormType.PadRight(1), 1)
                        Else
                            .DfcFormType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' COMP helpers convert the dates and the audit time here, and COMP3 the
                        ' totals, in place of the unsigned and signed helpers of the QDBI branch.
                        .DfcDateStart = QSSHPNET.VBDateToCOMP(DfcDateStart)
                        .DfcDateEnd = QSSHPNET.VBDateToCOMP(DfcDateEnd)
                        .DfcControlTotals_1 = QSSHPNET.VarToCOMP3(DfcControlTotals(0), 5, 2)
                        .DfcControlTotals_2 = QSSHPNET.VarToCOMP3(DfcControlTotals(1), 5, 2)
                        .DfcControlTotals_3 = QSSHPNET.VarToCOMP3(DfcControlTotals(2), 5, 2)
                        .DfcControlTotals_4 = QSSHPNET.VarToCOMP3(DfcControlTotals(3), 5, 2)
                        .DfcControlTotals_5 = QSSHPNET.VarToCOMP3(DfcControlTotals(4), 5, 2)
                        .DfcCalcTotals_1 = QSSHPNET.VarToCOMP3(DfcCalcTotals(0), 5, 2)
                        .DfcCalcTotals_2 = QSSHPNET.VarToCOMP3(DfcCalcTotals(1), 5, 2)
                        .DfcCalcTotals_3 = QSSHPNET.VarToCOMP3(DfcCalcTotals(2), 5, 2)
                        .DfcCalcTotals_4 = QSSHPNET.VarToCOMP3(DfcCalcTotals(3), 5, 2)
                        .DfcCalcTotals_5 = QSSHPNET.VarToCOMP3(DfcCalcTotals(4), 5, 2)
                        ' Only the first four characters' width is given for the audit id in this
                        ' layout, against eight in QDBI, with the same blank fallback for Nothing.
                        If DfcAuditId IsNot Nothing Then
                            .DfcAuditId = QSSHPNET.VBStrToHPStr(DfcAuditId.PadRight(4), 4)
                        Else
                            .DfcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .DfcAuditDate = QSSHPNET.VBDateToCOMP(DfcAuditDate)
                        .DfcAuditTime = QSSHPNET.VarToCOMP(DfcAuditTime, 8, 0)
                    End With
                    ' As in the QDBI branch, the string is read straight from the shared sHPInt
                    ' just filled, so it reflects only this record's values.
                    returnedString = sHPInt.AsString()
                Catch ex As Exception
                    ' A missing total array lands here as well as any helper failure. The user
                    ' sees the message box before the ApplicationException reaches the caller.
                    MsgBox("Error in public AsString. " & " " & _
                      "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                      " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString. " & " " & _
                                    "Class>PERPAY and structure>D_FORM_CONTROL. " & _
                                        " message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' returnedString is only reached after one branch has assigned it, since every failure
            ' path throws instead of falling through.
            Return returnedString
        End Function

    End Structure

#End Region

End Class
