' Converts an employment-document record between the public fields of D_EMP_DOCUMENT and one of
' two fixed-width text layouts, chosen by a format string. A format of "QDBI" (trimmed, any case)
' selects QDBIStruct, and any other value selects HPStruct. AsString passes each field through a
' QSSHPNET converter into a Shared scratch struct, then marshals that struct to bytes and a
' string. FromString reverses this: it parses into the same Shared struct and copies the values
' into a new D_EMP_DOCUMENT. ObjectToString and StringToObject forward to these two methods, and
' GetSize reports the marshaled size of the chosen layout. Every failure is shown in a message box
' and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Structure D_CHANGE_LOG
        Implements IMasterfileRetriever
        'QDBInext I-O version.
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Turns a string into raw bytes for D_CHANGE_LOG's QDBIStruct, using UnicodeEncoding
            ''' with its default settings.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' The defaults give UTF-16 little-endian with two bytes per char and no
                    ' byte-order mark, so "AB" becomes the four bytes 41 00 42 00. A Nothing input
                    ' makes GetBytes throw, and that exception lands in the Catch below.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' Every error path in this file works the same way. It shows the message and
                    ' stack trace in a modal box, then raises a new ApplicationException with the
                    ' same text. The original exception is not attached as InnerException, so
                    ' callers only ever catch ApplicationException.
                    MsgBox("Error in StringToByteArray.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_CHANGE_LOG" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_CHANGE_LOG" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct
    End Structure 'D_CHANGE_LOG


    Partial Structure D_EMP_DOCUMENT
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Only the String constructor sets Tag and ExtraData. A default-valued structure, or one
        ''' made with New D_EMP_DOCUMENT(), leaves both as Nothing. Neither field is written by
        ''' AsString.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The serialization code here never reads or sets IsDirty. A record returned by FromString
        ''' starts with it False.
        ''' </summary>
        Public IsDirty As Boolean
        '***********************************************************
        'START OF STRING DECLARATION
        '***********************************************************
        '***********************************************************
        'Start of EMPLOYMENT DOCUMENT
        '***********************************************************
        Public EdoDiSsn As String
        ''' <summary>
        ''' EdoSsn0 is a 1-digit numeric field in the HP layout and EdoSsn is a 9-digit one. The
        ''' QDBI layout writes EdoSsn but not EdoSsn0.
        ''' </summary>
        Public EdoSsn0 As Integer
        Public EdoSsn As Integer
        ''' <summary>
        ''' EdoR20DiSsn, EdoDiNo and EdoR10DiSsn are each 2-char text fields in the HP layout. When
        ''' a value is Nothing it is written as spaces.
        ''' </summary>
        Public EdoR20DiSsn As String
        ''' <summary>
        ''' The R20 SSN pair uses the same 1-digit and 9-digit widths as EdoSsn0 and EdoSsn.
        ''' </summary>
        Public EdoR20Ssn0 As Integer
        Public EdoR20Ssn As Integer
        ''' <summary>
        ''' EdoR20Type is 8 chars wide in both layouts.
        ''' </summary>
        Public EdoR20Type As String
        Public EdoDiNo As String
        Public EdoR10DiSsn As String
        ''' <summary>
        ''' EdoR10Type is written only in the HP layout, 8 chars wide.
        ''' </summary>
        Public EdoR10Type As String
        ''' <summary>
        ''' Each layout encodes this Date with a different converter: VBDateToCOMP for HP and
        ''' VBDateToHPUnsignedNum for QDBI. The HP record gives it a 4-char slot.
        ''' </summary>
        Public EdoEffDate As Date
        ''' <summary>
        ''' EdoDocumentLoc is 50 chars wide, EdoComment 60 and EdoMiscFlag 10, and these widths are
        ''' the same in both layouts.
        ''' </summary>
        Public EdoDocumentLoc As String
        Public EdoComment As String
        Public EdoMiscFlag As String
        ''' <summary>
        ''' EdoAuditId is written 4 chars wide in the HP layout and 8 wide in the QDBI layout.
        ''' </summary>
        Public EdoAuditId As String
        Public EdoAuditDate As Date
        ''' <summary>
        ''' EdoAuditTime is converted with width 8 in both layouts: VarToCOMP for HP and
        ''' VarToHPUnsignedNum for QDBI.
        ''' </summary>
        Public EdoAuditTime As Integer
        '***********************************************************
        'END   OF   EMPLOYMENT DOCUMENT
        '***********************************************************
        '***********************************************************
        'END   OF STRING DECLARATION
        '***********************************************************
        Private Shared sHPInt As HPStruct = New HPStruct()
        ''' <summary>
        ''' All instances share sHPInt and sQDBIInt. Each AsString or FromString call overwrites the
        ''' fields it assigns, and GetSize measures these same two instances.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes a string it
        ''' never uses. That gives a place to create Tag and ExtraData. FromString calls it with
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        '***********************************************************
        'Start of structure:.
        '***********************************************************
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshaled in declaration order, each as an inline char array of its
            ''' SizeConst width. The 17 widths add up to 180 chars. This order and these widths
            ''' define the HP record, so reordering or resizing a field shifts every field after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EdoDiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EdoSsn0 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend EdoSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EdoR20DiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EdoR20Ssn0 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend EdoR20Ssn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EdoR20Type As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EdoDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EdoR10DiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EdoR10Type As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EdoEffDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend EdoDocumentLoc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend EdoComment As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EdoMiscFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EdoAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EdoAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EdoAuditTime As Char()

            ''' <summary>
            ''' Flattens the struct into raw bytes and converts them to the record string. The
            ''' public AsString calls this after it has set every field.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The marshaled size comes from the SizeConst widths, not from what the char
                    ' arrays currently hold, so the buffer is the same size on every call.
                    Dim sourceSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    ' Unmanaged memory is used because StructureToPtr is what lays the char arrays
                    ' inline in field order. The managed struct only holds references to those
                    ' arrays.
                    Dim iRetPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sourceSize)
                    Try
                        ' Each field is written into the block at its place in the layout, filling
                        ' its SizeConst width.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, iRetPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(iRetPtr, bytes, 0, sourceSize)
                    Finally
                        ' The block is freed whether marshaling succeeds or fails. Any error is
                        ' still reported by the outer Catch.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(iRetPtr)
                    End Try
                    ' ByteArrayToString turns the bytes into the string that the public AsString
                    ' returns unchanged.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Like AsString and FromString, this trims and upper-cases the format string before
        ''' comparing it. For example, "qdbi" or "QDBI " returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the shared instance depends only on the declared layout. The
                    ' result is the same whatever the last AsString or FromString left in the
                    ' buffer.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch runs for Nothing, an empty string or any format other than QDBI.
                    ' It covers the 17 HPStruct fields.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Builds the record by filling the matching Shared struct field by field, then marshaling
        ''' it with the nested AsString. Text fields follow one rule: Nothing becomes spaces of the
        ''' field width, and any other value is right-padded to that width. PadRight never shortens,
        ''' so a longer value reaches the converter at full length along with the width. For
        ''' example, EdoComment "Hired" is passed as "Hired" plus 55 spaces, with width 60.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim uc = Trim(UCase(DataFormatString))
            ' In this layout the code writes only EdoDiSsn, EdoSsn, EdoR20Type, the two dates,
            ' EdoDocumentLoc, EdoComment, EdoMiscFlag, EdoAuditId and EdoAuditTime. The Ssn0
            ' fields, the R20 SSN parts, EdoDiNo and the R10 fields are not written.
            If uc = "QDBI" Then
                Try
                    With sQDBIInt

                        If EdoDiSsn IsNot Nothing Then
                            ' In this layout EdoDiSsn does not go through VBStrToHPStr. It is
                            ' padded to 3 and passed through InflateString with "0" and False, and
                            ' FromString reads it back with DeflateString.
                            .EdoDiSsn = QSSHPNET.InflateString(EdoDiSsn.PadRight(3), 3, "0", False)
                        Else : .EdoDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        ' EdoSsn is written as an unsigned number of width 9, with 0 as the last
                        ' argument.
                        .EdoSsn = QSSHPNET.VarToHPUnsignedNum(EdoSsn, 9, 0)



                        If EdoR20Type IsNot Nothing Then
                            .EdoR20Type = QSSHPNET.VBStrToHPStr(EdoR20Type.PadRight(8), 8)
                        Else : .EdoR20Type = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        .EdoEffDate = QSSHPNET.VBDateToHPUnsignedNum(EdoEffDate)


                        If EdoDocumentLoc IsNot Nothing Then
                            .EdoDocumentLoc = QSSHPNET.VBStrToHPStr(EdoDocumentLoc.PadRight(50), 50)
                        Else : .EdoDocumentLoc = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If


                        If EdoComment IsNot Nothing Then
                            .EdoComment = QSSHPNET.VBStrToHPStr(EdoComment.PadRight(60), 60)
                        Else : .EdoComment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If


                        If EdoMiscFlag IsNot Nothing Then
                            .EdoMiscFlag = QSSHPNET.VBStrToHPStr(EdoMiscFlag.PadRight(10), 10)
                        Else : .EdoMiscFlag = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If


                        If EdoAuditId IsNot Nothing Then
                            .EdoAuditId = QSSHPNET.VBStrToHPStr(EdoAuditId.PadRight(8), 8)
                        Else : .EdoAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        .EdoAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EdoAuditDate)

                        ' EdoAuditTime is written as an unsigned number of width 8.
                        .EdoAuditTime = QSSHPNET.VarToHPUnsignedNum(EdoAuditTime, 8, 0)

                    End With
                    ' The With block changed the Shared sQDBIInt in place, so this call marshals
                    ' the values that were just assigned.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every one of the 17 HPStruct fields is assigned in this branch, so no value
                    ' from an earlier call stays in the buffer.
                    With sHPInt

                        If EdoDiSsn IsNot Nothing Then
                            .EdoDiSsn = QSSHPNET.VBStrToHPStr(EdoDiSsn.PadRight(2), 2)
                        Else : .EdoDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' EdoSsn0 goes into the 1-char slot and EdoSsn, on the next line, into the
                        ' 9-char slot.
                        .EdoSsn0 = QSSHPNET.VarToHPUnsignedNum(EdoSsn0, 1, 0)

                        .EdoSsn = QSSHPNET.VarToHPUnsignedNum(EdoSsn, 9, 0)


                        If EdoR20DiSsn IsNot Nothing Then
                            .EdoR20DiSsn = QSSHPNET.VBStrToHPStr(EdoR20DiSsn.PadRight(2), 2)
                        Else : .EdoR20DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        .EdoR20Ssn0 = QSSHPNET.VarToHPUnsignedNum(EdoR20Ssn0, 1, 0)

                        .EdoR20Ssn = QSSHPNET.VarToHPUnsignedNum(EdoR20Ssn, 9, 0)


                        If EdoR20Type IsNot Nothing Then
                            .EdoR20Type = QSSHPNET.VBStrToHPStr(EdoR20Type.PadRight(8), 8)
                        Else : .EdoR20Type = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If


                        If EdoDiNo IsNot Nothing Then
                            .EdoDiNo = QSSHPNET.VBStrToHPStr(EdoDiNo.PadRight(2), 2)
                        Else : .EdoDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If


                        If EdoR10DiSsn IsNot Nothing Then
                            .EdoR10DiSsn = QSSHPNET.VBStrToHPStr(EdoR10DiSsn.PadRight(2), 2)
                        Else : .EdoR10DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If


                        If EdoR10Type IsNot Nothing Then
                            .EdoR10Type = QSSHPNET.VBStrToHPStr(EdoR10Type.PadRight(8), 8)
                        Else : .EdoR10Type = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' VBDateToCOMP fills the 4-char EdoEffDate slot, and EdoAuditDate below
                        ' uses the same converter.
                        .EdoEffDate = QSSHPNET.VBDateToCOMP(EdoEffDate)


                        If EdoDocumentLoc IsNot Nothing Then
                            .EdoDocumentLoc = QSSHPNET.VBStrToHPStr(EdoDocumentLoc.PadRight(50), 50)
                        Else : .EdoDocumentLoc = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If


                        If EdoComment IsNot Nothing Then
                            .EdoComment = QSSHPNET.VBStrToHPStr(EdoComment.PadRight(60), 60)
                        Else : .EdoComment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If


                        If EdoMiscFlag IsNot Nothing Then
                            .EdoMiscFlag = QSSHPNET.VBStrToHPStr(EdoMiscFlag.PadRight(10), 10)
                        Else : .EdoMiscFlag = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If


                        If EdoAuditId IsNot Nothing Then
                            ' Width 4 here matches the SizeConst of 4 that HPStruct declares for
                            ' EdoAuditId.
                            .EdoAuditId = QSSHPNET.VBStrToHPStr(EdoAuditId.PadRight(4), 4)
                        Else : .EdoAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        .EdoAuditDate = QSSHPNET.VBDateToCOMP(EdoAuditDate)

                        ' FromString reads this value back with COMPToVar.
                        .EdoAuditTime = QSSHPNET.VarToCOMP(EdoAuditTime, 8, 0)

                    End With
                    ' Marshals the freshly filled sHPInt and returns the record string.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & _
                      "PERPAY" & _
                      " and structure>" & _
                      "D_EMP_DOCUMENT" & _
                      "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Ignores the fields of Me. It parses str into the Shared struct for the chosen layout,
        ''' then copies each field, converted back to .NET types, into a new D_EMP_DOCUMENT. The
        ''' caller gets that new value, and Me is left unchanged. Each read uses the counterpart of
        ''' the converter AsString used for that field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_EMP_DOCUMENT
            Try
                ' The String constructor is what gives the result a non-null Tag and an empty
                ' ExtraData. The argument passed to it is not used.
                Dim temp = New D_EMP_DOCUMENT(Nothing)
                Dim uc = Trim(UCase(DataFormatString))
                If uc = "QDBI" Then
                    ' The nested FromString returns a filled struct that replaces the Shared
                    ' buffer, so every read below sees this record.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' Reverses the InflateString step that AsString used for this field.
                    temp.EdoDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EdoDiSsn), 2, "0", True)

                    ' The 9-digit SSN is read back as an unsigned number.
                    temp.EdoSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EdoSsn), 0)


                    temp.EdoR20DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EdoDiSsn), 2, "0", True)

                    temp.EdoR20Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EdoSsn), 0)

                    temp.EdoR20Type = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoR20Type))

                    temp.EdoDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.EdoDiSsn), 2, "0", True)

                    temp.EdoR10DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EdoDiSsn), 2, "0", True)

                    temp.EdoR10Type = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoR20Type))

                    ' HPUnsignedNumToVBDate matches the VBDateToHPUnsignedNum used on write, and
                    ' EdoAuditDate is read the same way.
                    temp.EdoEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EdoEffDate))

                    temp.EdoDocumentLoc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoDocumentLoc))

                    temp.EdoComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoComment))

                    temp.EdoMiscFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoMiscFlag))

                    temp.EdoAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EdoAuditId))

                    temp.EdoAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EdoAuditDate))

                    ' The value is read back as an unsigned number with 0 as the last argument,
                    ' matching AsString's width-8 write.
                    temp.EdoAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EdoAuditTime), 0)

                Else
                    ' The HP record is parsed into the Shared sHPInt, which is then read field by
                    ' field.
                    sHPInt = sHPInt.FromString(str)

                    ' All HP text fields come back through HPStrToVBStr.
                    temp.EdoDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoDiSsn))

                    ' EdoSsn0 is read from the 1-char slot and EdoSsn, on the next line, from the
                    ' 9-char slot.
                    temp.EdoSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EdoSsn0), 0)

                    temp.EdoSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EdoSsn), 0)


                    temp.EdoR20DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoR20DiSsn))

                    temp.EdoR20Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EdoR20Ssn0), 0)

                    temp.EdoR20Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EdoR20Ssn), 0)

                    temp.EdoR20Type = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoR20Type))

                    temp.EdoDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoDiNo))

                    temp.EdoR10DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoR10DiSsn))

                    temp.EdoR10Type = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoR10Type))

                    ' COMPToVBDate reverses the VBDateToCOMP written by the HP branch of AsString.
                    temp.EdoEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EdoEffDate))

                    temp.EdoDocumentLoc = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoDocumentLoc))

                    temp.EdoComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoComment))

                    temp.EdoMiscFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoMiscFlag))

                    temp.EdoAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.EdoAuditId))

                    temp.EdoAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EdoAuditDate))

                    ' COMPToVar reverses the VarToCOMP used for EdoAuditTime on write.
                    temp.EdoAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.EdoAuditTime), 0)

                End If
                ' temp is a structure, so the caller receives a copy. If the Catch runs, nothing
                ' is returned and an ApplicationException propagates instead.
                Return temp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & _
                  "PERPAY" & _
                  " and structure>" & _
                  "D_EMP_DOCUMENT" & _
                  "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & _
                  "PERPAY" & _
                  " and structure>" & _
                  "D_EMP_DOCUMENT" & _
                  "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Forwards to AsString, so the result depends only on the fields of this instance and the
        ''' format string.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returning FromString's new record as IMasterfileRetriever boxes the structure. Changes
        ''' made through the interface reference therefore do not reach any other copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
