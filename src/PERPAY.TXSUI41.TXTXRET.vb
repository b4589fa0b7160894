' Converts a TXTXRET record between its public .NET fields and a fixed-width text image in one of
' two layouts, chosen by a format string: "QDBI" (trimmed, any case) selects the QDBI layout and
' every other value selects the HP layout. AsString copies each field into a shared scratch
' structure through a QSSHPNET converter, marshals that structure to unmanaged memory and turns
' each byte into one character. FromString runs the same path backwards into a new record. The
' scratch structures sHPInt and sQDBIInt are Shared, so every TXTXRET value and every call writes
' the same two instances. Each method shows a message box before rethrowing, so one failure can
' raise several boxes as it passes up through the nested calls.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXSUI41
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Turns marshaled bytes into record text for the nested QDBIStruct; the marshaled size
            ''' of sQDBIInt is used only when the array is Nothing.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a string of spaces as long as the marshaled
                        ' record, so callers still get a full-width blank record.
                        Return New String(CType(Space(1), Char), structSize)
                    End If

                    ' Chr maps each byte to one character, so the string has exactly as many
                    ' characters as the array has bytes.
                    Dim sb = New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ue As Exception
                    ' The message box appears before the rethrow, and the new exception carries
                    ' the text but not the original exception as its inner one.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI41.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI41.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ue As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI41.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI41.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure TXTXRET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are not part of either text layout: AsString ignores them and
        ''' FromString gives the new record fresh ones.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TxtxretEffDate As Date
        Public TxtxretAuditDate As Date
        Public TxtxretAuditId As String
        Public TxtxretComment As String
        ''' <summary>
        ''' Numeric fields are Object: AsString passes them as they are to the QSSHPNET converters,
        ''' and FromString stores whatever the matching converters return.
        ''' </summary>
        Public TxtxretEeRate As Object
        Public TxtxretErRate As Object
        Public TxtxretEeCare As Object
        Public TxtxretErCare As Object
        Public TxtxretPdi As Object
        Public TxtxretStJobCat As String
        Public TxtxretErRpeRate As Object
        Public TxtxretErPenRate As Object

        ''' <summary>
        ''' Scratch layouts shared by every TXTXRET value. AsString fills one of them and marshals
        ''' it, and FromString replaces it with the parsed record before reading its fields, so
        ''' after any call they hold the last record converted.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so the unused argument lets
        ''' this one run. A TXTXRET made with New TXTXRET() or as a default value has Tag and
        ''' ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased here, as AsString and FromString do. " qdbi"
            ' therefore gets the QDBI size from GetSize and is written in the QDBI layout by
            ' AsString.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ue As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            Else
                Try
                    ' For the HP layout this is the sum of HPStruct's SizeConst widths at one byte
                    ' per character under the default ANSI marshaling: 4+4+4+30+4×5+10+4×2 = 80.
                    Return Marshal.SizeOf(sHPInt)
                Catch ue As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this record: each field is converted into the matching char-array field of
        ''' the shared scratch structure, and that structure's own AsString produces the text. The
        ''' format test matches GetSize, so one format string picks the same layout in both.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    With sQDBIInt
                        .TxtxretEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxtxretEffDate)
                        .TxtxretAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxtxretAuditDate)
                        ' A Nothing id is written as eight spaces. Otherwise the value is padded
                        ' to at least eight characters before VBStrToHPStr applies the width, so
                        ' "AB" becomes "AB" followed by six spaces.
                        If TxtxretAuditId IsNot Nothing Then
                            .TxtxretAuditId = QSSHPNET.VBStrToHPStr(TxtxretAuditId.PadRight(8), 8)
                        Else
                            .TxtxretAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If TxtxretComment IsNot Nothing Then
                            .TxtxretComment = QSSHPNET.VBStrToHPStr(TxtxretComment.PadRight(30), 30)
                        Else
                            .TxtxretComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The same 6 is passed when FromString reads this field back, so a change
                        ' here needs the same change there.
                        .TxtxretEeRate = QSSHPNET.VarToHPUnsignedNum(TxtxretEeRate, 0, 6)
                        .TxtxretErRate = QSSHPNET.VarToHPUnsignedNum(TxtxretErRate, 0, 6)
                        .TxtxretEeCare = QSSHPNET.VarToHPUnsignedNum(TxtxretEeCare, 0, 6)
                        .TxtxretErCare = QSSHPNET.VarToHPUnsignedNum(TxtxretErCare, 0, 6)
                        .TxtxretPdi = QSSHPNET.VarToHPUnsignedNum(TxtxretPdi, 0, 6)
                        If TxtxretStJobCat IsNot Nothing Then
                            .TxtxretStJobCat = QSSHPNET.VBStrToHPStr(TxtxretStJobCat.PadRight(10), 10)
                        Else
                            .TxtxretStJobCat = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        .TxtxretErRpeRate = QSSHPNET.VarToHPUnsignedNum(TxtxretErRpeRate, 0, 6)
                        .TxtxretErPenRate = QSSHPNET.VarToHPUnsignedNum(TxtxretErPenRate, 0, 6)
                    End With
                    Return sQDBIInt.AsString()
                Catch ue As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' The HP layout writes dates and numbers with the COMP converters into
                        ' four-character fields, where the QDBI branch uses the unsigned-number
                        ' converters.
                        .TxtxretEffDate = QSSHPNET.VBDateToCOMP(TxtxretEffDate)
                        .TxtxretAuditDate = QSSHPNET.VBDateToCOMP(TxtxretAuditDate)
                        If TxtxretAuditId IsNot Nothing Then
                            ' The HP audit id is four characters wide, against eight in the QDBI
                            ' branch, so padding here targets four.
                            .TxtxretAuditId = QSSHPNET.VBStrToHPStr(TxtxretAuditId.PadRight(4), 4)
                        Else
                            .TxtxretAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If TxtxretComment IsNot Nothing Then
                            .TxtxretComment = QSSHPNET.VBStrToHPStr(TxtxretComment.PadRight(30), 30)
                        Else
                            .TxtxretComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        .TxtxretEeRate = QSSHPNET.VarToCOMP(TxtxretEeRate, 0, 6)
                        .TxtxretErRate = QSSHPNET.VarToCOMP(TxtxretErRate, 0, 6)
                        .TxtxretEeCare = QSSHPNET.VarToCOMP(TxtxretEeCare, 0, 6)
                        .TxtxretErCare = QSSHPNET.VarToCOMP(TxtxretErCare, 0, 6)
                        .TxtxretPdi = QSSHPNET.VarToCOMP(TxtxretPdi, 0, 6)
                        If TxtxretStJobCat IsNot Nothing Then
                            .TxtxretStJobCat = QSSHPNET.VBStrToHPStr(TxtxretStJobCat.PadRight(10), 10)
                        Else
                            .TxtxretStJobCat = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        .TxtxretErRpeRate = QSSHPNET.VarToCOMP(TxtxretErRpeRate, 0, 6)
                        .TxtxretErPenRate = QSSHPNET.VarToCOMP(TxtxretErPenRate, 0, 6)
                    End With
                    ' Marshals the filled scratch structure, giving one character per marshaled
                    ' byte, 80 for this layout.
                    Return sHPInt.AsString()
                Catch ue As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses text in the given layout into a new record. It reads nothing from the instance it
        ''' is called on, so that instance's Tag, ExtraData and fields are not carried over.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As TXTXRET
            Try
                ' Built through the dummy-argument constructor so the returned record has its own
                ' empty ExtraData and a new Tag; IsDirty stays False.
                Dim rec As New TXTXRET(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed structure is stored back into the shared field, replacing
                    ' whatever the last AsString or FromString left there, and the fields below
                    ' are read from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each fixed-width char array back into text of that width
                    ' for the QSSHPNET readers.
                    rec.TxtxretEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxtxretEffDate))
                    rec.TxtxretAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxtxretAuditDate))
                    rec.TxtxretAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxtxretAuditId))
                    rec.TxtxretComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxtxretComment))
                    rec.TxtxretEeRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretEeRate), 6)
                    rec.TxtxretErRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretErRate), 6)
                    rec.TxtxretEeCare = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretEeCare), 6)
                    rec.TxtxretErCare = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretErCare), 6)
                    rec.TxtxretPdi = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretPdi), 6)
                    rec.TxtxretStJobCat = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxtxretStJobCat))
                    rec.TxtxretErRpeRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretErRpeRate), 6)
                    rec.TxtxretErPenRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxtxretErPenRate), 6)
                Else
                    ' Every format other than QDBI is parsed with the HP layout, mirroring the
                    ' AsString branch.
                    sHPInt = sHPInt.FromString(str)
                    rec.TxtxretEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxtxretEffDate))
                    rec.TxtxretAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.TxtxretAuditDate))
                    rec.TxtxretAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxtxretAuditId))
                    rec.TxtxretComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxtxretComment))
                    rec.TxtxretEeRate = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretEeRate), 6)
                    rec.TxtxretErRate = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretErRate), 6)
                    rec.TxtxretEeCare = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretEeCare), 6)
                    rec.TxtxretErCare = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretErCare), 6)
                    rec.TxtxretPdi = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretPdi), 6)
                    rec.TxtxretStJobCat = QSSHPNET.HPStrToVBStr(New String(sHPInt.TxtxretStJobCat))
                    rec.TxtxretErRpeRate = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretErRpeRate), 6)
                    rec.TxtxretErPenRate = QSSHPNET.COMPToVar(New String(sHPInt.TxtxretErPenRate), 6)
                End If
                Return rec
            Catch ue As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the record this is called on is the one serialized.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new TXTXRET boxed as IMasterfileRetriever; the receiver's own fields are
        ''' left unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP image of a record. Fields marshal in declaration order with no gaps, each
        ''' as SizeConst one-byte characters, so this order fixes the offsets in the text; for
        ''' example TxtxretComment occupies offsets 12 to 41.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxtxretComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretEeCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretErCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretPdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend TxtxretStJobCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretErRpeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxtxretErPenRate() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory of its marshaled size, reads those bytes
            ''' back into an array and converts them to text. The Finally frees the memory even if
            ''' StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        ' Each char array is written as its fixed count of ANSI bytes, so the
                        ' copied block lines up with the offsets set by the field order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ue As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds an HPStruct from text by copying it into unmanaged memory as ANSI bytes and
            ''' marshaling that memory back into a structure.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' PadRight never shortens, so a string longer than the record is copied whole
                    ' and PtrToStructure reads only its first 80 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure always reads the full marshaled size of the record. The
                    ' string is therefore first padded with spaces to that many characters, so a
                    ' shorter string gives blanks in the tail of the record.
                    Dim rec As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The memory is freed only after PtrToStructure has copied its bytes into
                    ' rec's arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return rec
                Catch ue As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same byte-to-character mapping as the QDBIStruct version, but the blank
            ''' result for a Nothing array is sized from sHPInt, 80 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), structSize)
                    End If

                    Dim sb = New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ue As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 at two bytes per character, so "AB" gives four bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ue As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXTXRET.  message>" + ue.Message.ToString + "<stacktrace>" + ue.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
