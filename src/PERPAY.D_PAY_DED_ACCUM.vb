' Converts a payroll deduction-accumulation record between this structure's own fields and
' fixed-width record text, in either an HP layout or a QDBI layout. Public AsString trims and
' upper-cases the format name. It encodes each field with a QSSHPNET helper into the char-array
' slots of a staging structure (sQDBIInt or sHPInt), then marshals that structure to bytes and the
' bytes to a string. FromString reverses the path: it marshals the padded text into the staging
' structure and decodes each slot into a new D_PAY_DED_ACCUM. Every method reports a failure in a
' message box and then rethrows it as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Structure Definitions"

    '-----D_PAY_DED_ACCUM-----

    Partial Public Structure D_PAY_DED_ACCUM
        Implements IMasterfileRetriever

        '***Members designated by this style of comment are contained in both
        'the internal and external use Members; a field width comment is 
        'mandatory for those members in internal use only, optional for
        'those in both; it is ignored those in external use only

        '***Members designated by this style of comment are contained in
        'the internal use only Members; a field width comment is mandatory
        'for members of HP string and Alpha types (in this case, min == max
        'length) and recommended for members of Integer and Long types
        ' 2  Spare PDA-DI-SSN-VD;String
        ' 1  Spare PDA-SSN-0;Integer
        ' 9  Employee's soc sec number; spare in def file;Integer
        ' 4  Bank's abs vendor number (spare in def file); Editing Stats- ;alpha-numeric;not zero-filled;;;alpha-upper-case-only;numeric(#-#-#-#);n/a;n/a;0;9999;None;None;None; ;;-;-;;String
        ' 2  Spare PDA-DI-SSN(REDEF PDA-DI-SSN-VD);String
        ' 1  Spare PDA-SSN-20;Integer
        ' 9  Spare PDA-SSN-2;Integer
        ' 2  Spare PDA-DI-VD;String
        ' 4  Editing Stats- ;alpha-numeric;not zero-filled;;;alpha-upper-case-only;numeric(#-#-#-#);n/a;n/a;0;9999;None;None;None; ;;-;-;Spare PDA-VD-NO2(REDEF PDA-VD-NO);String
        ' 2  Spare PDA-DI-NO;String
        ' 5  Accumulated amount for deduction/allowance (refer to FILE 10258; spare in definition file);Double
        '***Shortened from:  Internal only spare area (50 bytes);String
        '50  Spare;String
        ' 4  maint. program number;alpha-upper-case-only;String
        '***Shortened from:  Internal use only audit date (distinct from audit date in file-control block);Date
        ' 4  audit date (distinct from date in file control block);Date
        ' 8  audit time ( distinct from time in file control block);Integer

        '-----I/O Data Member Data-----

        ' If additional or specialized database access is required,
        ' tailoring of these routines is permitted.

        Private Structure HPStruct
            ' 2  Spare PDA-DI-SSN-VD;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdaDiSsnVd() As Char
            ' 1  Spare PDA-SSN-0;Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdaSsn0() As Char
            ' 9  Employee's soc sec number; spare in def file;Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PdaSsn() As Char
            ' 4  Bank's abs vendor number (spare in def file); Editing Stats- ;alpha-numeric;not zero-filled;;;alpha-upper-case-only;numeric(#-#-#-#);n/a;n/a;0;9999;None;None;None; ;;-;-;;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaVdNo() As Char
            ' 2  Spare PDA-DI-SSN(REDEF PDA-DI-SSN-VD);String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdaDiSsn() As Char
            ' 1  Spare PDA-SSN-20;Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdaSsn20() As Char
            ' 9  Spare PDA-SSN-2;Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PdaSsn2() As Char
            ' 2  Spare PDA-DI-VD;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdaDiVd() As Char
            ' 4  Editing Stats- ;alpha-numeric;not zero-filled;;;alpha-upper-case-only;numeric(#-#-#-#);n/a;n/a;0;9999;None;None;None; ;;-;-;Spare PDA-VD-NO2(REDEF PDA-VD-NO);String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaVdNo2() As Char
            ' 2  Spare PDA-DI-NO;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdaDiNo() As Char
            ' 5  Accumulated amount for deduction/allowance (refer to FILE 10258; spare in definition file);Double
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaAccumAmount() As Char
            '***Shortened from:  Internal only spare area (50 bytes);String
            '50  Spare;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend PdaRfu() As Char
            ' 4  maint. program number;alpha-upper-case-only;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaAuditId() As Char
            '***Shortened from:  Internal use only audit date (distinct from audit date in file-control block);Date
            ' 4  audit date (distinct from date in file control block);Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaAuditDate() As Char
            ' 8  audit time ( distinct from time in file control block);Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaAuditTime() As Char

            ''' <summary>
            ''' Builds the HP record text by marshaling this structure to unmanaged memory. Each
            ''' Char array uses ByValArray with the default ANSI char set, so each slot takes
            ''' exactly SizeConst bytes, and the slots total 102.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' The size is taken from the marshaled layout, not the managed fields, so the
                    ' byte array and the unmanaged buffer match the record width.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer must be freed by this method, which is why the copy
                    ' sits in an inner Try with FreeHGlobal in Finally.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes every slot at its fixed offset. A slot array shorter than its
                        ' SizeConst is padded and a longer one is cut to fit by the marshaler, so
                        ' record width does not depend on field contents.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Runs even if StructureToPtr or Copy throws, so the HGlobal block never
                        ' outlives the call.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Turns each byte into one character, so the returned string has exactly one
                    ' character per record byte.
                    AsString = ByteArrayToString(arr)

                Catch e As Exception

                    ' The user sees the message first, then the caller gets a new
                    ' ApplicationException carrying the message and stack trace as text; the
                    ' original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from record text. Me is used only for its size and
            ''' type, so the caller must assign the result (as in sHPInt = sHPInt.FromString(str)).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The text is padded with spaces up to the record width so PtrToStructure
                    ' never reads past the ANSI copy. For example, a 40-character input gains 62
                    ' trailing spaces, and the slots it does not reach come back as spaces. Text
                    ' longer than 102 characters is not shortened, but only the first 102 bytes
                    ' are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Copies consecutive bytes from the ANSI buffer into each Char array slot in
                    ' declaration order, so slot order here must match the record layout.
                    Dim HPInt As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The buffer is freed just before this, so the returned structure holds its
                    ' own arrays, not references into freed memory.
                    FromString = HPInt

                Catch e As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Shared, so it reads the record width from the shared staging field sHPInt rather
            ''' than from an instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try

                    ' This width is used only for the null case below.
                    Dim sRecordLength As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A null array yields a blank record of the HP width, 102 spaces. With
                        ' Option Strict Off, the one-character string from Space(1) converts to
                        ' the Char this String constructor needs.
                        Return New String(Space(1), sRecordLength)
                    End If
                    Dim sBuilder As New System.Text.StringBuilder()
                    ' Each byte becomes one character through Chr, so byte values map one to one
                    ' onto characters in order.
                    For Each part As Byte In byteArray
                        sBuilder.Append(Chr(part))
                    Next
                    ByteArrayToString = sBuilder.ToString()

                Catch e As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding (UTF-16 little-endian), giving two bytes per character.
            ''' That is not the one-byte-per-character layout ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch e As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ' 2  Spare PDA-DI-SSN-VD;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend PdaDiSsnVd() As Char
            ' 9  Employee's soc sec number; spare in def file;Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PdaSsn() As Char
            ' 4  Bank's abs vendor number (spare in def file); Editing Stats- ;alpha-numeric;not zero-filled;;;alpha-upper-case-only;numeric(#-#-#-#);n/a;n/a;0;9999;None;None;None; ;;-;-;;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdaVdNo() As Char
            ' 5  Accumulated amount for deduction/allowance (refer to FILE 10258; spare in definition file);Double
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PdaAccumAmount() As Char
            '***Shortened from:  Internal only spare area (50 bytes);String
            '50  Spare;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend PdaRfu() As Char
            ' 4  maint. program number;alpha-upper-case-only;String
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PdaAuditId() As Char
            '***Shortened from:  Internal use only audit date (distinct from audit date in file-control block);Date
            ' 4  audit date (distinct from date in file control block);Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PdaAuditDate() As Char
            ' 8  audit time ( distinct from time in file control block);Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PdaAuditTime() As Char

            ''' <summary>
            ''' Same marshaling as the HP AsString, but over the QDBI slot widths (3, 9, 4, 8, 50,
            ''' 8, 8, 8), which total 98 bytes.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' SizeOf reflects the QDBI slot widths, so this record is a different length
                    ' from the HP record.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Reuses ByteArrayToString. Its blank-record fallback uses the HP width, but
                    ' here the array is never null, so that branch does not apply.
                    AsString = ByteArrayToString(arr)

                Catch e As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Serializes this record's fields. Any format name other than "QDBI" after trimming and
        ''' upper-casing, including Nothing or an empty name, selects the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            Dim myReturn As String
            ' Normalizing lets " qdbi " select the QDBI layout as well.
            Dim DFS As String = Trim(UCase(DataFormatString))

            If DFS = "QDBI" Then

                ' Fills the staging field sQDBIInt, so its slots keep the values from the latest
                ' call.
                With sQDBIInt
                    Try
                        ' Each string field goes the same way: Nothing becomes all spaces at the
                        ' slot width, and a set value is right-padded to the width first, e.g. "7"
                        ' becomes "7  " for the three-wide QDBI slot.
                        If PdaDiSsnVd Is Nothing Then
                            ' The QDBI slot for this field is three characters against two in HP.
                            ' InflateString widens it here, and FromString narrows it back to two
                            ' with DeflateString.
                            .PdaDiSsnVd = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        Else
                            .PdaDiSsnVd = CType(QSSHPNET.InflateString(PdaDiSsnVd.PadRight(3), 3, "0", False), Char())
                        End If
                        ' The QDBI layout has no slots for PdaSsn0, PdaDiSsn, PdaSsn20, PdaSsn2,
                        ' PdaDiVd, PdaVdNo2 or PdaDiNo, so those fields are not written in this
                        ' branch.
                        .PdaSsn = CType(QSSHPNET.VarToHPUnsignedNum(PdaSsn, 9, 0), Char())
                        If PdaVdNo Is Nothing Then
                            .PdaVdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .PdaVdNo = CType(QSSHPNET.VBStrToHPStr(PdaVdNo.PadRight(4), 4), Char())
                        End If
                        ' The QDBI amount slot is eight characters wide. The 5 and 2 passed here
                        ' must stay in step with the 2 that QDBISignedNumToVar uses when reading.
                        .PdaAccumAmount = CType(QSSHPNET.VarToQDBISignedNum(PdaAccumAmount, 5, 2), Char())
                        If PdaRfu Is Nothing Then
                            .PdaRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        Else
                            .PdaRfu = CType(QSSHPNET.VBStrToHPStr(PdaRfu.PadRight(50), 50), Char())
                        End If
                        If PdaAuditId Is Nothing Then
                            ' The audit id slot is eight wide in QDBI but four in HP, so the pad
                            ' widths differ between the two branches.
                            .PdaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .PdaAuditId = CType(QSSHPNET.VBStrToHPStr(PdaAuditId.PadRight(8), 8), Char())
                        End If
                        ' QDBI stores the audit date and time as unsigned number text in
                        ' eight-character slots. HP stores them through the COMP helpers in
                        ' four-character slots.
                        .PdaAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(PdaAuditDate), Char())
                        .PdaAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(PdaAuditTime, 8, 0), Char())
                        ' Marshals the filled slots into the 98-character QDBI record.
                        myReturn = sQDBIInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End With

            Else
                'HP default format

                With sHPInt
                    Try
                        ' String fields follow the same rule as in QDBI: Nothing becomes spaces, a
                        ' set value is padded to the HP width.
                        If PdaDiSsnVd Is Nothing Then
                            .PdaDiSsnVd = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PdaDiSsnVd = CType(QSSHPNET.VBStrToHPStr(PdaDiSsnVd.PadRight(2), 2), Char())
                        End If
                        ' Single-digit numeric slot. The 1 and 0 passed here are the arguments the
                        ' helper gets for this one-character field.
                        .PdaSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(PdaSsn0, 1, 0), Char())
                        .PdaSsn = CType(QSSHPNET.VarToHPUnsignedNum(PdaSsn, 9, 0), Char())
                        If PdaVdNo Is Nothing Then
                            .PdaVdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .PdaVdNo = CType(QSSHPNET.VBStrToHPStr(PdaVdNo.PadRight(4), 4), Char())
                        End If
                        If PdaDiSsn Is Nothing Then
                            .PdaDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PdaDiSsn = CType(QSSHPNET.VBStrToHPStr(PdaDiSsn.PadRight(2), 2), Char())
                        End If
                        .PdaSsn20 = CType(QSSHPNET.VarToHPUnsignedNum(PdaSsn20, 1, 0), Char())
                        .PdaSsn2 = CType(QSSHPNET.VarToHPUnsignedNum(PdaSsn2, 9, 0), Char())
                        If PdaDiVd Is Nothing Then
                            .PdaDiVd = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PdaDiVd = CType(QSSHPNET.VBStrToHPStr(PdaDiVd.PadRight(2), 2), Char())
                        End If
                        If PdaVdNo2 Is Nothing Then
                            .PdaVdNo2 = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .PdaVdNo2 = CType(QSSHPNET.VBStrToHPStr(PdaVdNo2.PadRight(4), 4), Char())
                        End If
                        If PdaDiNo Is Nothing Then
                            .PdaDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .PdaDiNo = CType(QSSHPNET.VBStrToHPStr(PdaDiNo.PadRight(2), 2), Char())
                        End If
                        ' The amount goes through VarToCOMP3 into a four-character slot.
                        ' FromString reads it back with COMP3ToVar using the same 5 and 2.
                        .PdaAccumAmount = CType(QSSHPNET.VarToCOMP3(PdaAccumAmount, 5, 2), Char())
                        If PdaRfu Is Nothing Then
                            .PdaRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        Else
                            .PdaRfu = CType(QSSHPNET.VBStrToHPStr(PdaRfu.PadRight(50), 50), Char())
                        End If
                        If PdaAuditId Is Nothing Then
                            .PdaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .PdaAuditId = CType(QSSHPNET.VBStrToHPStr(PdaAuditId.PadRight(4), 4), Char())
                        End If
                        ' The date and time use the COMP helpers here and the matching
                        ' COMPToVBDate and COMPToVar when reading.
                        .PdaAuditDate = CType(QSSHPNET.VBDateToCOMP(PdaAuditDate), Char())
                        .PdaAuditTime = CType(QSSHPNET.VarToCOMP(PdaAuditTime, 8, 0), Char())
                        ' Marshals the filled slots into the 102-character HP record.
                        myReturn = sHPInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                End With

            End If

            ' The record text of whichever layout was built. Any failure has already left the
            ' method by throwing, so an unset value is never returned.
            Return myReturn

        End Function

        ''' <summary>
        ''' Decodes record text into a new structure and leaves this instance's own fields
        ''' untouched; only the staging field for the chosen layout is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_DED_ACCUM

            Try

                ' A fresh value starts with every field at its default, so any field the chosen
                ' layout does not carry stays at that default.
                Dim myReturn As New D_PAY_DED_ACCUM
                Dim DFS As String = Trim(UCase(DataFormatString))

                ' The same trimmed, case-insensitive test as AsString, so a record must be read
                ' with the format name it was written with.
                If DFS = "QDBI" Then

                    ' FromString pads the text to the 98-character QDBI width before marshaling.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' The three-character slot is narrowed back to two characters, undoing the
                    ' InflateString call in AsString.
                    myReturn.PdaDiSsnVd = QSSHPNET.DeflateString(New String(sQDBIInt.PdaDiSsnVd), 2, "0", True)
                    myReturn.PdaSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdaSsn), 0)
                    myReturn.PdaVdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdaVdNo))
                    ' QDBI has one slot where HP has several overlapping fields, so PdaDiSsn,
                    ' PdaDiVd and PdaDiNo all get the same decoded value as PdaDiSsnVd. PdaSsn2
                    ' copies PdaSsn and PdaVdNo2 copies PdaVdNo. PdaSsn0 and PdaSsn20 keep their
                    ' defaults.
                    myReturn.PdaDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.PdaDiSsnVd), 2, "0", True)
                    myReturn.PdaSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdaSsn), 0)
                    myReturn.PdaDiVd = QSSHPNET.DeflateString(New String(sQDBIInt.PdaDiSsnVd), 2, "0", True)
                    myReturn.PdaVdNo2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdaVdNo))
                    myReturn.PdaDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PdaDiSsnVd), 2, "0", True)
                    ' Only the scale 2 is passed when decoding; the 5 used when encoding is not
                    ' needed here.
                    myReturn.PdaAccumAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdaAccumAmount), 2)
                    myReturn.PdaRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdaRfu))
                    myReturn.PdaAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdaAuditId))
                    ' Reverses the VBDateToHPUnsignedNum encoding used for QDBI in AsString.
                    myReturn.PdaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdaAuditDate))
                    myReturn.PdaAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdaAuditTime), 0)

                Else
                    'HP default format

                    sHPInt = sHPInt.FromString(str)

                    ' In the HP layout every field has its own slot, so each is decoded from its
                    ' own characters, in the same order AsString wrote them.
                    myReturn.PdaDiSsnVd = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaDiSsnVd))
                    myReturn.PdaSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdaSsn0), 0)
                    myReturn.PdaSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdaSsn), 0)
                    myReturn.PdaVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaVdNo))
                    myReturn.PdaDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaDiSsn))
                    myReturn.PdaSsn20 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdaSsn20), 0)
                    myReturn.PdaSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdaSsn2), 0)
                    myReturn.PdaDiVd = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaDiVd))
                    myReturn.PdaVdNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaVdNo2))
                    myReturn.PdaDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaDiNo))
                    ' Uses the same 5 and 2 that VarToCOMP3 used, so the amount comes back at the
                    ' scale it was written.
                    myReturn.PdaAccumAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.PdaAccumAmount), 5, 2)
                    myReturn.PdaRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaRfu))
                    myReturn.PdaAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdaAuditId))
                    ' Reverses the VBDateToCOMP and VarToCOMP encodings used for HP in AsString.
                    myReturn.PdaAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PdaAuditDate))
                    myReturn.PdaAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PdaAuditTime), 0)

                End If

                Return myReturn

            Catch e As Exception

                ' Any failure in either branch, including in the staging FromString calls, is
                ' shown and then rethrown as an ApplicationException without the original
                ' exception attached.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text always comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is a boxed copy of the decoded structure, so changing it through the
        ''' interface does not affect this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
