' Serializes a D_STORES record into one of two fixed-width record layouts, chosen by a format
' string: "QDBI" selects the QDBIStruct layout and every other value selects the HPStruct layout.
' AsString copies each public field, padded to the width its layout uses, into a Shared buffer
' structure and returns that buffer's string form. GetSize reports the marshaled size of the same
' buffer, so a caller can size a record for either layout. The QDBIStruct nested in D_SHIP_ADDRESS
' carries helpers that turn bytes into a one-character-per-byte string and strings into UTF-16
' bytes. Every routine shows a failure in a message box before raising it again as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

#Region "D_SHIP_ADDRESS"

    Partial Public Structure D_SHIP_ADDRESS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Maps each byte to one character through Chr, so the result has one character per
            ''' byte; for example, bytes 65,66 give "AB". A Nothing array instead yields spaces as
            ''' long as the marshaled size of sQDBIInt, so the caller still gets a record-width
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim _SizeOfQDBIStruct As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), _SizeOfQDBIStruct)
                    End If
                    Dim stringBuilder As New System.Text.StringBuilder()
                    Dim byteItem As Byte
                    For Each byteItem In byteArray
                        stringBuilder.Append(Chr(byteItem))
                    Next
                    Return stringBuilder.ToString()
                Catch ex As Exception
                    ' The failure is shown to the user first, then raised again as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox(String.Concat("Error in ByteArrayToString.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in ByteArrayToString.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and no
            ''' byte-order mark, so "AB" gives 65,0,66,0; this is twice the length ByteArrayToString
            ''' reads back per character. A Nothing string makes GetBytes throw, which lands in the
            ''' Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox(String.Concat("Error in StringToByteArray.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in StringToByteArray.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try
            End Function
        End Structure

    End Structure

#End Region

#Region "D_STORES"

    Partial Public Structure D_STORES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing in a default-constructed value; only the Sub New below
        ''' creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' AsString copies these fields into the layout buffers. Zero, RefDist1, No1 and Dist are
        ''' written only in the HP layout, and all the others are written in both.
        ''' </summary>
        Public RefDist As String
        Public No As String
        Public Zero As String
        Public RefDist1 As String
        Public No1 As String
        Public LineNo As String
        Public Dist As String
        Public YrNo As String
        ''' <summary>
        ''' DateStamp and AuditDate are not padded; they pass through VBDateToHPUnsignedNum for QDBI
        ''' and VBDateToCOMP for the HP layout.
        ''' </summary>
        Public DateStamp As Date
        Public SkNo As String
        Public DescFlag As String
        Public Desc As String
        Public Fund As String
        Public Flag As String
        Public Quantity As String
        Public Acctclass As String
        ''' <summary>
        ''' Both amounts are passed with 13 and 2 in either layout, through VarToQDBISignedNum or
        ''' VarToCOMP3.
        ''' </summary>
        Public Amount As Double
        Public Amount1 As Double
        Public Version As String
        Public DelFlag As String
        Public Rfu As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' One HPStruct and one QDBIStruct serve every D_STORES value. AsString sets each field it
        ''' uses before reading the result, so the output reflects the current instance, but calls
        ''' running at the same time write into the same buffer.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the argument only selects this
        ''' constructor and its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased before the comparison, as in AsString.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' A format such as " qdbi " matches here, giving the QDBI buffer size.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox(String.Concat("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try
            Else
                ' Any other format, including an empty string or Nothing, gets the HP size, the
                ' same fallback AsString uses.
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox(String.Concat("Error in GetSizeMPE.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in GetSizeMPE.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try
            End If

        End Function
        ''' <summary>
        ''' The layout is chosen by the same trimmed, upper-cased comparison as in GetSize, so a
        ''' given format string always pairs with the size GetSize reports.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim _DataFormatString As String

            _DataFormatString = Trim(UCase(DataFormatString))

            If _DataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' RefDist is widened to 3 characters here through InflateString with "0"
                        ' and False, rather than through VBStrToHPStr; the HP layout keeps it at 2
                        ' characters.
                        If RefDist IsNot Nothing Then .RefDist = InflateString(RefDist.PadRight(3), 3, "0", False) Else .RefDist = InflateString(Space(3), 3, "0", False)
                        ' For each string field, Nothing becomes Space(width); otherwise PadRight
                        ' lengthens a short value to the width. For example, No "12" becomes "12"
                        ' plus four spaces, while a value longer than the width reaches the
                        ' converter at full length.
                        If No IsNot Nothing Then .No = VBStrToHPStr(No.PadRight(6), 6) Else .No = VBStrToHPStr(Space(6), 6)
                        If LineNo IsNot Nothing Then .LineNo = VBStrToHPStr(LineNo.PadRight(4), 4) Else .LineNo = VBStrToHPStr(Space(4), 4)
                        ' YrNo takes 4 characters here and goes through VBStrToQDBIYear with
                        ' "XXXX"; the HP layout stores only 2 characters as a plain string.
                        If YrNo IsNot Nothing Then .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        .DateStamp = VBDateToHPUnsignedNum(DateStamp)
                        If SkNo IsNot Nothing Then .SkNo = VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = VBStrToHPStr(Space(6), 6)
                        If DescFlag IsNot Nothing Then .DescFlag = VBStrToHPStr(DescFlag.PadRight(2), 2) Else .DescFlag = VBStrToHPStr(Space(2), 2)
                        ' Some widths differ by layout: Desc is 40 here against 22, Acctclass 50
                        ' against 40, and AuditId 8 against 4. A width change in one branch leaves
                        ' the other unchanged.
                        If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(40), 40) Else .Desc = VBStrToHPStr(Space(40), 40)
                        If Fund IsNot Nothing Then .Fund = VBStrToHPStr(Fund.PadRight(8), 8) Else .Fund = VBStrToHPStr(Space(8), 8)
                        If Flag IsNot Nothing Then .Flag = VBStrToHPStr(Flag.PadRight(2), 2) Else .Flag = VBStrToHPStr(Space(2), 2)
                        If Quantity IsNot Nothing Then .Quantity = VBStrToHPStr(Quantity.PadRight(6), 6) Else .Quantity = VBStrToHPStr(Space(6), 6)
                        If Acctclass IsNot Nothing Then .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = VBStrToHPStr(Space(50), 50)
                        .Amount = VarToQDBISignedNum(Amount, 13, 2)
                        .Amount1 = VarToQDBISignedNum(Amount1, 13, 2)
                        If Version IsNot Nothing Then .Version = VBStrToHPStr(Version.PadRight(1), 1) Else .Version = VBStrToHPStr(Space(1), 1)
                        If DelFlag IsNot Nothing Then .DelFlag = VBStrToHPStr(DelFlag.PadRight(1), 1) Else .DelFlag = VBStrToHPStr(Space(1), 1)
                        If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(30), 30) Else .Rfu = VBStrToHPStr(Space(30), 30)
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                        ' AuditTime is an Integer passed with 8 and 0 through VarToHPUnsignedNum;
                        ' the HP branch uses VarToCOMP with the same arguments.
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' The returned text comes from the buffer's own AsString after every field
                        ' above has been assigned.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox(String.Concat("Error in public AsString.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in public AsString.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try

            Else
                Try
                    With sHPInt
                        ' The HP layout writes every string field, including Zero, RefDist1, No1
                        ' and Dist, which the QDBI branch skips.
                        If RefDist IsNot Nothing Then .RefDist = VBStrToHPStr(RefDist.PadRight(2), 2) Else .RefDist = VBStrToHPStr(Space(2), 2)
                        If No IsNot Nothing Then .No = VBStrToHPStr(No.PadRight(6), 6) Else .No = VBStrToHPStr(Space(6), 6)
                        If Zero IsNot Nothing Then .Zero = VBStrToHPStr(Zero.PadRight(4), 4) Else .Zero = VBStrToHPStr(Space(4), 4)
                        If RefDist1 IsNot Nothing Then .RefDist1 = VBStrToHPStr(RefDist1.PadRight(2), 2) Else .RefDist1 = VBStrToHPStr(Space(2), 2)
                        If No1 IsNot Nothing Then .No1 = VBStrToHPStr(No1.PadRight(6), 6) Else .No1 = VBStrToHPStr(Space(6), 6)
                        If LineNo IsNot Nothing Then .LineNo = VBStrToHPStr(LineNo.PadRight(4), 4) Else .LineNo = VBStrToHPStr(Space(4), 4)
                        If Dist IsNot Nothing Then .Dist = VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = VBStrToHPStr(Space(2), 2)
                        If YrNo IsNot Nothing Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = VBStrToHPStr(Space(2), 2)
                        ' DateStamp uses VBDateToCOMP in this layout instead of
                        ' VBDateToHPUnsignedNum.
                        .DateStamp = VBDateToCOMP(DateStamp)
                        If SkNo IsNot Nothing Then .SkNo = VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = VBStrToHPStr(Space(6), 6)
                        If DescFlag IsNot Nothing Then .DescFlag = VBStrToHPStr(DescFlag.PadRight(2), 2) Else .DescFlag = VBStrToHPStr(Space(2), 2)
                        If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(22), 22) Else .Desc = VBStrToHPStr(Space(22), 22)
                        If Fund IsNot Nothing Then .Fund = VBStrToHPStr(Fund.PadRight(8), 8) Else .Fund = VBStrToHPStr(Space(8), 8)
                        If Flag IsNot Nothing Then .Flag = VBStrToHPStr(Flag.PadRight(2), 2) Else .Flag = VBStrToHPStr(Space(2), 2)
                        If Quantity IsNot Nothing Then .Quantity = VBStrToHPStr(Quantity.PadRight(6), 6) Else .Quantity = VBStrToHPStr(Space(6), 6)
                        If Acctclass IsNot Nothing Then .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = VBStrToHPStr(Space(40), 40)
                        ' Amounts use VarToCOMP3 here, while AuditTime below uses VarToCOMP.
                        .Amount = VarToCOMP3(Amount, 13, 2)
                        .Amount1 = VarToCOMP3(Amount1, 13, 2)
                        If Version IsNot Nothing Then .Version = VBStrToHPStr(Version.PadRight(1), 1) Else .Version = VBStrToHPStr(Space(1), 1)
                        If DelFlag IsNot Nothing Then .DelFlag = VBStrToHPStr(DelFlag.PadRight(1), 1) Else .DelFlag = VBStrToHPStr(Space(1), 1)
                        If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(30), 30) Else .Rfu = VBStrToHPStr(Space(30), 30)
                        .AuditDate = VBDateToCOMP(AuditDate)
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        ' The same Shared buffer is returned for every HP-format call, refilled
                        ' field by field beforehand.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' As in the QDBI branch, the message box runs before the ApplicationException
                    ' reaches the caller.
                    MsgBox(String.Concat("Error in public AsString.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                    Throw New ApplicationException(String.Concat("Error in public AsString.  Class>GLDSYS and structure>D_STORES.  message>", ex.Message.ToString(), "<stacktrace>", ex.StackTrace.ToString()))
                End Try

            End If

        End Function

    End Structure

#End Region

End Class
