' Converts comment records between .NET structures and fixed-width masterfile record strings, and
' reports the size of format records. There are two layouts: one is chosen when the format string
' trims and upper-cases to QDBI, and the other is used for every other format. For a comment
' record, the public AsString copies the record's fields through QSSHPNET conversions into a
' shared holder for the chosen layout. That holder's own AsString then marshals it to unmanaged
' memory and reads the bytes back as a string with one character per byte. FromString runs the
' same path in reverse, and the IMasterfileRetriever methods forward to these two.
Option Strict Off

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    ' ***************************************************************
    ' ***************************************************************
    ' **  Start PHST_D_COMMENTS 
    ' ***************************************************************
    ' ***************************************************************


    Partial Public Structure PHST_D_COMMENTS
        Implements TELTANORNetBase.IMasterfileRetriever
        '' Comment Level. 
        Public ComDiNo As String
        '' Full Ss# Suffix 
        Public ComSsn0 As Integer
        '' Full Social Security No. 
        Public ComSsn As Integer
        ''' <summary>
        ''' Free text, always written as exactly 60 characters in both layouts: shorter text is
        ''' right-padded with spaces, and Nothing becomes 60 spaces.
        ''' </summary>
        Public ComComments As String
        '' Basic Area. 
        Public ComIdRecordNo As String
        '' Basic Version. 
        Public ComIdSeq As String
        '' Audit Id. 
        Public ComAuditId As String
        '' Audit Date. 
        Public ComAuditDate As DateTime
        '' Audit Time. 
        Public ComAuditTime As Integer


        ''' <summary>
        ''' Private structure built to mirror the data in an MPE masterfile record.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' This is the MPE layout. The widths are 2+1+9+60+2+2, which is 76 characters, and
            ''' marshaling lays the arrays out in declaration order, so the order of these fields is
            ''' the order of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ComDiNo() As Char    '''  Comment Level. 

            ''' <summary>
            ''' This one-character field exists only in this layout. The QDBI layout has no place
            ''' for it, so ComSsn0 is not carried through a QDBI write or read.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ComSsn0() As Char    '''  Full Ss# Suffix 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend ComSsn() As Char    '''  Full Social Security No. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> Friend ComComments() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ComIdRecordNo() As Char    '''  Basic Area. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ComIdSeq() As Char    '''  Basic Version. 


            ''' <summary>
            ''' Marshals this layout into a new unmanaged block of SizeOf(Me) bytes, copies the
            ''' block into a managed buffer, and turns that buffer into a string with one character
            ''' per byte.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim j, AllocSize As Integer
                    j = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB arrays are declared by upper bound, so SizeOf minus 1 gives a buffer of
                    ' exactly j bytes.
                    AllocSize = System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1
                    Dim buffer(AllocSize) As Byte
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(j)
                    Try
                        ' Each char array is written at its SizeConst width. The Finally frees the
                        ' block even if marshaling or copying throws.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, buffer, 0, j)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try

                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    ' Every failure is shown in a message box and then rethrown as an
                    ' ApplicationException carrying the original message and stack trace, so
                    ' callers still get the error after the box is dismissed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Builds a new layout value from a record string. Me supplies only the size and the
            ''' type, and its own fields are not changed.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Try
                    Dim NumOfBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is padded so the unmanaged copy covers the whole layout. Example:
                    ' for the 76-character MPE layout, a 70-character string gains six spaces, so
                    ' the final two-character field is read from the string and not from past its
                    ' end. PadRight never truncates, so a longer string is passed whole and only
                    ' its first NumOfBytes characters are read.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NumOfBytes)))
                    Dim ReturnStruct As HPStruct = Nothing
                    ' PtrToStructure returns an Object; Option Strict Off lets it be assigned back
                    ' to the structure type without a cast.
                    ReturnStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType())
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)

                    FromString = ReturnStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Maps each byte to the character Chr gives for its value, so the string has one
            ''' character per byte. Bytes above 127 are mapped through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String

                Try
                    ' AllocSize is taken from the shared MPE holder and is used only when the
                    ' array is Nothing. In that case the result is one space per marshaled byte of
                    ' the layout.
                    Dim AllocSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Dim retFiller As New String(CType(Space(1), Char), AllocSize)
                        Return retFiller
                    End If
                    Dim tempStr = ""
                    For Each element As Byte In byteArray
                        tempStr &= Chr(CInt(element)).ToString
                    Next
                    Return tempStr

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 at two bytes per character. That is
            ''' not the one-byte-per-character form that AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


        End Structure

        ''' <summary>
        ''' This is the QDBI layout, with widths 3+9+60+2+2+8+8+8, which is 100 characters. It drops
        ''' ComSsn0, widens ComDiNo to three characters and adds the three eight-character audit
        ''' fields. Its methods work the same way as the MPE layout's methods.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' The public AsString fills this three-character field through InflateString with
            ''' width 3, and the public FromString reads it back through DeflateString with width 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend ComDiNo() As Char    '''  Comment Level. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend ComSsn() As Char    '''  Full Social Security No. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> Friend ComComments() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ComIdRecordNo() As Char    '''  Basic Area. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ComIdSeq() As Char    '''  Basic Version. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ComAuditId() As Char    '''  Audit Id. 

            ''' <summary>
            ''' The audit date is held as eight characters. The public methods convert it to and
            ''' from a DateTime through QSSHPNET.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ComAuditDate() As Char    '''  Audit Date. 

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ComAuditTime() As Char    '''  Audit Time. 

            '''<summary>
            '''  Gets a string that is the aggregate of the other variables as defined in the data file.
            '''  The string contained within is suitable for passing to a data file.
            '''</summary>
            Friend Function AsString() As String

                Try
                    Dim j, AllocSize As Integer
                    ' j is the record length in bytes. The buffer's upper bound of j - 1 makes it
                    ' exactly that long.
                    j = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    AllocSize = System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1
                    Dim buffer(AllocSize) As Byte
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(j)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, buffer, 0, j)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try

                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Works like the MPE layout's FromString but is sized to this layout, so a string
            ''' shorter than 100 characters is right-padded with spaces before it is marshaled.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try
                    Dim NumOfBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NumOfBytes)))
                    Dim ReturnStruct As QDBIStruct = Nothing
                    ReturnStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType())
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)

                    FromString = ReturnStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String

                Try
                    ' Measured on the shared QDBI holder, so a Nothing array yields one space per
                    ' marshaled byte of the QDBI layout.
                    Dim AllocSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Dim retFiller As New String(CType(Space(1), Char), AllocSize)
                        Return retFiller
                    End If
                    Dim tempStr = ""
                    For Each element As Byte In byteArray
                        tempStr &= Chr(CInt(element)).ToString
                    Next
                    Return tempStr

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Picks a layout from DataFormatString, fills that layout's shared holder from this
        ''' record, and returns the holder's marshaled string. Only a value that is exactly QDBI
        ''' after trimming and upper-casing takes the QDBI path. Any other value, including Nothing
        ''' or an empty string, takes the MPE path.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            '*******************************************************************************
            '*  Gets a string that is the aggregate of the other variables as defined in the data file.
            '*  The string contained within is suitable for passing to a data file.
            '*  Note:  If using micro focus strings to get data in and out of the file, 
            '*  you must remember that the strings are terminated by a low value.  
            '*  A low value is binary zero, and is not equal to character zero "0".  
            '*  If you build your own file I/O, you must make sure there is a low 
            '*  value after your last string in the file.
            '*******************************************************************************

            '* If AsString is called by a QDBI structure, then indicate this to the HP struct AsString Function
            Dim DataFormatStringTrimmed As String = Trim(UCase(DataFormatString))
            ' Example: " qdbi " trims and upper-cases to QDBI and takes this branch, but "QDB I"
            ' does not, so it produces an MPE record.
            If DataFormatStringTrimmed = "QDBI" Then
                Try
                    ' The holder is shared across all instances, so the values written here stay
                    ' in it after the call. Every field of the layout is rewritten on each call,
                    ' so nothing from an earlier record leaks into this one.
                    With sQDBIInt
                        If ComDiNo IsNot Nothing Then
                            ' ComDiNo is padded to three characters before InflateString, and the
                            ' width argument of 3 matches the QDBI field. Nothing is replaced by
                            ' three spaces.
                            .ComDiNo = QSSHPNET.InflateString(ComDiNo.PadRight(3), 3, "0", False)
                        Else
                            .ComDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' ComSsn goes through VarToHPUnsignedNum with width 9, which matches the
                        ' QDBI field. ComSsn0 has no QDBI field and is not written.
                        .ComSsn = QSSHPNET.VarToHPUnsignedNum(ComSsn, 9, 0)
                        If ComComments IsNot Nothing Then
                            .ComComments = QSSHPNET.VBStrToHPStr(ComComments.PadRight(60), 60)
                        Else
                            .ComComments = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If ComIdRecordNo IsNot Nothing Then
                            ' Every string field follows the same rule: pad to the field width so
                            ' short values end in spaces, use spaces in place of Nothing, then
                            ' convert with that width.
                            .ComIdRecordNo = QSSHPNET.VBStrToHPStr(ComIdRecordNo.PadRight(2), 2)
                        Else
                            .ComIdRecordNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If ComIdSeq IsNot Nothing Then
                            .ComIdSeq = QSSHPNET.VBStrToHPStr(ComIdSeq.PadRight(2), 2)
                        Else
                            .ComIdSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If ComAuditId IsNot Nothing Then
                            .ComAuditId = QSSHPNET.VBStrToHPStr(ComAuditId.PadRight(8), 8)
                        Else
                            .ComAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The audit date and time are written only in this branch. The MPE layout
                        ' has no audit fields, so every other format drops them.
                        .ComAuditDate = QSSHPNET.VBDateToHPUnsignedNum(ComAuditDate)
                        .ComAuditTime = QSSHPNET.VarToHPUnsignedNum(ComAuditTime, 8, 0)
                        ' Marshals the filled holder. The length of the result is the size of the
                        ' QDBI layout, not the total length of the public strings.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else    '* Call is from MPE or PC
                Try
                    With sHPInt
                        If ComDiNo IsNot Nothing Then
                            ' In the MPE layout ComDiNo is a plain two-character string, so it
                            ' goes through VBStrToHPStr and not InflateString.
                            .ComDiNo = QSSHPNET.VBStrToHPStr(ComDiNo.PadRight(2), 2)
                        Else
                            .ComDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' ComSsn0 is written only in this layout, with width 1.
                        .ComSsn0 = QSSHPNET.VarToHPUnsignedNum(ComSsn0, 1, 0)
                        .ComSsn = QSSHPNET.VarToHPUnsignedNum(ComSsn, 9, 0)
                        If ComComments IsNot Nothing Then
                            .ComComments = QSSHPNET.VBStrToHPStr(ComComments.PadRight(60), 60)
                        Else
                            .ComComments = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If ComIdRecordNo IsNot Nothing Then
                            .ComIdRecordNo = QSSHPNET.VBStrToHPStr(ComIdRecordNo.PadRight(2), 2)
                        Else
                            .ComIdRecordNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If ComIdSeq IsNot Nothing Then
                            .ComIdSeq = QSSHPNET.VBStrToHPStr(ComIdSeq.PadRight(2), 2)
                        Else
                            .ComIdSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The result is as long as the marshaled MPE layout.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses a record string into a new PHST_D_COMMENTS. Me is not changed, but the shared
        ''' holder for the chosen layout is overwritten with the parsed record. Fields the chosen
        ''' layout lacks keep the values the new record starts with: ComSsn0 after a QDBI read, and
        ''' the three audit fields after an MPE read.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PHST_D_COMMENTS
            '*******************************************************************************
            '*  Converts from a string to the structure object.
            '*******************************************************************************

            Try

                Dim ph As PHST_D_COMMENTS = New PHST_D_COMMENTS(Nothing)

                Dim DataFormatStringTrimmed As String = Trim(UCase(DataFormatString))
                ' This is the same trimmed, upper-cased test that AsString uses. A string written
                ' under one format string must be read back with one that resolves to the same
                ' layout, because the layouts differ in length (76 against 100 characters) and in
                ' which fields they hold.
                If DataFormatStringTrimmed = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI level is read back through DeflateString with width
                    ' 2.
                    ph.ComDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.ComDiNo), 2, "0", True)
                    ph.ComSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ComSsn), 0)
                    ph.ComComments = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ComComments))
                    ph.ComIdRecordNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ComIdRecordNo))
                    ph.ComIdSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ComIdSeq))
                    ph.ComAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ComAuditId))
                    ' HPUnsignedNumToVBDate turns the eight-character audit date back into a
                    ' DateTime. This reverses the VBDateToHPUnsignedNum call in AsString.
                    ph.ComAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ComAuditDate))
                    ph.ComAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ComAuditTime), 0)
                Else    '* Call is from MPE or PC
                    ' Each char array is wrapped into a String before conversion, so the QSSHPNET
                    ' helpers see the raw fixed-width text, trailing spaces included.
                    sHPInt = sHPInt.FromString(str)
                    ph.ComDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.ComDiNo))
                    ph.ComSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ComSsn0), 0)
                    ph.ComSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ComSsn), 0)
                    ph.ComComments = QSSHPNET.HPStrToVBStr(New String(sHPInt.ComComments))
                    ph.ComIdRecordNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.ComIdRecordNo))
                    ph.ComIdSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.ComIdSeq))
                End If

                Return ph

            Catch ex As Exception
                ' The message box is shown first, then the ApplicationException is thrown, so a
                ' parse failure never returns a partly filled record.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function


        ' ***************************************************************
        ' **  Start of implemented IMasterfileRetriever methods
        ' ** Enables consistent and uniform behavior for masterfile string to structure
        ' ** and vice versa conversion.
        ' **
        Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) _
                    As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is ignored. The record that gets serialized is always this
            ' instance.
            Return Me.AsString(DataFormatString)
        End Function


        Function StringToObject(str As String, DataFormatString As String) _
                    As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns the newly parsed record boxed as the interface. This instance is left
            ' unchanged, so callers must use the return value.
            Return Me.FromString(str, DataFormatString)
        End Function
        ' ***************************************************************
        ' **  End of implemented IMasterfileRetriever methods
        ' *************************************************************

    End Structure


    ' ***************************************************************
    ' ***************************************************************
    ' **  End PHST_D_COMMENTS 
    ' ***************************************************************
    ' ***************************************************************


    ' ***************************************************************
    ' ***************************************************************
    ' **  Start PHST_D_FORMAT 
    ' ***************************************************************
    ' ***************************************************************

    Partial Public Structure PHST_D_FORMAT
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are allocated only by New(dummy). A value made any other way, such as
        ''' a default value or an array element, has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        '' Comment Level. 
        Public DiNo As String
        '' Comment Type. 
        Public FormatId As String
        Public FieldName As String
        Public FieldTitle As String
        Public FieldSize As Integer
        Public FieldDivider As String
        Public FieldJustify As String
        '' Basic Area. 
        Public LineIdArea As String
        '' Basic Entry No. 
        Public LineIdNo As String
        '' Basic Version. 
        Public LineSeq As String
        '' Audit Id. 
        Public AuditId As String
        '' Audit Date. 
        Public AuditDate As DateTime
        '' Audit Time. 
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared layout holders, one of each for all PHST_D_FORMAT values. GetSize is Shared, so
        ''' it measures these holders and not an instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' dummy is never read. The argument only gives the structure a constructor that can be
        ''' called to allocate Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' Gets the size of a record
        ''' </summary>
        ''' <param name="DataFormatString">Format string considerations for the data files.  Data formats include QDBI, BTRV, Micro Focus, or MPE Intrinsic</param>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' iReturn is set in whichever branch runs. Both branches rethrow on failure, so any
            ' value returned is a measured size.
            Dim iReturn As Integer

            ' As in the comment record's AsString and FromString, this check trims and upper-cases,
            ' so " qdbi" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    ' SizeOf gives the marshaled byte size, built from the SizeConst widths, not
                    ' the size of the managed object.
                    iReturn = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    ' The message names GetSizeQDBI here and GetSizeMPE in the other branch, so
                    ' the message shows which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            Else

                Try
                    ' Any other format, once trimmed and upper-cased, returns the MPE record size.
                    iReturn = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' Callers can use this value to know how many characters one record of the chosen
            ' format occupies.
            Return iReturn

        End Function

    End Structure


End Class
