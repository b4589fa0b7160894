' Converts one record of this structure (a code, a name, an abbreviation, ten one-character flags
' and audit id, date and time) to and from a fixed-width string image in one of two layouts:
' "QDBI", or the HP layout that HPStruct describes. AsString copies each public field into the
' shared layout structure sQDBIInt or sHPInt, padded to its width, then asks that structure for
' its string. FromString does the reverse: it parses the string into the same shared structure and
' copies the fields into a new instance. The two interface methods only delegate to these, so
' every conversion passes through sQDBIInt or sHPInt and overwrites whatever they held before.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXI_M_ACA_CLASS_CODE : Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes the field's character count in the marshaled HP image; the
            ''' widths passed to VBStrToHPStr in AsString must match these, e.g. 2 here and 2 for
            ''' AcaClDiNo on the HP path.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcaClDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcaClClassCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcaClName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaClAbbr() As Char
            ''' <summary>
            ''' The ten flag fields are one character each, so a flag value longer than one
            ''' character cannot fit the image.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag06() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag07() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag08() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag09() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaClFlag10() As Char
            ''' <summary>
            ''' The three audit fields are 8 characters each, but AcaClAuditDate travels as a date
            ''' value and is converted by VBDateToHPStr rather than padded as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaClAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaClAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaClAuditTime() As Char

        End Structure

        ' Preallocate instances of the HP and QDBI data structures, one for use 
        ' with the public methods of this object.

        '''<summary>
        ''' AsString uses an existing object and its current data to populate 
        ''' the data file image.  The object instance may be changed within this routine.
        ''' </summary>
        '''     <returns>
        ''' A string containing the image of the named array.
        '''     </returns>
        '''     <para>
        '''     6/28/2003 7:05:54 AM
        '''     </para>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Assigned in both Select branches; if either branch fails, the method throws before
            ' the Return, so str is only returned once it has been filled.
            Dim str As String
            Dim DataFormat As String

            'Convert the data format string to all uppercase and trim blanks on both ends
            DataFormat = Trim(UCase(DataFormatString))
            ' Any format other than "QDBI" after trimming and upper-casing, including an empty
            ' string, takes the HP layout branch; e.g. " qdbi " becomes "QDBI" and picks the first
            ' branch.
            Select Case DataFormat

                'Return a string containing the QDBI array description of this variable
                Case "QDBI"

                    ' All 17 fields of the layout structure are assigned below before it is
                    ' serialized, so values left from an earlier call on the shared sQDBIInt
                    ' cannot leak into this image.
                    Try

                        ' Now that we are sure we can parse the string, copy in the data
                        ' The code looks goofy but it is required to marshal the data blocks correctly.
                        With sQDBIInt
                            ' In the QDBI layout AcaClDiNo is padded to 3 and passed to
                            ' InflateString with width 3 and "0", unlike the HP branch, which uses
                            ' width 2; FromString reverses this with DeflateString at width 2.
                            If Not AcaClDiNo Is Nothing Then .AcaClDiNo = CType(QSSHPNET.InflateString(AcaClDiNo.PadRight(3), 3, "0", False), Char()) Else .AcaClDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            ' The pattern for every text field: a Nothing value becomes an
                            ' all-space field of the same width, and otherwise the value is
                            ' space-padded first; e.g. "AB" becomes "AB  " before VBStrToHPStr
                            ' with width 4. PadRight never shortens, so a longer value reaches the
                            ' converter at its full length.
                            If Not AcaClClassCode Is Nothing Then .AcaClClassCode = CType(QSSHPNET.VBStrToHPStr(AcaClClassCode.PadRight(4), 4), Char()) Else .AcaClClassCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            ' A 3-character name such as "ABC" is padded with 27 spaces to reach
                            ' the 30 characters given to the converter.
                            If Not AcaClName Is Nothing Then .AcaClName = CType(QSSHPNET.VBStrToHPStr(AcaClName.PadRight(30), 30), Char()) Else .AcaClName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            If Not AcaClAbbr Is Nothing Then .AcaClAbbr = CType(QSSHPNET.VBStrToHPStr(AcaClAbbr.PadRight(8), 8), Char()) Else .AcaClAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If Not AcaClFlag01 Is Nothing Then .AcaClFlag01 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag01.PadRight(1), 1), Char()) Else .AcaClFlag01 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag02 Is Nothing Then .AcaClFlag02 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag02.PadRight(1), 1), Char()) Else .AcaClFlag02 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag03 Is Nothing Then .AcaClFlag03 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag03.PadRight(1), 1), Char()) Else .AcaClFlag03 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag04 Is Nothing Then .AcaClFlag04 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag04.PadRight(1), 1), Char()) Else .AcaClFlag04 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag05 Is Nothing Then .AcaClFlag05 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag05.PadRight(1), 1), Char()) Else .AcaClFlag05 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag06 Is Nothing Then .AcaClFlag06 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag06.PadRight(1), 1), Char()) Else .AcaClFlag06 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag07 Is Nothing Then .AcaClFlag07 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag07.PadRight(1), 1), Char()) Else .AcaClFlag07 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag08 Is Nothing Then .AcaClFlag08 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag08.PadRight(1), 1), Char()) Else .AcaClFlag08 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag09 Is Nothing Then .AcaClFlag09 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag09.PadRight(1), 1), Char()) Else .AcaClFlag09 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag10 Is Nothing Then .AcaClFlag10 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag10.PadRight(1), 1), Char()) Else .AcaClFlag10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClAuditId Is Nothing Then .AcaClAuditId = CType(QSSHPNET.VBStrToHPStr(AcaClAuditId.PadRight(8), 8), Char()) Else .AcaClAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            ' The date has no Nothing check here; whatever VBDateToHPStr produces
                            ' for the current AcaClAuditDate fills the 8 characters.
                            .AcaClAuditDate = CType(QSSHPNET.VBDateToHPStr(AcaClAuditDate, 8), Char())
                            If Not AcaClAuditTime Is Nothing Then .AcaClAuditTime = CType(QSSHPNET.VBStrToHPStr(AcaClAuditTime.PadRight(8), 8), Char()) Else .AcaClAuditTime = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            ' The string comes from the structure's own AsString, built from the
                            ' fields just assigned.
                            str = sQDBIInt.AsString
                        End With

                    Catch ex As Exception
                        ' The user sees the message box before the exception is rethrown, so in a
                        ' non-interactive process this call blocks until the box is dismissed.
                        MsgBox("Error in public AsString.  " &
                                    "Class>PERPAY and " &
                                    "structure>TXI_M_ACA_CLASS_CODE.  " &
                                    "message>" & ex.Message.ToString &
                                    "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text; the original exception is not attached as an inner exception.
                        Throw New ApplicationException("Error in public AsString.  " &
                                    "Class>PERPAY and " &
                                    "structure>TXI_M_ACA_CLASS_CODE.  " &
                                    "message>" & ex.Message.ToString &
                                    "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                    'Return a string containing the HP native array description of this variable
                Case Else

                    ' The HP branch also sets all 17 fields of sHPInt before serializing, in the
                    ' same order as the HPStruct fields.
                    Try

                        ' Now that we are sure we can parse the string, copy in the data
                        ' The code looks goofy but it is required to marshal the data blocks correctly.
                        With sHPInt
                            ' Here AcaClDiNo is plain text padded to 2, matching the 2-character
                            ' AcaClDiNo in HPStruct.
                            If Not AcaClDiNo Is Nothing Then .AcaClDiNo = CType(QSSHPNET.VBStrToHPStr(AcaClDiNo.PadRight(2), 2), Char()) Else .AcaClDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            If Not AcaClClassCode Is Nothing Then .AcaClClassCode = CType(QSSHPNET.VBStrToHPStr(AcaClClassCode.PadRight(4), 4), Char()) Else .AcaClClassCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            If Not AcaClName Is Nothing Then .AcaClName = CType(QSSHPNET.VBStrToHPStr(AcaClName.PadRight(30), 30), Char()) Else .AcaClName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            If Not AcaClAbbr Is Nothing Then .AcaClAbbr = CType(QSSHPNET.VBStrToHPStr(AcaClAbbr.PadRight(8), 8), Char()) Else .AcaClAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            If Not AcaClFlag01 Is Nothing Then .AcaClFlag01 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag01.PadRight(1), 1), Char()) Else .AcaClFlag01 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag02 Is Nothing Then .AcaClFlag02 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag02.PadRight(1), 1), Char()) Else .AcaClFlag02 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag03 Is Nothing Then .AcaClFlag03 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag03.PadRight(1), 1), Char()) Else .AcaClFlag03 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag04 Is Nothing Then .AcaClFlag04 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag04.PadRight(1), 1), Char()) Else .AcaClFlag04 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag05 Is Nothing Then .AcaClFlag05 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag05.PadRight(1), 1), Char()) Else .AcaClFlag05 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag06 Is Nothing Then .AcaClFlag06 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag06.PadRight(1), 1), Char()) Else .AcaClFlag06 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag07 Is Nothing Then .AcaClFlag07 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag07.PadRight(1), 1), Char()) Else .AcaClFlag07 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag08 Is Nothing Then .AcaClFlag08 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag08.PadRight(1), 1), Char()) Else .AcaClFlag08 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag09 Is Nothing Then .AcaClFlag09 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag09.PadRight(1), 1), Char()) Else .AcaClFlag09 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClFlag10 Is Nothing Then .AcaClFlag10 = CType(QSSHPNET.VBStrToHPStr(AcaClFlag10.PadRight(1), 1), Char()) Else .AcaClFlag10 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            If Not AcaClAuditId Is Nothing Then .AcaClAuditId = CType(QSSHPNET.VBStrToHPStr(AcaClAuditId.PadRight(8), 8), Char()) Else .AcaClAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            ' As in the QDBI branch, the audit date goes through VBDateToHPStr
                            ' with width 8 and no Nothing check.
                            .AcaClAuditDate = CType(QSSHPNET.VBDateToHPStr(AcaClAuditDate, 8), Char())
                            If Not AcaClAuditTime Is Nothing Then .AcaClAuditTime = CType(QSSHPNET.VBStrToHPStr(AcaClAuditTime.PadRight(8), 8), Char()) Else .AcaClAuditTime = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            ' The result is the marshaled image of sHPInt, whose layout is set by
                            ' the MarshalAs widths in HPStruct.
                            str = sHPInt.AsString
                        End With

                    Catch ex As Exception
                        ' Same report-then-throw handling as the QDBI branch, with the same
                        ' blocking message box.
                        MsgBox("Error in public AsString.  " &
                                    "Class>PERPAY and " &
                                    "structure>TXI_M_ACA_CLASS_CODE.  " &
                                    "message>" & ex.Message.ToString &
                                    "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  " &
                                    "Class>PERPAY and " &
                                    "structure>TXI_M_ACA_CLASS_CODE.  " &
                                    "message>" & ex.Message.ToString &
                                    "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Only reached when the chosen branch succeeded, so str is the complete image for that
            ' layout.
            Return str

        End Function

        '''<summary>
        ''' FromString returns a new object whose properties are populated from the
        ''' string utilized in the file buffer.  
        ''' </summary>
        '''<para>
        ''' 6/27/2003 12:50:10 PM
        '''</para>
        Public Function FromString(str As String, DataFormatString As String) As TXI_M_ACA_CLASS_CODE

            ' The result is a fresh instance, so FromString leaves this instance's public fields
            ' untouched; only the shared sQDBIInt or sHPInt is changed.
            Dim rtnval As New TXI_M_ACA_CLASS_CODE
            Dim DataFormat As String

            ' The format is normalized inside the Try, so a failure there is reported like a parse
            ' failure.
            Try

                'Convert the data format string to all uppercase and trim blanks on both end
                DataFormat = Trim(UCase(DataFormatString))
                ' As in AsString, only "QDBI" selects the QDBI layout; every other format string
                ' is parsed as the HP layout.
                Select Case DataFormat

                    'Read the QDBI array description of this variable
                    Case "QDBI"

                        ' The parsed structure is stored back into the shared sQDBIInt, replacing
                        ' whatever AsString or an earlier FromString left there.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With rtnval
                            ' DeflateString with width 2 and "0" undoes the width-3 InflateString
                            ' used for AcaClDiNo in AsString, so a QDBI round trip yields a
                            ' 2-character value.
                            .AcaClDiNo = QSSHPNET.DeflateString(sQDBIInt.AcaClDiNo, 2, "0", True)
                            ' The remaining text fields use HPStrToVBStr, the inverse of the
                            ' VBStrToHPStr calls in AsString, so whether trailing pad spaces come
                            ' back depends on that converter.
                            .AcaClClassCode = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClClassCode)
                            .AcaClName = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClName)
                            .AcaClAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClAbbr)
                            .AcaClFlag01 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag01)
                            .AcaClFlag02 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag02)
                            .AcaClFlag03 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag03)
                            .AcaClFlag04 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag04)
                            .AcaClFlag05 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag05)
                            .AcaClFlag06 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag06)
                            .AcaClFlag07 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag07)
                            .AcaClFlag08 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag08)
                            .AcaClFlag09 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag09)
                            .AcaClFlag10 = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClFlag10)
                            .AcaClAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClAuditId)
                            ' The audit date is turned back into a date value with HPStrToVBDate,
                            ' pairing with VBDateToHPStr in AsString.
                            .AcaClAuditDate = QSSHPNET.HPStrToVBDate(sQDBIInt.AcaClAuditDate)
                            .AcaClAuditTime = QSSHPNET.HPStrToVBStr(sQDBIInt.AcaClAuditTime)
                        End With

                        'Read the HP native array description of this variable
                    Case Else

                        ' The shared sHPInt is replaced by the parsed structure, so a later
                        ' AsString call reassigns all of its fields before use.
                        sHPInt = sHPInt.FromString(str)

                        With rtnval
                            ' In the HP layout AcaClDiNo is plain text, so it needs no deflate
                            ' step, unlike the QDBI branch.
                            .AcaClDiNo = QSSHPNET.HPStrToVBStr(sHPInt.AcaClDiNo)
                            .AcaClClassCode = QSSHPNET.HPStrToVBStr(sHPInt.AcaClClassCode)
                            .AcaClName = QSSHPNET.HPStrToVBStr(sHPInt.AcaClName)
                            .AcaClAbbr = QSSHPNET.HPStrToVBStr(sHPInt.AcaClAbbr)
                            .AcaClFlag01 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag01)
                            .AcaClFlag02 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag02)
                            .AcaClFlag03 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag03)
                            .AcaClFlag04 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag04)
                            .AcaClFlag05 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag05)
                            .AcaClFlag06 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag06)
                            .AcaClFlag07 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag07)
                            .AcaClFlag08 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag08)
                            .AcaClFlag09 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag09)
                            .AcaClFlag10 = QSSHPNET.HPStrToVBStr(sHPInt.AcaClFlag10)
                            .AcaClAuditId = QSSHPNET.HPStrToVBStr(sHPInt.AcaClAuditId)
                            ' Date conversion mirrors the QDBI branch, so both layouts hand back
                            ' the audit date as a date value.
                            .AcaClAuditDate = QSSHPNET.HPStrToVBDate(sHPInt.AcaClAuditDate)
                            .AcaClAuditTime = QSSHPNET.HPStrToVBStr(sHPInt.AcaClAuditTime)
                        End With

                End Select

            Catch ex As Exception
                ' Failures in parsing or field conversion are shown to the user, then rethrown as
                ' an ApplicationException carrying only the message and stack trace text.
                MsgBox("Error in Public FromString.  " &
                            "Class>PERPAY and " &
                            "structure>TXI_M_ACA_CLASS_CODE.  " &
                            "message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " &
                            "Class>PERPAY and " &
                            "structure>TXI_M_ACA_CLASS_CODE.  " &
                            "message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            ' Reached only when parsing succeeded; the returned structure is a copy, so changing
            ' it does not affect the shared layout fields.
            Return rtnval

        End Function

        ''' <summary>
        ''' The obj argument is not used: the result is always this instance's own image in the
        ''' requested format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Passing an instance as obj does not serialize it; callers must call this on the
            ' instance whose data they want.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record through the interface, which boxes the new structure value;
        ''' this instance's public fields are not changed.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The format string is passed through unchanged, so the same "QDBI" or any-other-value
            ' rule applies here as in FromString.
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
