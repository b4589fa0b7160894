' Converts BACK_ORDER records between public .NET fields and fixed-width record strings in one of
' two layouts, chosen by a format name: "QDBI" picks the QDBI layout, and any other name picks the
' HP layout. AsString copies each field, padded to its width and converted by QSSHPNET helpers,
' into a shared layout structure, then returns that structure's own string form. GetSize reports
' the marshalled size of the same layouts. For BACK_ISSUE, the nested QDBIStruct gains helpers
' that read a record back from a string through unmanaged memory and convert between strings and
' byte arrays. Every method shows a failure in a message box and then raises an
' ApplicationException holding the original message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class STRSYS

    Partial Public Structure BACK_ISSUE
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Builds a new record from a string and leaves the current one unchanged. The padded
            ''' string is copied as ANSI bytes to unmanaged memory, and the structure is laid over
            ''' those bytes. Only the structure's own size is read, so a longer string is not
            ''' rejected, and its extra characters are ignored. For example, with a 100-byte record,
            ''' "ABC" is sent as "ABC" plus 97 spaces.
            ''' </summary>
            Friend Overloads Function FromString(ByVal str As String) As STRSYS.BACK_ISSUE.QDBIStruct
                Try
                    ' The whole record is read from the string, so a shorter string is first
                    ' padded with spaces to one full record of this size.
                    Dim StructSize As Integer = Marshal.SizeOf(Me)
                    'String to Globally Allocated Native Memory at ptr
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructSize)))
                    ' PtrToStructure copies the bytes into a new boxed QDBIStruct using its
                    ' declared field layout, and CType unboxes that copy.
                    Dim TempRecord As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The record now holds its own copy of the data, so the native buffer from
                    ' StringToHGlobalAnsi is freed before the result is returned.
                    Marshal.FreeHGlobal(ptr)
                    FromString = TempRecord
                Catch excep As Exception
                    ' The user sees the error first, and then a new exception is thrown so callers
                    ' still fail. The new exception carries the original text and stack trace as a
                    ' string, not the original exception object.
                    MsgBox("Error in Internal FromString.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character through Chr, so the string has exactly as many
            ''' characters as the array has bytes. Byte values above 127 are mapped through the
            ''' system ANSI code page. A Nothing array gives a blank string as long as the
            ''' marshalled QDBI record instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' nLen is used only for the Nothing case. A real array is converted at its own
                    ' length and is neither padded nor cut to the record size.
                    Dim nLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is a single space, repeated nLen times.
                        Return New String(CType(Space(1), Char), nLen)
                    End If
                    Dim stringBuilder As New StringBuilder()
                    Dim j As Byte
                    For Each j In byteArray
                        stringBuilder.Append(Chr(CInt(j)))
                    Next j
                    Return stringBuilder.ToString()
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes as little-endian UTF-16, two bytes per character, so "AB" gives the four
            ''' bytes 41 00 42 00. Passing that result to ByteArrayToString returns four characters,
            ''' not the original two. A Nothing string makes GetBytes throw, which ends in the
            ''' message box and ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "STRSYS" & " and structure>" & "BACK_ISSUE" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure BACK_ORDER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the unused argument
        ''' gives callers a way to have Tag and ExtraData created. A BACK_ORDER made by default
        ''' leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' AsString never reads Tag or ExtraData; they only carry caller data alongside the record
        ''' fields.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String
        Public SoNo As String
        ''' <summary>
        ''' Zero, the fields ending in 1, DiNo, WhNo, YrNo, SkDiNo, SkWhNo, SkYrNo and Rfu are
        ''' written only in the HP layout, and the QDBI branch of AsString leaves them out.
        ''' </summary>
        Public Zero As String
        Public RefDiNo1 As String
        Public RefWhNo1 As String
        Public RefYrNo1 As String
        Public SoNo1 As String
        Public LineNo As String
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkYrNo As String
        Public SkNo As String
        ''' <summary>
        ''' OrderAmt and OrderRcv go through a signed converter with 9 and 2 for QDBI. For HP they
        ''' go through an unsigned converter with 6 and 0, so how a sign or fraction survives
        ''' depends on the format chosen.
        ''' </summary>
        Public OrderAmt As Double
        Public OrderRcv As Double
        Public Desc As String
        Public Kind As String
        ''' <summary>
        ''' The three dates use a different encoder in each layout: VBDateToHPUnsignedNum for QDBI
        ''' and VBDateToCOMP for HP.
        ''' </summary>
        Public DateStamp As DateTime
        Public DateAdded As DateTime
        Public DateChged As DateTime
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public Rfu As String

        ''' <summary>
        ''' These two shared records act as scratch buffers. Every AsString call on any BACK_ORDER
        ''' fills one of them in place before returning its string, so all instances and threads
        ''' share the same storage. GetSize uses them only for their layout, so their contents do
        ''' not matter there.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' As in AsString, the name is trimmed and upper-cased before it is compared. "qdbi" or
        ''' " QDBI" returns the QDBI size, not the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any value other than QDBI, including an empty string, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size defined by the structure's layout,
                    ' which is the length a record string must have, not its managed size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared layout record chosen by the format name from this instance's fields and
        ''' returns that record's string; the public fields are not changed. Each string is
        ''' right-padded to its slot width before conversion, and Nothing becomes that many spaces.
        ''' PadRight only lengthens, so a longer value reaches the converter at full length. For
        ''' example, SoNo "12" goes in as "12" followed by four spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormat As String
            sFormat = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' With on a structure field writes straight into the shared field, because a
                    ' field, unlike a property result, is not a copy.
                    With sQDBIInt
                        If Not RefDiNo Is Nothing Then
                            ' In the QDBI layout RefDiNo is three characters wide, against two in
                            ' HP. It goes through InflateString with a "0" argument rather than
                            ' VBStrToHPStr.
                            .RefDiNo = QSSHPNET.InflateString(RefDiNo.PadRight(3), 3, "0", False)
                        Else
                            .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not RefWhNo Is Nothing Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2)
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefYrNo Is Nothing Then
                            ' The QDBI year takes four characters through VBStrToQDBIYear with
                            ' "XXXX", while the HP branch keeps RefYrNo as a plain two-character
                            ' string.
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(RefYrNo.PadRight(4), "XXXX")
                        Else
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not SoNo Is Nothing Then
                            .SoNo = QSSHPNET.VBStrToHPStr(SoNo.PadRight(6), 6)
                        Else
                            .SoNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not LineNo Is Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not SkNo Is Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        ' The amounts use the signed QDBI converter with 9 and 2 here, unlike the
                        ' unsigned 6 and 0 used for HP.
                        .OrderAmt = QSSHPNET.VarToQDBISignedNum(OrderAmt, 9, 2)

                        .OrderRcv = QSSHPNET.VarToQDBISignedNum(OrderRcv, 9, 2)

                        If Not Desc Is Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not Kind Is Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' QDBI dates use the HP unsigned-number encoder rather than COMP.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)

                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)

                        .DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged)

                        If Not OprIdAdd Is Nothing Then
                            ' Operator ids are eight characters in QDBI, against four in the HP
                            ' layout.
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not OprIdChg Is Nothing Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8)
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' TimeStamp uses the unsigned converter with 8 and 0 here, while the HP
                        ' branch uses VarToCOMP with the same arguments.
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)

                        ' The string comes from QDBIStruct's own AsString, so its length and byte
                        ' form follow that structure's layout.
                        Return sQDBIInt.AsString
                    End With
                Catch excep As Exception
                    MsgBox("Error in public AsString.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            Else
                Try
                    With sHPInt
                        If Not RefDiNo Is Nothing Then
                            ' In the HP branch every text field, RefDiNo included, goes through
                            ' VBStrToHPStr at its own width.
                            .RefDiNo = QSSHPNET.VBStrToHPStr(RefDiNo.PadRight(2), 2)
                        Else
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefWhNo Is Nothing Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2)
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefYrNo Is Nothing Then
                            .RefYrNo = QSSHPNET.VBStrToHPStr(RefYrNo.PadRight(2), 2)
                        Else
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SoNo Is Nothing Then
                            .SoNo = QSSHPNET.VBStrToHPStr(SoNo.PadRight(6), 6)
                        Else
                            .SoNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Zero has a four-character slot that exists only in the HP layout.
                        If Not Zero Is Nothing Then
                            .Zero = QSSHPNET.VBStrToHPStr(Zero.PadRight(4), 4)
                        Else
                            .Zero = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not RefDiNo1 Is Nothing Then
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(RefDiNo1.PadRight(2), 2)
                        Else
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefWhNo1 Is Nothing Then
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(RefWhNo1.PadRight(2), 2)
                        Else
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not RefYrNo1 Is Nothing Then
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(RefYrNo1.PadRight(2), 2)
                        Else
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SoNo1 Is Nothing Then
                            .SoNo1 = QSSHPNET.VBStrToHPStr(SoNo1.PadRight(6), 6)
                        Else
                            .SoNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not LineNo Is Nothing Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not DiNo Is Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not WhNo Is Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not YrNo Is Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkDiNo Is Nothing Then
                            .SkDiNo = QSSHPNET.VBStrToHPStr(SkDiNo.PadRight(2), 2)
                        Else
                            .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkWhNo Is Nothing Then
                            .SkWhNo = QSSHPNET.VBStrToHPStr(SkWhNo.PadRight(2), 2)
                        Else
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkYrNo Is Nothing Then
                            .SkYrNo = QSSHPNET.VBStrToHPStr(SkYrNo.PadRight(2), 2)
                        Else
                            .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkNo Is Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        ' The HP amounts pass 6 and 0 to an unsigned converter, unlike the 9 and 2
                        ' signed form used for QDBI.
                        .OrderAmt = QSSHPNET.VarToHPUnsignedNum(OrderAmt, 6, 0)

                        .OrderRcv = QSSHPNET.VarToHPUnsignedNum(OrderRcv, 6, 0)

                        If Not Desc Is Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not Kind Is Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' HP dates are encoded with VBDateToCOMP rather than as unsigned numbers.
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)

                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)

                        .DateChged = QSSHPNET.VBDateToCOMP(DateChged)

                        If Not OprIdAdd Is Nothing Then
                            ' Operator ids get four characters here, so a value longer than four
                            ' reaches the converter unpadded.
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not OprIdChg Is Nothing Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4)
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)

                        ' Rfu is written only in the HP layout. Nothing becomes forty spaces.
                        If Not Rfu Is Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' The result is HPStruct's own string form of the record just filled, so
                        ' GetSize with the same format name gives the size of the layout it is
                        ' marshalled from.
                        Return sHPInt.AsString
                    End With
                Catch excep As Exception
                    MsgBox("Error in public AsString.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & "STRSYS" & " and structure>" & "BACK_ORDER" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

End Class
