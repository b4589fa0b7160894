' Converts pay contract distribution records between their .NET field form and fixed-width record
' strings in one of two layouts: "QDBI", or an HP layout chosen for any other format name.
' AsString pads and converts each public field with QSSHPNET helpers, copies it into a shared
' layout structure, and returns that structure's own string form. GetSize reports the marshalled
' byte size of the same layouts. The nested QDBIStruct of the batch transaction structure rebuilds
' a layout from a string by copying its ANSI bytes into unmanaged memory and marshalling them
' back. The two shared layout instances serve every value of the structure, so each AsString call
' overwrites what the previous call left there.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_PAY_BATCH_TRAN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Builds a new QDBIStruct from record text. The text is padded to the structure's
            ''' marshalled size so PtrToStructure has enough bytes to read, then copied to unmanaged
            ''' memory as one ANSI byte per character and read back as a structure. PadRight only
            ''' lengthens, so with a longer string only the first size bytes are read. Me supplies
            ''' only the size and type and is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim newObj As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    ' PtrToStructure has already copied the bytes into newObj, so the unmanaged
                    ' block is no longer needed before the return.
                    Marshal.FreeHGlobal(ptr)

                    Return newObj

                Catch ex As Exception
                    ' As in every conversion routine here, the error is shown in a message box and
                    ' then rethrown as an ApplicationException. That exception carries the
                    ' original message and stack trace as text only, not as an inner exception.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character with that code through Chr, one character per byte,
            ''' so the result is as long as the array; bytes 65 and 66 give "AB".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    ' Space(1) is converted to its single character, so a missing array yields a
                    ' run of spaces as long as the QDBI layout's marshalled size.
                    If byteArray Is Nothing Then Return New String(Space(1), len)

                    Dim sb As New System.Text.StringBuilder
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding.GetBytes writes UTF-16 little-endian with no byte-order mark, two
            ''' bytes per character: "AB" gives 65, 0, 66, 0. Passing that array to
            ''' ByteArrayToString therefore returns text twice as long, with Chr(0) after each
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_PAY_CONT_DIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are allocated only by the New(dummy) constructor; a value made with
        ''' the default structure form leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DDiSsn As String
        Public DSsn0 As Int32
        Public DSsn As Int32
        Public DPoskeyDist As Int32
        Public DPoskeySsn0 As Int32
        Public DPoskeySsn As Int32
        Public DPoskeyYear As String
        Public DPoskeyPos As Int32
        Public DDist As String
        Public DSsn10 As Int32
        Public DSsn1 As Int32
        Public DYear As String
        Public DContractType As String
        Public DContractNo As String
        Public DContractNoGen As String
        Public DContractNoEvent As String
        Public DAuditId As String
        Public DAuditDate As Date
        Public DAuditTime As Int32
        Public DPosition As Int32
        ''' <summary>
        ''' Held as Object and handed to the converters as is; both layouts pass it with the pair 3,
        ''' 6.
        ''' </summary>
        Public DPercent As Object
        Public DMiscFlags As String
        Public DRfu As String

        ''' <summary>
        ''' These are single instances shared by every D_PAY_CONT_DIST. They serve as the working
        ''' buffers that AsString fills and serializes and as the values that GetSize measures.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Allocates Tag and ExtraData; it is the only code shown here that makes them non-Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' As in AsString, the name is trimmed and upper-cased here. "QDBI" in any case,
            ' including "qdbi", selects the QDBI size; anything else returns the HP layout
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared instance gives the unmanaged byte length of the
                    ' layout, so field values never change the result.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing mean " qdbi " selects the QDBI layout, while any other
            ' text, such as "HP", falls through to the HP layout.
            Dim workingValue As String = Trim(UCase(DataFormatString))
            If workingValue = "QDBI" Then
                Try
                    ' With on the shared field assigns into that field itself, not into a copy.
                    ' The QDBI layout takes nothing from DSsn0, DPoskeyDist, DPoskeySsn0,
                    ' DPoskeySsn, DDist, DSsn10, DSsn1, DYear, DPosition or DRfu, so those fields
                    ' affect only HP output.
                    With sQDBIInt
                        ' The same null rule applies to every string field: Nothing is sent as
                        ' spaces of the field width, otherwise the value is right-padded to that
                        ' width. Here DDiSsn is 3 wide and inflated with "0", against 2 wide as a
                        ' plain string in the HP layout.
                        If DDiSsn IsNot Nothing Then
                            .DDiSsn = QSSHPNET.InflateString(DDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .DDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        .DSsn = QSSHPNET.VarToHPUnsignedNum(DSsn, 9, 0)
                        If DPoskeyYear IsNot Nothing Then
                            ' The year goes through the QDBI-specific year converter with the
                            ' "XXXX" pattern at 4 characters; the HP layout writes it as a plain
                            ' 2-character string.
                            .DPoskeyYear = QSSHPNET.VBStrToQDBIYear(DPoskeyYear.PadRight(4), "XXXX")
                        Else
                            .DPoskeyYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        .DPoskeyPos = QSSHPNET.VarToHPUnsignedNum(DPoskeyPos, 6, 0)
                        If DContractType IsNot Nothing Then
                            .DContractType = QSSHPNET.VBStrToHPStr(DContractType.PadRight(2), 2)
                        Else
                            .DContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNo IsNot Nothing Then
                            ' PadRight only lengthens, so "5" is sent as "5 ", but a longer value
                            ' is passed whole and VBStrToHPStr decides how it fits the width.
                            .DContractNo = QSSHPNET.VBStrToHPStr(DContractNo.PadRight(2), 2)
                        Else
                            .DContractNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNoGen IsNot Nothing Then
                            .DContractNoGen = QSSHPNET.VBStrToHPStr(DContractNoGen.PadRight(2), 2)
                        Else
                            .DContractNoGen = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNoEvent IsNot Nothing Then
                            ' The event number is 4 wide in both layouts, so "12" is sent as "12
                            ' ".
                            .DContractNoEvent = QSSHPNET.VBStrToHPStr(DContractNoEvent.PadRight(4), 4)
                        Else
                            .DContractNoEvent = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DAuditId IsNot Nothing Then
                            ' The audit id is 8 wide here against 4 in the HP layout, so the same
                            ' value can be padded differently in each.
                            .DAuditId = QSSHPNET.VBStrToHPStr(DAuditId.PadRight(8), 8)
                        Else
                            .DAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Date and time use the unsigned numeric converters in this layout; the HP
                        ' branch passes the same fields to the COMP converters.
                        .DAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DAuditDate)
                        .DAuditTime = QSSHPNET.VarToHPUnsignedNum(DAuditTime, 8, 0)
                        ' Percent is written as a signed QDBI number here and through VarToCOMP in
                        ' the HP layout, with the same 3, 6 pair in both.
                        .DPercent = QSSHPNET.VarToQDBISignedNum(DPercent, 3, 6)
                        If DMiscFlags IsNot Nothing Then
                            .DMiscFlags = QSSHPNET.VBStrToHPStr(DMiscFlags.PadRight(10), 10)
                        Else
                            .DMiscFlags = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        ' The text comes from the shared structure's own AsString, after all of
                        ' this call's assignments have been made.
                        Return sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            Else
                Try
                    With sHPInt
                        ' DDiSsn is 2 wide here and goes straight to VBStrToHPStr without the "0"
                        ' inflation used for QDBI.
                        If DDiSsn IsNot Nothing Then
                            .DDiSsn = QSSHPNET.VBStrToHPStr(DDiSsn.PadRight(2), 2)
                        Else
                            .DDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Each key part of this layout pairs a (1, 0) field with a (9, 0) field:
                        ' DSsn0 with DSsn, DPoskeySsn0 with DPoskeySsn, and DSsn10 with DSsn1.
                        .DSsn0 = QSSHPNET.VarToHPUnsignedNum(DSsn0, 1, 0)
                        .DSsn = QSSHPNET.VarToHPUnsignedNum(DSsn, 9, 0)
                        .DPoskeyDist = QSSHPNET.VarToHPUnsignedNum(DPoskeyDist, 2, 0)
                        .DPoskeySsn0 = QSSHPNET.VarToHPUnsignedNum(DPoskeySsn0, 1, 0)
                        .DPoskeySsn = QSSHPNET.VarToHPUnsignedNum(DPoskeySsn, 9, 0)
                        If DPoskeyYear IsNot Nothing Then
                            ' The year is only 2 characters here, so a value such as "24" is sent
                            ' unchanged.
                            .DPoskeyYear = QSSHPNET.VBStrToHPStr(DPoskeyYear.PadRight(2), 2)
                        Else
                            .DPoskeyYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DPoskeyPos = QSSHPNET.VarToHPUnsignedNum(DPoskeyPos, 6, 0)
                        If DDist IsNot Nothing Then
                            .DDist = QSSHPNET.VBStrToHPStr(DDist.PadRight(2), 2)
                        Else
                            .DDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DSsn10 = QSSHPNET.VarToHPUnsignedNum(DSsn10, 1, 0)
                        .DSsn1 = QSSHPNET.VarToHPUnsignedNum(DSsn1, 9, 0)
                        If DYear IsNot Nothing Then
                            .DYear = QSSHPNET.VBStrToHPStr(DYear.PadRight(2), 2)
                        Else
                            .DYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractType IsNot Nothing Then
                            .DContractType = QSSHPNET.VBStrToHPStr(DContractType.PadRight(2), 2)
                        Else
                            .DContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNo IsNot Nothing Then
                            .DContractNo = QSSHPNET.VBStrToHPStr(DContractNo.PadRight(2), 2)
                        Else
                            .DContractNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNoGen IsNot Nothing Then
                            .DContractNoGen = QSSHPNET.VBStrToHPStr(DContractNoGen.PadRight(2), 2)
                        Else
                            .DContractNoGen = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DContractNoEvent IsNot Nothing Then
                            .DContractNoEvent = QSSHPNET.VBStrToHPStr(DContractNoEvent.PadRight(4), 4)
                        Else
                            .DContractNoEvent = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DAuditId IsNot Nothing Then
                            .DAuditId = QSSHPNET.VBStrToHPStr(DAuditId.PadRight(4), 4)
                        Else
                            .DAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Date, time and percent all go through COMP converters in this layout;
                        ' time keeps the 8, 0 pair it uses in the QDBI branch.
                        .DAuditDate = QSSHPNET.VBDateToCOMP(DAuditDate)
                        .DAuditTime = QSSHPNET.VarToCOMP(DAuditTime, 8, 0)
                        ' DPosition is written only in the HP layout.
                        .DPosition = QSSHPNET.VarToHPUnsignedNum(DPosition, 6, 0)
                        .DPercent = QSSHPNET.VarToCOMP(DPercent, 3, 6)
                        If DMiscFlags IsNot Nothing Then
                            .DMiscFlags = QSSHPNET.VBStrToHPStr(DMiscFlags.PadRight(10), 10)
                        Else
                            .DMiscFlags = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        If DRfu IsNot Nothing Then
                            ' DRfu is the last and widest field, 50 characters, and becomes 50
                            ' spaces when Nothing.
                            .DRfu = QSSHPNET.VBStrToHPStr(DRfu.PadRight(50), 50)
                        Else
                            .DRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Serializes the shared HP instance just filled, so the result reflects
                        ' only this call's field values.
                        Return sHPInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_DIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End If
        End Function
        
    End Structure
End Class
