' Converts a fixed-width benefit header record string into a D_EMP_BEN_HDR, choosing between two
' raw layouts by a format name. FromString first parses the string into one of two shared layout
' fields, sQDBIInt for "QDBI" and sHPInt for anything else. It then decodes each raw char field
' with the QSSHPNET helper that matches how that field is stored. The nested HPStruct moves a
' 160-byte record between a string and its sequential field layout through unmanaged memory.
' StringToObject and ObjectToString expose parsing and serializing through IMasterfileRetriever,
' and the parsing and marshalling methods report a failure with a message box followed by an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class BENMGT

    Partial Public Structure D_EMP_BEN_HDR
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Builds a fresh record from str rather than changing this one. The parsed raw layout is
        ''' also left in sQDBIInt or sHPInt, so those fields hold the last record parsed and are
        ''' shared by every call. Each raw field is wrapped with New String before its decoder runs,
        ''' so every decoder receives exactly that field's fixed width of characters.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_BEN_HDR
            Try
                Dim tmp As New D_EMP_BEN_HDR
                ' The format name is upper-cased and trimmed before matching, so "qdbi" or " QDBI
                ' " select the QDBI layout just as "QDBI" does.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed QDBI layout replaces the field's previous value before any of
                        ' the fields below are read from it. BehPlSsn0, BehSsn0, BehWsSsn0 and
                        ' BehRfu are not assigned in this branch, so they keep the defaults of the
                        ' new record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout BehDist and BehWsDi go through DeflateString with width
                        ' 2, fill "0" and True, while plain text fields go through HPStrToVBStr as
                        ' in the HP branch.
                        tmp.BehDist = QSSHPNET.DeflateString(New String(sQDBIInt.BehDist), 2, "0", True)
                        tmp.BehPlSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehPlSsn))
                        tmp.BehPkg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehPkg))
                        tmp.BehLvl = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehLvl))
                        tmp.BehDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.BehDist), 2, "0", True)
                        tmp.BehSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehPlSsn))
                        tmp.BehDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.BehDist), 2, "0", True)
                        tmp.BehDiPkg = QSSHPNET.DeflateString(New String(sQDBIInt.BehDist), 2, "0", True)
                        tmp.BehPackage = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehPackage))
                        ' Dates in this layout are unsigned-number fields, each converted by
                        ' HPUnsignedNumToVBDate straight from its raw characters, and the audit
                        ' time by HPUnsignedNumToVar with 0.
                        tmp.BehAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BehAuditDate))
                        tmp.BehAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BehAuditTime), 0)
                        tmp.BehAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehAuditId))
                        tmp.BehSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehSeq))
                        tmp.BehDftLevel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehDftLevel))
                        tmp.BehDateEligible = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BehDateEligible))
                        tmp.BehDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BehDateStart))
                        tmp.BehDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BehDateEnd))
                        tmp.BehStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehStatus))
                        tmp.BehFteCalc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehFteCalc))
                        tmp.BehFteLock = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehFteLock))
                        tmp.BehFte = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BehFte), 4)
                        tmp.BehBuNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehBuNo))
                        tmp.BehAllocOpt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehAllocOpt))
                        tmp.BehEmpePercent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BehEmpePercent), 2)
                        tmp.BehEmprPercent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BehEmprPercent), 2)
                        tmp.BehWsDi = QSSHPNET.DeflateString(New String(sQDBIInt.BehWsDi), 2, "0", True)
                        tmp.BehWsSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehWsSsn))
                        tmp.BehSection125 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehSection125))
                        tmp.BehPrimary = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehPrimary))
                        tmp.BehCobra = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehCobra))
                        tmp.BehUserFieldM = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehUserFieldM))
                        tmp.BehUserFieldD = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehUserFieldD))
                        tmp.BehDateEligibleEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BehDateEligibleEnd))
                        tmp.BehSalaryCalc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehSalaryCalc))
                        tmp.BehSalaryLock = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehSalaryLock))
                        ' BehBaseSalary takes the decoder result directly here, whereas the HP
                        ' branch passes it through CInt.
                        tmp.BehBaseSalary = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BehBaseSalary), 0)
                        tmp.BehRecalcNeeded = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehRecalcNeeded))
                        tmp.BehVbas = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BehVbas))
                    ' Any format other than QDBI, an empty or missing one included, is read with
                    ' the HP layout.
                    Case Else
                        ' sHPInt.FromString pads a short str to the layout width before
                        ' marshalling, so a truncated record still parses, with its missing
                        ' trailing fields read as spaces.
                        sHPInt = sHPInt.FromString(str)
                        tmp.BehDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehDist))
                        tmp.BehPlSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehPlSsn0))
                        tmp.BehPlSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehPlSsn))
                        tmp.BehPkg = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehPkg))
                        tmp.BehLvl = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehLvl))
                        tmp.BehDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehDiSsn))
                        tmp.BehSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSsn0))
                        tmp.BehSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSsn))
                        tmp.BehDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehDiNo))
                        tmp.BehDiPkg = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehDiPkg))
                        tmp.BehPackage = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehPackage))
                        ' Dates and the audit time are binary fields in this layout, decoded with
                        ' COMPToVBDate and COMPToVar instead of the unsigned-number decoders of
                        ' the QDBI branch.
                        tmp.BehAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BehAuditDate))
                        tmp.BehAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.BehAuditTime), 0)
                        tmp.BehAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehAuditId))
                        tmp.BehSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSeq))
                        tmp.BehDftLevel = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehDftLevel))
                        tmp.BehDateEligible = QSSHPNET.COMPToVBDate(New String(sHPInt.BehDateEligible))
                        tmp.BehDateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.BehDateStart))
                        tmp.BehDateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.BehDateEnd))
                        tmp.BehStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehStatus))
                        tmp.BehFteCalc = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehFteCalc))
                        tmp.BehFteLock = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehFteLock))
                        ' The last number given to COMP3ToVar equals the one QDBISignedNumToVar
                        ' gets for the same field in the QDBI branch, 4 for BehFte and 2 for each
                        ' percent, so both layouts decode these fields with matching values.
                        tmp.BehFte = QSSHPNET.COMP3ToVar(New String(sHPInt.BehFte), 3, 4)
                        tmp.BehBuNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehBuNo))
                        tmp.BehAllocOpt = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehAllocOpt))
                        tmp.BehEmpePercent = QSSHPNET.COMP3ToVar(New String(sHPInt.BehEmpePercent), 5, 2)
                        tmp.BehEmprPercent = QSSHPNET.COMP3ToVar(New String(sHPInt.BehEmprPercent), 5, 2)
                        tmp.BehWsDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehWsDi))
                        tmp.BehWsSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehWsSsn0))
                        tmp.BehWsSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehWsSsn))
                        tmp.BehSection125 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSection125))
                        tmp.BehPrimary = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehPrimary))
                        tmp.BehCobra = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehCobra))
                        tmp.BehUserFieldM = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehUserFieldM))
                        tmp.BehUserFieldD = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehUserFieldD))
                        tmp.BehDateEligibleEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.BehDateEligibleEnd))
                        tmp.BehSalaryCalc = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSalaryCalc))
                        tmp.BehSalaryLock = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehSalaryLock))
                        ' CInt rounds to the nearest integer, halves to even, and throws
                        ' OverflowException outside the Integer range. That exception is caught
                        ' below and rethrown as an ApplicationException.
                        tmp.BehBaseSalary = CInt(QSSHPNET.COMP3ToVar(New String(sHPInt.BehBaseSalary), 7, 0))
                        tmp.BehRecalcNeeded = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehRecalcNeeded))
                        tmp.BehVbas = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehVbas))
                        ' Only the HP layout carries BehRfu and the three Ssn0 fields, so only
                        ' this branch fills them.
                        tmp.BehRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BehRfu))

                End Select

                ' tmp is a structure, so the caller receives a copy and the instance used for the
                ' call is not changed.
                Return tmp

            Catch ex As System.Exception
                ' A modal message box is shown before the throw. The new exception carries the
                ' original message and stack trace only as text, with no InnerException set.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the record this method is called on through AsString(DataFormatString). obj
        ''' is not read, so passing a different record has no effect on the result.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str with FromString and returns the new D_EMP_BEN_HDR boxed as
        ''' IMasterfileRetriever. The instance used for the call is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Raw HP record layout whose fields are marshalled in declaration order, each a char array
        ''' of SizeConst one-byte characters with no gaps between them, 160 bytes in all. For
        ''' example, BehDist takes offsets 0 to 1, BehPlSsn0 offset 2 and BehPlSsn offsets 3 to 11.
        ''' Adding, removing, resizing or reordering a field shifts every later offset and changes
        ''' what each decoder in FromString receives.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BehPlSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend BehPlSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehPkg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehLvl() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BehSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend BehSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehDiPkg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehPackage() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehSeq() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehDftLevel() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehDateEligible() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehDateStart() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehDateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehFteCalc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehFteLock() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehFte() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehBuNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehAllocOpt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehEmpePercent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehEmprPercent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehWsDi() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BehWsSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend BehWsSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehSection125() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehPrimary() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehCobra() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehUserFieldM() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehUserFieldD() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehDateEligibleEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehSalaryCalc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehSalaryLock() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehBaseSalary() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BehRecalcNeeded() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend BehVbas() As Char
            ''' <summary>
            ''' BehRfu takes the last 34 bytes, offsets 126 to 159, which brings the layout out to
            ''' its 160-byte width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=34)> _
            Friend BehRfu() As Char



            ''' <summary>
            ''' Marshals this layout into unmanaged memory, copies those bytes into a managed array,
            ''' and turns each byte into one character. The result therefore has one character per
            ''' layout byte.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim i As Integer
                    Dim b As Byte()
                    Dim ptr As IntPtr

                    i = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim b(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block is exactly the layout size and is released in Finally
                    ' even when marshalling or copying throws.
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(i)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copy moves all i bytes of the layout into b, which ReDim sized to the
                        ' same width.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, b, 0, i)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(b)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' str holds the fields in order; a shorter str is first padded with spaces to a full
            ''' record, 160 ANSI characters.
            ''' PtrToStructure reads that many bytes from the start of the converted string. Any
            ''' characters beyond that are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim i As Integer
                    Dim ptr As IntPtr
                    Dim tmp As HPStruct

                    ' i is the layout width, and padding str to it lets a short record still fill
                    ' every field.
                    i = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts str to the system ANSI code page and appends a
                    ' terminating null byte, so characters outside that code page do not come back
                    ' unchanged. A null str is passed on without padding.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    ' PtrToStructure copies the first 160 bytes into a new HPStruct and returns it
                    ' as Object, which the assignment unboxes before the block is freed.
                    tmp = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return tmp
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr returns for it, so the output length equals the
            ''' byte count. Bytes 0 to 127 give the same ASCII character, so 65 gives "A". Higher
            ''' bytes are read through the current ANSI code page, mirroring the ANSI conversion
            ''' that FromString uses on input.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim buf As System.Text.StringBuilder
                    Dim itm As Byte
                    Dim i As Integer

                    ' i is used only for a null array, which yields i spaces, a full layout width
                    ' of 160, instead of an empty string.
                    i = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), i)
                    End If
                    buf = New System.Text.StringBuilder

                    For Each itm In byteArray
                        buf.Append(Chr(itm))
                    Next

                    Return buf.ToString

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character with no byte-order
            ''' mark, so "AB" gives 65, 0, 66, 0. This is not the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure


    End Structure

End Class
