' Converts warrant-address and vendor records between .NET structures and fixed-width record
' strings. There are two layouts: "QDBI" selects one, and every other name, Nothing included,
' selects the other. D_WARRANT_ADDR copies its public fields into a shared internal structure for
' the chosen layout, padding each string to a fixed width and turning Nothing into spaces, then
' returns that structure's string form. GetSize reports the marshaled size of the same layout. For
' D_VENDOR_EXT, the nested QDBIStruct reads a record string back into a structure through
' unmanaged memory and converts between bytes and strings. Each catch block here shows the error
' in a message box and then rethrows it as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS


    Partial Public Structure D_VENDOR_EXT : Implements TELTANORNetBase.IMasterfileRetriever

#Region " QDBI Structure "

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' StringToHGlobalAnsi copies str into unmanaged memory at one byte per character, and
            ''' PtrToStructure then reads the structure's full marshaled size from that memory. A
            ''' shorter str is first padded with spaces to a complete record of that many characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct


                Try

                    ' Marshal.SizeOf gives the unmanaged size of the declared layout, not the
                    ' length of any current field content, so the padding target is the same on
                    ' every call. A str longer than that is not cut, and PtrToStructure reads only
                    ' its first i bytes.
                    Dim i As Integer = Marshal.SizeOf(Me)

                    ' The If skips PadRight for Nothing, which would otherwise throw a
                    ' NullReferenceException, and hands Nothing to StringToHGlobalAnsi unchanged.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' PtrToStructure copies the bytes into a new boxed QDBIStruct, so the value
                    ' built here no longer depends on buffer once the call returns.
                    Dim tmp As Object = Marshal.PtrToStructure(buffer, Me.GetType())
                    Dim rv As QDBIStruct
                    rv = New QDBIStruct
                    ' A Nothing result becomes a default QDBIStruct instead of failing in the
                    ' CType cast.
                    If tmp Is Nothing Then
                        rv = New QDBIStruct()
                    Else
                        rv = CType(tmp, QDBIStruct)
                    End If


                    ' The buffer is released only after the copy above has been made, so freeing
                    ' it cannot change rv.
                    Marshal.FreeHGlobal(buffer)

                    Return rv

                Catch ex As Exception
                    ' The user sees the failure first; the caller then gets an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so a 3-byte array gives a 3-character
            ''' string. For Nothing it instead returns spaces, as many as the marshaled size of
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String


                Try
                    ' iSize is computed before the Nothing check but is used only on that path.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each aByte As Byte In byteArray
                        sb.Append(Chr(aByte))
                    Next
                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, so "AB" becomes 41 00
            ''' 42 00. Passing that array to ByteArrayToString gives four characters, not "AB"
            ''' again.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

#End Region 'QDBI Structure

    End Structure

    Partial Public Structure D_WARRANT_ADDR : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Holds any caller object; New(dummy) starts it as a plain New Object.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Allocated only by New(dummy). A value made any other way leaves this Nothing, so adding
        ''' to it then throws.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Neither GetSize nor AsString reads or changes this flag, so serializing a record leaves
        ''' it as it was.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' These two instances are shared by every D_WARRANT_ADDR value. AsString fills one of them
        ''' in place and serializes it, and GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the argument is
        ''' ignored and only selects this overload. New D_WARRANT_ADDR() without it leaves Tag and
        ''' ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as AsString does, so " qdbi " gets the QDBI
        ''' size here, matching the QDBI layout from AsString, and any other
        ''' string, Nothing included, gives the MPE size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then 'For QDBI calls

                Try
                    ' SizeOf measures the declared layout of the shared instance, so the result
                    ' does not depend on whatever an earlier AsString call wrote into it.
                    Return Marshal.SizeOf(sQDBIInt) 'Return the size of the structure

                Catch ex As Exception
                    ' The catch reports and rethrows; GetSize never falls back to the other
                    ' layout's size.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            'Below this line is for MPe calls

            Try
                Return Marshal.SizeOf(sHPInt) 'Return the size of the structure

            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The name is normalized the same way as in GetSize, so a given name selects the same
            ' layout in both methods.
            Dim dfs As String = Trim(UCase(DataFormatString))

            If dfs = "QDBI" Then

                Try
                    'sQDBIInt is the internal structure we save everything into.
                    'At the end of this procedure we convert it to a string and pass it back
                    With sQDBIInt
                        ' Each string field is right-padded to its layout width, or replaced by
                        ' that many spaces when Nothing, and the same width is passed to the
                        ' converter. For example, WrNo "A1" reaches VBStrToHPStr as "A1" followed
                        ' by six spaces.
                        If Not WrNo Is Nothing Then
                            .WrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not DiNo Is Nothing Then
                            ' In this layout DiNo is three characters wide and goes through
                            ' InflateString with "0" and False. The MPE branch uses two characters
                            ' and VBStrToHPStr instead.
                            .DiNo = TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not YrNo Is Nothing Then
                            ' YrNo is padded to four characters here and converted by
                            ' VBStrToQDBIYear with "XXXX", while the MPE branch sends two
                            ' characters through VBStrToHPStr.
                            .YrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' DatePaid gets no Nothing check and goes straight to the converter. This
                        ' layout uses VBDateToHPUnsignedNum, where the MPE branch uses
                        ' VBDateToCOMP.
                        .DatePaid = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DatePaid)
                        If Not RecType Is Nothing Then
                            .RecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
                        Else
                            .RecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PostingCtl Is Nothing Then
                            .PostingCtl = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not VeNo Is Nothing Then
                            .VeNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Kind Is Nothing Then
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ssn Is Nothing Then
                            ' Ssn is nine characters wide in this layout and ten in the MPE
                            ' layout.
                            .Ssn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Ssn.PadRight(9), 9)
                        Else
                            .Ssn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If Not WrName Is Nothing Then
                            .WrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(WrName.PadRight(40), 40)
                        Else
                            .WrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        If Not VeAddr1 Is Nothing Then
                            .VeAddr1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr1.PadRight(30), 30)
                        Else
                            .VeAddr1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeAddr2 Is Nothing Then
                            .VeAddr2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr2.PadRight(30), 30)
                        Else
                            .VeAddr2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeAddr3 Is Nothing Then
                            .VeAddr3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr3.PadRight(30), 30)
                        Else
                            .VeAddr3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeCity Is Nothing Then
                            .VeCity = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeCity.PadRight(18), 18)
                        Else
                            .VeCity = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                        If Not VeState Is Nothing Then
                            .VeState = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeState.PadRight(2), 2)
                        Else
                            .VeState = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not VeZip Is Nothing Then
                            .VeZip = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeZip.PadRight(10), 10)
                        Else
                            .VeZip = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If Not ParmData Is Nothing Then
                            .ParmData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ParmData.PadRight(50), 50)
                        Else
                            .ParmData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' AuditDate goes through the same date converter as DatePaid in this
                        ' branch.
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        If Not AuditId Is Nothing Then
                            ' AuditId is eight characters here but four in the MPE layout.
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditTime is passed with the same 8 and 0 arguments as in the MPE
                        ' branch; only the converter differs.
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' Every field assigned above is overwritten on each call, so no value from an
                    ' earlier record in this shared structure survives in those fields.
                    Return sQDBIInt.AsString 'Fire back string that represents D_WARRANT_ADDR structure

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else 'For MPE (dfs = "DTS5000" Or dfs = "DTS3000")
                ' Every name other than QDBI lands here, including empty text and Nothing, not
                ' only the two names in the comment above.
                Try
                    'sHPInt is the internal structure we save everything into.
                    'At the end of this procedure we convert it to a string and pass it back
                    With sHPInt
                        If Not WrNo Is Nothing Then
                            .WrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
                        Else
                            .WrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not DiNo Is Nothing Then
                            ' Unlike the QDBI branch, DiNo here is two characters wide with no
                            ' zero inflation.
                            .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not YrNo Is Nothing Then
                            ' PadRight never shortens, so a four-character YrNo still reaches
                            ' VBStrToHPStr with all four characters and the width 2.
                            .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' This layout stores DatePaid through VBDateToCOMP, and AuditDate below
                        ' uses the same converter.
                        .DatePaid = TELTANORNetBase.QSSHPNET.VBDateToCOMP(DatePaid)
                        If Not RecType Is Nothing Then
                            .RecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
                        Else
                            .RecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PostingCtl Is Nothing Then
                            .PostingCtl = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
                        Else
                            .PostingCtl = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not VeNo Is Nothing Then
                            .VeNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6)
                        Else
                            .VeNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not VeAddrNo Is Nothing Then
                            .VeAddrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddrNo.PadRight(2), 2)
                        Else
                            .VeAddrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Kind Is Nothing Then
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ssn Is Nothing Then
                            ' Ssn gets ten characters in this layout against nine in QDBI, so a
                            ' nine-digit value gains one trailing space here.
                            .Ssn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Ssn.PadRight(10), 10)
                        Else
                            .Ssn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If Not WrName Is Nothing Then
                            .WrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(WrName.PadRight(40), 40)
                        Else
                            .WrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        If Not VeAddr1 Is Nothing Then
                            .VeAddr1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr1.PadRight(30), 30)
                        Else
                            .VeAddr1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeAddr2 Is Nothing Then
                            .VeAddr2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr2.PadRight(30), 30)
                        Else
                            .VeAddr2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeAddr3 Is Nothing Then
                            .VeAddr3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeAddr3.PadRight(30), 30)
                        Else
                            .VeAddr3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not VeCity Is Nothing Then
                            .VeCity = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeCity.PadRight(18), 18)
                        Else
                            .VeCity = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                        If Not VeState Is Nothing Then
                            .VeState = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeState.PadRight(2), 2)
                        Else
                            .VeState = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not VeZip Is Nothing Then
                            .VeZip = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VeZip.PadRight(10), 10)
                        Else
                            .VeZip = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If Not ParmData Is Nothing Then
                            .ParmData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ParmData.PadRight(50), 50)
                        Else
                            .ParmData = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                        If Not AuditId Is Nothing Then
                            ' AuditId has only four characters in this layout, against eight in
                            ' QDBI.
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' VarToCOMP gets the same 8 and 0 arguments that the QDBI branch gives
                        ' VarToHPUnsignedNum.
                        .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' The string comes from sHPInt's own AsString after all fields above have been
                    ' refreshed for this call.
                    Return sHPInt.AsString 'Fire back string that represents D_WARRANT_ADDR structure

                Catch ex As Exception
                    ' The failure is reported first, then rethrown with the original message and
                    ' stack trace in the text, so callers never get a partial string.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If


        End Function

    End Structure

End Class
