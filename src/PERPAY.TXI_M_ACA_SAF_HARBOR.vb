' Converts an ACA safe-harbor record between its .NET fields and a fixed-width character string,
' in either a "QDBI" layout or a default layout chosen by the format string. AsString pads or
' blanks each field to its fixed width, writes it into the sQDBIInt or sHPInt buffer, and returns
' that buffer's own string form. FromString goes the other way: it parses the string into the
' matching buffer, then copies each slot back out into a new record. StringToObject and
' ObjectToString expose the two methods through the IMasterfileRetriever interface. Both
' directions write to the instance's buffer fields, so those buffers hold whatever the last call
' put there.
Option Strict Off

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    #Region " ACA Safe Harbor Record TXI_M_ACA_SAF_HARBOR "

    Partial Public Structure TXI_M_ACA_SAF_HARBOR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        #Region " Public Fields "

        #End Region

        #Region " Private Methods "

        '----------------------------------------------
        ' Following private methods are not intended to be called directly
        ' by the application programmer.
        '-----------------------------------------------

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only this value selects the QDBI buffer. Any other format string, including an empty
            ' one, falls through to the default sHPInt branch.
            Const cQDBIString As String = "QDBI"
            ' The format string is normalised before the comparison, so " qdbi " and "Qdbi" both
            ' become "QDBI" and pick the QDBI branch.
            Dim myDataFormat As String = Trim(UCase(DataFormatString))

            If myDataFormat = cQDBIString Then

                ' Every field is written before the buffer is turned into a string. A failure in
                ' any conversion lands in the Catch below, and nothing is returned.
                Try
                    With sQDBIInt
                        ' A field that is Nothing is replaced by spaces of the slot's width, so
                        ' each slot always gets a value. PadRight only lengthens a string: "7"
                        ' becomes "7   ", while a longer value is passed on unchanged. Any cutting
                        ' to width is left to the length argument of VBStrToHPStr.
                        If AcaShTaxYear IsNot Nothing Then
                            .AcaShTaxYear = QSSHPNET.VBStrToHPStr(AcaShTaxYear.PadRight(4), 4)
                        Else
                            .AcaShTaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If AcaShSafeHarbor IsNot Nothing Then
                            .AcaShSafeHarbor = QSSHPNET.VBStrToHPStr(AcaShSafeHarbor.PadRight(2), 2)
                        Else
                            .AcaShSafeHarbor = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If AcaShName IsNot Nothing Then
                            ' The name slot is 60 characters wide. A 10-character name is padded
                            ' with 50 trailing spaces before conversion.
                            .AcaShName = QSSHPNET.VBStrToHPStr(AcaShName.PadRight(60), 60)
                        Else
                            .AcaShName = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        If AcaShAbbr IsNot Nothing Then
                            ' The abbreviation slot is 16 characters wide and follows the same
                            ' pad-or-blank rule.
                            .AcaShAbbr = QSSHPNET.VBStrToHPStr(AcaShAbbr.PadRight(16), 16)
                        Else
                            .AcaShAbbr = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If

                        ' Each of the ten flags is a single character. A Nothing flag becomes one
                        ' space, and a longer string is handed to VBStrToHPStr with width 1.
                        If AcaShFlag01 IsNot Nothing Then
                            .AcaShFlag01 = QSSHPNET.VBStrToHPStr(AcaShFlag01.PadRight(1), 1)
                        Else
                            .AcaShFlag01 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag02 IsNot Nothing Then
                            .AcaShFlag02 = QSSHPNET.VBStrToHPStr(AcaShFlag02.PadRight(1), 1)
                        Else
                            .AcaShFlag02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag03 IsNot Nothing Then
                            .AcaShFlag03 = QSSHPNET.VBStrToHPStr(AcaShFlag03.PadRight(1), 1)
                        Else
                            .AcaShFlag03 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag04 IsNot Nothing Then
                            .AcaShFlag04 = QSSHPNET.VBStrToHPStr(AcaShFlag04.PadRight(1), 1)
                        Else
                            .AcaShFlag04 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag05 IsNot Nothing Then
                            .AcaShFlag05 = QSSHPNET.VBStrToHPStr(AcaShFlag05.PadRight(1), 1)
                        Else
                            .AcaShFlag05 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag06 IsNot Nothing Then
                            .AcaShFlag06 = QSSHPNET.VBStrToHPStr(AcaShFlag06.PadRight(1), 1)
                        Else
                            .AcaShFlag06 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag07 IsNot Nothing Then
                            .AcaShFlag07 = QSSHPNET.VBStrToHPStr(AcaShFlag07.PadRight(1), 1)
                        Else
                            .AcaShFlag07 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag08 IsNot Nothing Then
                            .AcaShFlag08 = QSSHPNET.VBStrToHPStr(AcaShFlag08.PadRight(1), 1)
                        Else
                            .AcaShFlag08 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag09 IsNot Nothing Then
                            .AcaShFlag09 = QSSHPNET.VBStrToHPStr(AcaShFlag09.PadRight(1), 1)
                        Else
                            .AcaShFlag09 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag10 IsNot Nothing Then
                            .AcaShFlag10 = QSSHPNET.VBStrToHPStr(AcaShFlag10.PadRight(1), 1)
                        Else
                            .AcaShFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShAuditId IsNot Nothing Then
                            ' The audit id and audit time are both 8 characters wide. Each is
                            ' padded to 8, or blanked when it is Nothing.
                            .AcaShAuditId = QSSHPNET.VBStrToHPStr(AcaShAuditId.PadRight(8), 8)
                        Else
                            .AcaShAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' The date has no Nothing branch. It is passed straight to VBDateToHPStr,
                        ' which must produce the 8-character slot.
                        .AcaShAuditDate = QSSHPNET.VBDateToHPStr(AcaShAuditDate, 8)

                        If AcaShAuditTime IsNot Nothing Then
                            .AcaShAuditTime = QSSHPNET.VBStrToHPStr(AcaShAuditTime.PadRight(8), 8)
                        Else
                            .AcaShAuditTime = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                    End With

                    ' The result comes from the buffer's own AsString. This instance's sQDBIInt
                    ' keeps the values just written after the call returns.
                    Return sQDBIInt.AsString

                Catch e As Exception
                    ' On error a message box shows the message and stack trace, which blocks until
                    ' it is dismissed. The code then throws a new ApplicationException that
                    ' carries the same text. The original exception is not attached as the inner
                    ' exception, so only its text reaches the caller.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                    + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                    + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                ' The default branch repeats the QDBI branch slot for slot with the same widths,
                ' but writes into sHPInt. A width changed in one branch must also be changed in
                ' the other branch, in FromString and in HPStruct.
                Try
                    With sHPInt
                        If AcaShTaxYear IsNot Nothing Then
                            .AcaShTaxYear = QSSHPNET.VBStrToHPStr(AcaShTaxYear.PadRight(4), 4)
                        Else
                            .AcaShTaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If AcaShSafeHarbor IsNot Nothing Then
                            .AcaShSafeHarbor = QSSHPNET.VBStrToHPStr(AcaShSafeHarbor.PadRight(2), 2)
                        Else
                            .AcaShSafeHarbor = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If AcaShName IsNot Nothing Then
                            .AcaShName = QSSHPNET.VBStrToHPStr(AcaShName.PadRight(60), 60)
                        Else
                            .AcaShName = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        If AcaShAbbr IsNot Nothing Then
                            .AcaShAbbr = QSSHPNET.VBStrToHPStr(AcaShAbbr.PadRight(16), 16)
                        Else
                            .AcaShAbbr = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If

                        If AcaShFlag01 IsNot Nothing Then
                            .AcaShFlag01 = QSSHPNET.VBStrToHPStr(AcaShFlag01.PadRight(1), 1)
                        Else
                            .AcaShFlag01 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag02 IsNot Nothing Then
                            .AcaShFlag02 = QSSHPNET.VBStrToHPStr(AcaShFlag02.PadRight(1), 1)
                        Else
                            .AcaShFlag02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag03 IsNot Nothing Then
                            .AcaShFlag03 = QSSHPNET.VBStrToHPStr(AcaShFlag03.PadRight(1), 1)
                        Else
                            .AcaShFlag03 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag04 IsNot Nothing Then
                            .AcaShFlag04 = QSSHPNET.VBStrToHPStr(AcaShFlag04.PadRight(1), 1)
                        Else
                            .AcaShFlag04 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag05 IsNot Nothing Then
                            .AcaShFlag05 = QSSHPNET.VBStrToHPStr(AcaShFlag05.PadRight(1), 1)
                        Else
                            .AcaShFlag05 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag06 IsNot Nothing Then
                            .AcaShFlag06 = QSSHPNET.VBStrToHPStr(AcaShFlag06.PadRight(1), 1)
                        Else
                            .AcaShFlag06 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag07 IsNot Nothing Then
                            .AcaShFlag07 = QSSHPNET.VBStrToHPStr(AcaShFlag07.PadRight(1), 1)
                        Else
                            .AcaShFlag07 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag08 IsNot Nothing Then
                            .AcaShFlag08 = QSSHPNET.VBStrToHPStr(AcaShFlag08.PadRight(1), 1)
                        Else
                            .AcaShFlag08 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag09 IsNot Nothing Then
                            .AcaShFlag09 = QSSHPNET.VBStrToHPStr(AcaShFlag09.PadRight(1), 1)
                        Else
                            .AcaShFlag09 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShFlag10 IsNot Nothing Then
                            .AcaShFlag10 = QSSHPNET.VBStrToHPStr(AcaShFlag10.PadRight(1), 1)
                        Else
                            .AcaShFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AcaShAuditId IsNot Nothing Then
                            .AcaShAuditId = QSSHPNET.VBStrToHPStr(AcaShAuditId.PadRight(8), 8)
                        Else
                            .AcaShAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' As in the QDBI branch, the audit date is converted with width 8 and
                        ' without a Nothing check.
                        .AcaShAuditDate = QSSHPNET.VBDateToHPStr(AcaShAuditDate, 8)

                        If AcaShAuditTime IsNot Nothing Then
                            .AcaShAuditTime = QSSHPNET.VBStrToHPStr(AcaShAuditTime.PadRight(8), 8)
                        Else
                            .AcaShAuditTime = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                    End With

                    ' Returns the default-layout string built from sHPInt. This instance's buffer
                    ' keeps those values afterwards.
                    Return sHPInt.AsString()

                Catch e As Exception
                    ' Uses the same report-then-rethrow pattern as the QDBI branch, so a failure
                    ' in either layout reaches the caller as an ApplicationException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                    + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                    + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXI_M_ACA_SAF_HARBOR
            '------------------------------------------
            ' Function FromString takes the input DataFormatstring and the data in the instance str and
            ' populates the object sHPInt or sQDBIInt accordingly, and then fills in the individual
            ' fields of the class from the string.
            '
            ' Cast the string HPStr into the various fields in the Structure.
            '------------------------------------------

            Const cQDBIString As String = "QDBI"

            ' The parsed values go into this fresh record rather than into the instance the method
            ' is called on. The caller must use the return value to see them.
            Dim ret As New TXI_M_ACA_SAF_HARBOR

            ' Uses the same normalisation as AsString, so a string written with a given format
            ' string is read back through the same buffer type.
            Dim myDataFormat As String = Trim(UCase(DataFormatString))

            Try
                If myDataFormat = cQDBIString Then

                    ' Parses the whole input into the QDBI buffer and stores it back into this
                    ' instance's sQDBIInt. The slots read below are therefore exactly what this
                    ' call parsed.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' Each slot is a fixed Char array. New String turns it into a string of the
                    ' slot's width, here 4, and HPStrToVBStr then converts it to the .NET value.
                    ret.AcaShTaxYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShTaxYear))

                    ret.AcaShSafeHarbor = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShSafeHarbor))

                    ' The name comes back from its 60-character slot. Whether trailing padding
                    ' survives depends on HPStrToVBStr.
                    ret.AcaShName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShName))

                    ret.AcaShAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShAbbr))

                    ' The flags are read one character each, in the same order AsString wrote
                    ' them.
                    ret.AcaShFlag01 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag01))

                    ret.AcaShFlag02 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag02))

                    ret.AcaShFlag03 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag03))

                    ret.AcaShFlag04 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag04))

                    ret.AcaShFlag05 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag05))

                    ret.AcaShFlag06 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag06))

                    ret.AcaShFlag07 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag07))

                    ret.AcaShFlag08 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag08))

                    ret.AcaShFlag09 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag09))

                    ret.AcaShFlag10 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShFlag10))

                    ret.AcaShAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShAuditId))

                    ' Only the audit date goes through HPStrToVBDate. It turns the 8-character
                    ' slot back into the type that VBDateToHPStr accepted in AsString.
                    ret.AcaShAuditDate = QSSHPNET.HPStrToVBDate(New String(sQDBIInt.AcaShAuditDate))

                    ret.AcaShAuditTime = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcaShAuditTime))

                Else

                    ' The default branch parses into sHPInt, replacing this instance's buffer, and
                    ' then reads the same slots in the same order as the QDBI branch.
                    sHPInt = sHPInt.FromString(str)

                    ret.AcaShTaxYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShTaxYear))

                    ret.AcaShSafeHarbor = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShSafeHarbor))

                    ret.AcaShName = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShName))

                    ret.AcaShAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShAbbr))

                    ret.AcaShFlag01 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag01))

                    ret.AcaShFlag02 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag02))

                    ret.AcaShFlag03 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag03))

                    ret.AcaShFlag04 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag04))

                    ret.AcaShFlag05 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag05))

                    ret.AcaShFlag06 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag06))

                    ret.AcaShFlag07 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag07))

                    ret.AcaShFlag08 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag08))

                    ret.AcaShFlag09 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag09))

                    ret.AcaShFlag10 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShFlag10))

                    ret.AcaShAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShAuditId))

                    ' The default branch handles the date the same way, through HPStrToVBDate.
                    ret.AcaShAuditDate = QSSHPNET.HPStrToVBDate(New String(sHPInt.AcaShAuditDate))

                    ret.AcaShAuditTime = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcaShAuditTime))

                End If

                ' Returned only when every slot converted without error. Otherwise the Catch below
                ' reports and rethrows.
                Return ret

            Catch e As Exception
                ' A parse or conversion failure is shown in a message box and then rethrown as an
                ' ApplicationException that carries the message and stack trace as text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                + "<stacktrace>" + e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" + e.Message.ToString _
                + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point for reading. It returns the new record from FromString, boxed as
        ''' IMasterfileRetriever, so callers must cast it back to TXI_M_ACA_SAF_HARBOR to reach the
        ''' fields.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for writing. The obj argument is ignored and this instance is
        ''' serialised, so calling it on one record with another as obj yields the first record's
        ''' data.
        ''' </summary>
        Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        #End Region

        #Region " HighPerformance structure "

        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Partial Private Structure HPStruct

            ''' <summary>
            ''' Fields lie back to back in declaration order, each a fixed Char array of its
            ''' SizeConst length, for 116 characters in all. The tax year takes positions 0–3, the
            ''' safe harbor 4–5, the name 6–65 and the abbreviation 66–81. The flags take 82–91, the
            ''' audit id 92–99, the audit date 100–107 and the audit time 108–115. Reordering or
            ''' resizing a field shifts every later position.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcaShTaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcaShSafeHarbor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AcaShName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend AcaShAbbr() As Char
            ''' <summary>
            ''' Ten one-character flag slots follow the abbreviation, matching the width 1 used for
            ''' each flag in AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag06() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag07() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag08() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag09() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditId() As Char
            ''' <summary>
            ''' The audit date is stored as 8 characters, the same width passed to VBDateToHPStr,
            ''' and HPStrToVBDate reads it back from here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditTime() As Char

        End Structure

        #End Region

    End Structure

    #End Region

End Class
