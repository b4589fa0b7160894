' Converts D_ABT_CAT_MAP records between their public string, date and integer fields and
' fixed-width strings in one of two layouts, QDBIStruct or HPStruct, chosen by a format name that
' selects QDBIStruct only when it trims and upper-cases to "QDBI". AsString copies the fields into
' a Shared layout instance and returns that instance's own AsString; HPStruct's version marshals
' the structure into unmanaged memory and reads the bytes back as one character each. FromString
' replaces the shared instance with one parsed from the string and decodes each slot into a new
' record. Because the layout instances are Shared, every record writes into and reads from the
' same buffers, which hold whatever the last call left there. The D_ABS_BATCH_DET part adds a
' batch detail QDBIStruct with the same marshaling helpers, and each method with a Try block shows
' its failure in a message box before throwing an ApplicationException with the same text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

#Region "TELTANOR Class code"
#Region "Database Functions"

    'INSERT OTHER MASTERFILE CODE LINES DIRECTLY BELOW THIS REGION
    'INSERT OTHER MASTERFILE CODE LINES DIRECTLY ABOVE THIS REGION
#End Region 'Database Functions


#Region "Form Functions"


#End Region 'Form Functions
#End Region 'TELTANOR Defined Code

#Region "Masterfile Code"
    Partial Public Structure D_ABS_BATCH_DET
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character, so "AB" becomes the
            ''' four bytes 41 00 42 00. A Nothing str makes GetBytes throw ArgumentNullException,
            ''' which lands in the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    StringToByteArray = New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    ' The ApplicationException carries the original message and stack trace only
                    ' as text, so callers can catch only ApplicationException, never the original
                    ' exception type. MsgBox is modal, so this throw happens only after the dialog
                    ' is dismissed.
                    Throw New System.ApplicationException("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed-width character layout of a D_ABS_BATCH_DET record. Each Char array is marshaled
        ''' in place at its SizeConst width, and the widths declared here add up to
        ''' 3+8+9+4+2+8+8+8+6+2+2+8+8+8+16 = 100 characters. Field order is byte order, so moving or
        ''' resizing one field shifts the position of every later field.
        ''' </summary>
        Private Structure QDBIStruct          ' structure for "D_ABS_BATCH_DET" will have data fields declared
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DabDiNo() As Char         ' Delivery Instance
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabBatch() As Char        ' Batch
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend DabSsn() As Char          ' Soc Sec Nbr
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DabSeqNo() As Char        ' Sequence number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DabArNo() As Char         ' Absence category code
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabHoursAbsent() As Char  ' Hours absent
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabDateStart() As Char    ' Date to start paying
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabDateEnd() As Char      ' Date to stop paying
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend DabCatEntry() As Char     ' Cat Entry Nbr from perunadj
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DabPosted() As Char       ' "P" if posted else "blank"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DabRfuFlag2() As Char     ' rfu010k
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabAuditId() As Char      ' Audit Applied at
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabAuditDate() As Char ' Date Applied
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DabAuditTime() As Char ' Time Applied
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend DabRemark() As Char         ' Free text remark

            ''' <summary>
            ''' Marshals this structure into an unmanaged block of exactly SizeOf(Me) bytes, copies
            ''' those bytes into a managed array and maps each byte to one character, so the
            ''' returned string is always as long as the marshaled record.
            ''' </summary>
            Friend Function AsString() As String
                ' Convert structure to string
                Try
                    Dim QDBINum As Integer
                    Dim QDBIData As Byte()

                    Dim QDBIIntPtr As IntPtr
                    ' SizeOf comes from the SizeConst attributes rather than from the current
                    ' array lengths, so the buffer has the full record width even when the fields
                    ' are empty.
                    QDBINum = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim QDBIData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    QDBIIntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(QDBINum)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, QDBIIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(QDBIIntPtr, QDBIData, 0, QDBINum)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws, before the outer Catch reports the error.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(QDBIIntPtr)
                    End Try

                    ' ByteArrayToString turns each byte into one character through Chr, which uses
                    ' the current ANSI code page for values above 127.
                    Return ByteArrayToString(QDBIData)
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in Internal AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct read from str and leaves Me unchanged, because Me supplies
            ''' only its size and type; callers have to assign the result. PtrToStructure reads only
            ''' SizeOf(Me) bytes, and PadRight never truncates, so any characters beyond the record
            ''' width are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                ' Convert string to structure
                Try
                    Dim QDBINum As Integer
                    QDBINum = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim QDBIIntPtr As IntPtr

                    ' The ANSI copy is only as long as the string plus a terminating null, while
                    ' PtrToStructure reads SizeOf(Me) bytes from it, so a shorter str is first
                    ' padded with spaces to the full record width.
                    QDBIIntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QDBINum)))
                    ' PtrToStructure builds a new boxed structure of Me's runtime type from the
                    ' unmanaged bytes, and CType unboxes it into tmp1.
                    Dim tmp1 As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(QDBIIntPtr, Me.GetType()), QDBIStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(QDBIIntPtr)
                    FromString = tmp1
                Catch ex As System.Exception
                    ' Error creating QDBI record.
                    MsgBox("Error in Internal FromString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string one Chr per byte. A Nothing array instead yields a blank record of
            ''' spaces whose length is the marshaled size of the shared sQDBIInt. When called from
            ''' AsString, both branches return a string of the record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                ' Convert array of bytes to string
                Try
                    ' The size is computed on every call, before the Nothing check, so a SizeOf
                    ' failure goes to the Catch even when byteArray is given.
                    Dim intLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intLength)
                    Else
                        Dim strTemp As New System.Text.StringBuilder()
                        For Each onebyte As Byte In byteArray
                            strTemp.Append(Chr(onebyte))
                        Next
                        Return strTemp.ToString()
                    End If
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in ByteArrayToString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses the same UTF-16 encoding as the helper in HPStruct. Its two bytes per character
            ''' differ from the one byte per character that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    StringToByteArray = New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABS_BATCH_DET" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure ' QDBI DABSBAT ASBHEAD STRUCTURE
    End Structure   ' D_ABS_BATCH_DET Structure


    Partial Public Structure D_ABT_CAT_MAP
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty stay with a record in memory, but AsString never writes them
        ''' and FromString never reads them. A round trip through a string therefore comes back with
        ''' a fresh Tag, an empty ExtraData and IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' FromString fills the decoded values below from either layout. AsString pads each string
        ''' to the slot width of the chosen layout and writes spaces when a value is Nothing.
        ''' </summary>
        Public CatDiNo As String
        Public CatMapData As String
        Public CatCategory As String
        Public CatAuditId As String
        ''' <summary>
        ''' Encoded with the converters of the chosen layout: HPUnsignedNum for QDBIStruct and COMP
        ''' for HPStruct. Each layout has its own slot width for this value.
        ''' </summary>
        Public CatAuditDate As DateTime
        Public CatAuditTime As Integer

        ''' <summary>
        ''' There is one shared instance per layout for all D_ABT_CAT_MAP values. AsString
        ''' overwrites its fields before marshaling, and FromString replaces it with the parsed
        ''' record, so its contents are whatever the most recent call on any record left there.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Any argument, including the Nothing that FromString passes, gives a record with a new
        ''' Tag object and an empty ExtraData dictionary. The other fields keep their defaults:
        ''' Nothing strings, DateTime.MinValue, 0 and False. A record created without this
        ''' constructor has Tag and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of one record in the chosen layout, which is the length
        ''' AsString's string takes and the width FromString pads to. Any format other than QDBI,
        ''' including Nothing or blank, gives the HPStruct size: 2+50+8+4+4+4 = 72.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString and FromString, this comparison trims and upper-cases the format
            ' first, so " qdbi" selects QDBI here too.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf reads the SizeConst widths, not what the shared instance currently
                    ' holds, so the result is the same before and after any AsString or FromString
                    ' call.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' Error getting size.
                    MsgBox("Error in GetSizeQDBI." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    ' Error getting size.
                    MsgBox("Error in GetSizeMPE." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this record in two steps: each public field is copied into the shared layout
        ''' instance at that layout's fixed width, and the layout then turns the filled instance
        ''' into the string. Only a format that trims and upper-cases to QDBI takes the first
        ''' branch, so "qdbi " selects QDBI while "QDB", blank or Nothing fall to the HPStruct
        ''' branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strFormat As String = Trim(UCase(DataFormatString))
            If strFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string is padded to its slot width before conversion, and Nothing
                        ' becomes that many spaces. PadRight only lengthens, so a value longer
                        ' than the slot reaches the converter at its full length.
                        If CatDiNo IsNot Nothing Then
                            ' Only the QDBI DI number goes through InflateString, to width 3 with
                            ' "0". FromString reads it back through DeflateString with width 2,
                            ' the same width the HPStruct slot uses.
                            .CatDiNo = CType(QSSHPNET.InflateString(CatDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .CatDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If CatMapData IsNot Nothing Then
                            .CatMapData = CType(QSSHPNET.VBStrToHPStr(CatMapData.PadRight(50), 50), Char())
                        Else
                            .CatMapData = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If CatCategory IsNot Nothing Then
                            ' For example, CatCategory "BP" becomes "BP" followed by six spaces
                            ' before VBStrToHPStr is given width 8.
                            .CatCategory = CType(QSSHPNET.VBStrToHPStr(CatCategory.PadRight(8), 8), Char())
                        Else
                            .CatCategory = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CatAuditId IsNot Nothing Then
                            ' The audit id slot is 8 wide here but only 4 wide in the HPStruct
                            ' branch below.
                            .CatAuditId = CType(QSSHPNET.VBStrToHPStr(CatAuditId.PadRight(8), 8), Char())
                        Else
                            .CatAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Date and time go into the 8-character numeric slots of QDBIStruct
                        ' through the HPUnsignedNum converters. The HPStruct branch uses
                        ' 4-character COMP slots instead.
                        .CatAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(CatAuditDate), Char())
                        .CatAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CatAuditTime, 8, 0), Char())
                    End With
                    ' Each QDBIStruct field declared below has just been assigned, so nothing left
                    ' by an earlier FromString on the shared instance reaches this output.
                    Return sQDBIInt.AsString()
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in public AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If CatDiNo IsNot Nothing Then
                            ' The HPStruct DI number is a plain 2-character string with no
                            ' InflateString step, so a value such as "7" is padded to "7 " and
                            ' then converted.
                            .CatDiNo = CType(QSSHPNET.VBStrToHPStr(CatDiNo.PadRight(2), 2), Char())
                        Else
                            .CatDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CatMapData IsNot Nothing Then
                            .CatMapData = CType(QSSHPNET.VBStrToHPStr(CatMapData.PadRight(50), 50), Char())
                        Else
                            .CatMapData = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If CatCategory IsNot Nothing Then
                            .CatCategory = CType(QSSHPNET.VBStrToHPStr(CatCategory.PadRight(8), 8), Char())
                        Else
                            .CatCategory = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If CatAuditId IsNot Nothing Then
                            .CatAuditId = CType(QSSHPNET.VBStrToHPStr(CatAuditId.PadRight(4), 4), Char())
                        Else
                            .CatAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The audit date and time go into 4-character slots through the COMP
                        ' converters, which the HPStruct FromString reverses with COMPToVBDate and
                        ' COMPToVar.
                        .CatAuditDate = CType(QSSHPNET.VBDateToCOMP(CatAuditDate), Char())
                        .CatAuditTime = CType(QSSHPNET.VarToCOMP(CatAuditTime, 8, 0), Char())
                    End With
                    ' All six HPStruct fields are assigned above, so the 72-character result
                    ' reflects only this call's values.
                    Return sHPInt.AsString()
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in public AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str in the chosen layout and returns a new record. The record this is called on
        ''' is left unchanged, so callers must use the return value. As a side effect, the shared
        ''' layout instance keeps the parsed fields until the next call on any record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ABT_CAT_MAP
            Try
                Dim tmpRecord As New D_ABT_CAT_MAP(Nothing)
                Dim strFormat As String = Trim(UCase(DataFormatString))
                If strFormat = "QDBI" Then
                    ' The shared instance is replaced by the parsed structure. Each Char array is
                    ' then turned back into a String and decoded one field at a time.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The 3-character QDBI DI slot is read through DeflateString with width 2 and
                    ' "0", which pairs with the InflateString call in AsString.
                    tmpRecord.CatDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.CatDiNo), 2, "0", True)
                    tmpRecord.CatMapData = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CatMapData))
                    tmpRecord.CatCategory = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CatCategory))
                    tmpRecord.CatAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CatAuditId))
                    tmpRecord.CatAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CatAuditDate))
                    ' CInt fails when the decoded value can't become an Integer. The Catch below
                    ' turns that failure into an ApplicationException.
                    tmpRecord.CatAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CatAuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    tmpRecord.CatDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CatDiNo))
                    tmpRecord.CatMapData = QSSHPNET.HPStrToVBStr(New String(sHPInt.CatMapData))
                    tmpRecord.CatCategory = QSSHPNET.HPStrToVBStr(New String(sHPInt.CatCategory))
                    tmpRecord.CatAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CatAuditId))
                    ' HPStruct date and time are read from their 4-character COMP slots, matching
                    ' VBDateToCOMP and VarToCOMP in AsString.
                    tmpRecord.CatAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CatAuditDate))
                    tmpRecord.CatAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.CatAuditTime), 0))
                End If
                Return tmpRecord
            Catch ex As System.Exception
                ' Error creating masterfile record.
                MsgBox("Error in Public FromString." & _
                "  Class>" & _
                "PERPAY" & _
                " and structure>" & _
                "D_ABT_CAT_MAP" & _
                "." & _
                "  message>" & _
                ex.Message.ToString & _
                "<stacktrace>" & ex.StackTrace.ToString)
                ' Any failure in parsing, decoding or CInt reaches the caller as this exception
                ' after the dialog is dismissed. By then the shared instance may already hold the
                ' newly parsed structure.
                Throw New System.ApplicationException("Error in Public FromString." & _
                "  Class>" & _
                "PERPAY" & _
                " and structure>" & _
                "D_ABT_CAT_MAP" & _
                "." & _
                "  message>" & _
                ex.Message.ToString & _
                "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance through AsString with the same format rules, so the string is
        ''' built from Me's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record from FromString boxed as IMasterfileRetriever. Because
        ''' D_ABT_CAT_MAP is a Structure, changes made through that interface reference alter the
        ''' boxed copy, not any variable it is later unboxed into.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HPStruct layout of a record: six Char-array slots with fixed widths 2, 50, 8, 4, 4 and
        ''' 4, for 72 one-byte characters under the default ANSI marshaling. Field order is byte
        ''' order, so changing a width or the order moves every later slot and changes GetSize.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend CatDiNo() As Char        ' Delivery Instance number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CatMapData() As Char         ' 10 category mapping codes from the delivery instance
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CatCategory() As Char    'ABSCATFL grouping code, such as BP, BN, etc...
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CatAuditId() As Char       ' USAS USER
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CatAuditDate() As Char ' current system date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CatAuditTime() As Char ' current system time

            ''' <summary>
            ''' Follows the same path as the QDBI layout: marshal into a SizeOf(Me) block, copy the
            ''' bytes out, free the block and map each byte to a character. The result is therefore
            ''' 72 characters long.
            ''' </summary>
            Friend Function AsString() As String
                ' Convert structure to string
                Try
                    Dim COMPNum As Integer
                    Dim COMPData As Byte()

                    Dim COMPIntPtr As IntPtr
                    COMPNum = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim COMPData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    COMPIntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(COMPNum)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, COMPIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(COMPIntPtr, COMPData, 0, COMPNum)
                    Finally
                        ' Released in Finally so the block is freed even when StructureToPtr or
                        ' Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(COMPIntPtr)
                    End Try

                    Return ByteArrayToString(COMPData)
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in Internal AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from the first 72 bytes of the ANSI copy of str. Me
            ''' supplies only its size and type and is not modified, which is why the public
            ''' FromString assigns the result back to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                ' Convert string to structure
                Try
                    Dim COMPNum As Integer
                    COMPNum = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim COMPIntPtr As IntPtr

                    ' A shorter str is padded with spaces to the HP record width, since
                    ' PtrToStructure reads SizeOf(Me) bytes from this null-terminated ANSI copy.
                    COMPIntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(COMPNum)))
                    ' For example, a 10-character str is padded to 72, so every slot after the
                    ' first 10 characters decodes from spaces.
                    Dim tmp1 As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(COMPIntPtr, Me.GetType()), HPStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(COMPIntPtr)
                    FromString = tmp1
                Catch ex As System.Exception
                    ' Error creating masterfile record.
                    MsgBox("Error in Internal FromString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. A Nothing array instead gives a blank
            ''' record of 72 spaces, the marshaled size of the shared sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                ' Convert array of bytes to string
                Try
                    Dim intLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intLength)
                    Else
                        Dim strTemp As New System.Text.StringBuilder()
                        For Each onebyte As Byte In byteArray
                            strTemp.Append(Chr(onebyte))
                        Next
                        Return strTemp.ToString()
                    End If
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in ByteArrayToString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so 72 characters become 144 bytes. This
            ''' differs from the one byte per character used when records are marshaled.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    StringToByteArray = New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    ' Error creating result string.
                    MsgBox("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray." & _
                    "  Class>" & _
                    "PERPAY" & _
                    " and structure>" & _
                    "D_ABT_CAT_MAP" & _
                    "." & _
                    "  message>" & _
                    ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure ' HP ABSCATMA ADJCATMP STRUCTURE

        Partial Private Structure QDBIStruct          ' structure for "D_ABT_CAT_MAP" will have data fields declared
            ''' <summary>
            ''' QDBI layout of the same six values, wider than HPStruct in four slots: DI number 3
            ''' instead of 2, audit id 8 instead of 4, and date and time 8 instead of 4. The widths
            ''' declared here total 3+50+8+8+8+8 = 85.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend CatDiNo() As Char        ' Delivery Instance number
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend CatMapData() As Char         ' 10 category mapping codes from the delivery instance
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CatCategory() As Char    'ABSCATFL grouping code, such as BP, BN, etc...
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CatAuditId() As Char       ' USAS USER
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CatAuditDate() As Char ' current system date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend CatAuditTime() As Char ' current system time

        End Structure ' QDBI ABSCATMA ADJCATMP STRUCTURE

    End Structure ' D_ABT_CAT_MAP STRUCTURE


#End Region  'MasterfileCode     
End Class

#Region "Collection Class"
#End Region 'Collection Class
