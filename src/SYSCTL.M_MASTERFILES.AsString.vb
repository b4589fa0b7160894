' Builds the fixed-width text for one masterfiles-view record of SYSCTL and returns it through the
' interface method AsString, picking one of two record layouts by the caller's format name. The
' format name is trimmed and uppercased. "QDBI" fills the staging member sQDBIInt, and any other
' name fills sHPInt; the chosen member's own AsString then produces the string that is returned.
' Each text member is padded on the right with spaces to its fixed width, or replaced by that many
' spaces when it is Nothing, and then passed through QSSHPNET.VBStrToHPStr with the same width.
' Numeric members go through VarToHPUnsignedNum for QDBI and VarToCOMP otherwise, and any failure
' shows a message box and is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETBase

''' <summary>
''' Partial class for the SYSCTL
''' This partial class includes the data definitions for this datasource
''' </summary>
''' <remarks></remarks>
Partial Public Class SYSCTL

    ''' <summary>
    ''' Partial structure that contains the Structure definition of a specific view of the data.  In this case, masterfiles view.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure M_MASTERFILES
        Implements IMasterfileRetriever


        ''' <summary>
        ''' AsString is a Public function that supports updating the external data file with the current data in the instance.
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns>String - returns the string used by the FilePut method in the ComponentObject.</returns>
        ''' <remarks></remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Temp holds the result of whichever branch runs. Each branch either assigns it from
            ' its staging member's AsString or throws, so Return never reaches an unassigned Temp.
            Dim Temp As String
            ' Normalizing the name means " qdbi", "Qdbi " and "QDBI" all select the QDBI layout.
            ' An empty string, a misspelling or any other name is not rejected; it quietly falls
            ' into Case Else and gets the second layout.
            Dim tempString As String = Trim(UCase(DataFormatString))

            ' There are exactly two outcomes. The match is an exact comparison of the normalized
            ' name against "QDBI", and everything else shares the default branch.
            Select Case tempString
                ' The QDBI layout writes the same text fields with the same widths as the default
                ' branch. It differs in two ways: numbers are converted with VarToHPUnsignedNum,
                ' and it has no CtlParmsRfu member.
                Case "QDBI"
                    ' The Try covers both the field filling and the final AsString call, so a
                    ' failure in either is reported the same way.
                    Try
                        ' With targets the staging member, so every assignment in this block
                        ' writes into sQDBIInt. The values it holds when the block ends are what
                        ' its AsString serializes below.
                        With sQDBIInt
                            ' Every text field follows the same rule: a value is padded on the
                            ' right to the field width, and Nothing becomes that many spaces. For
                            ' example, Mfkey "AB12" becomes "AB12" plus 20 spaces, 24 characters
                            ' in all, while Nothing and "" both give 24 spaces, so an empty key
                            ' and a missing key produce the same output. PadRight never shortens,
                            ' so a value longer than 24 characters reaches VBStrToHPStr at full
                            ' length.
                            If Mfkey IsNot Nothing Then
                                .Mfkey = QSSHPNET.VBStrToHPStr(Mfkey.PadRight(24), 24)
                            Else
                                ' Space(24) matches the width passed to VBStrToHPStr, so the
                                ' Nothing case has the same length as the padded case.
                                .Mfkey = QSSHPNET.VBStrToHPStr(Space(24), 24)
                            End If
                            If Desc IsNot Nothing Then
                                ' Desc is the widest text field at 60 characters. A value "ABC" is
                                ' sent as "ABC" followed by 57 spaces.
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If DateTime IsNot Nothing Then
                                ' The member named DateTime is treated here as text, like the
                                ' other text fields: it is null-tested and padded to 16. Any date
                                ' formatting must already be done before this call, because none
                                ' happens in this method.
                                .DateTime = QSSHPNET.VBStrToHPStr(DateTime.PadRight(16), 16)
                            Else
                                .DateTime = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' This starts the first of seven repeated groups (Desc, Dist, Site,
                            ' Year, Tag1, Tag2, Field). Each group is written as Name 16, Start,
                            ' Len, Format 8, On 1, Tag 1, Filler 6 and Seq, so one group's text
                            ' fields take 32 characters and the seven groups take 224.
                            If VbDescName IsNot Nothing Then
                                .VbDescName = QSSHPNET.VBStrToHPStr(VbDescName.PadRight(16), 16)
                            Else
                                .VbDescName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' Start and Len are numeric and are not null-checked. They go straight
                            ' to VarToHPUnsignedNum with the arguments 4 and 0, the same pair used
                            ' for every numeric field in this branch, so how a missing or
                            ' out-of-range value is handled is left to QSSHPNET.
                            .VbDescStart = QSSHPNET.VarToHPUnsignedNum(VbDescStart, 4, 0)
                            .VbDescLen = QSSHPNET.VarToHPUnsignedNum(VbDescLen, 4, 0)
                            If VbDescFormat IsNot Nothing Then
                                ' Format fields are 8 wide in every group. A four-character value
                                ' gets four trailing spaces.
                                .VbDescFormat = QSSHPNET.VBStrToHPStr(VbDescFormat.PadRight(8), 8)
                            Else
                                .VbDescFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbDescOn IsNot Nothing Then
                                ' One-character fields follow the same rule: "" or Nothing becomes
                                ' a single space, and a longer value is not shortened by PadRight.
                                .VbDescOn = QSSHPNET.VBStrToHPStr(VbDescOn.PadRight(1), 1)
                            Else
                                .VbDescOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDescTag IsNot Nothing Then
                                .VbDescTag = QSSHPNET.VBStrToHPStr(VbDescTag.PadRight(1), 1)
                            Else
                                .VbDescTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDescFiller IsNot Nothing Then
                                ' Filler fields are copied from the instance rather than blanked,
                                ' so any text the instance holds in them is written out padded to
                                ' 6.
                                .VbDescFiller = QSSHPNET.VBStrToHPStr(VbDescFiller.PadRight(6), 6)
                            Else
                                .VbDescFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Seq closes the Desc group and, like Start and Len, is converted
                            ' without a null check.
                            .VbDescSeq = QSSHPNET.VarToHPUnsignedNum(VbDescSeq, 4, 0)
                            ' The Dist group repeats the Desc group's eight fields with identical
                            ' widths and conversions.
                            If VbDistName IsNot Nothing Then
                                .VbDistName = QSSHPNET.VBStrToHPStr(VbDistName.PadRight(16), 16)
                            Else
                                .VbDistName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' Dist's numeric fields use the same 4 and 0 arguments as every other
                            ' numeric field in this layout.
                            .VbDistStart = QSSHPNET.VarToHPUnsignedNum(VbDistStart, 4, 0)
                            .VbDistLen = QSSHPNET.VarToHPUnsignedNum(VbDistLen, 4, 0)
                            If VbDistFormat IsNot Nothing Then
                                .VbDistFormat = QSSHPNET.VBStrToHPStr(VbDistFormat.PadRight(8), 8)
                            Else
                                .VbDistFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbDistOn IsNot Nothing Then
                                .VbDistOn = QSSHPNET.VBStrToHPStr(VbDistOn.PadRight(1), 1)
                            Else
                                .VbDistOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDistTag IsNot Nothing Then
                                .VbDistTag = QSSHPNET.VBStrToHPStr(VbDistTag.PadRight(1), 1)
                            Else
                                .VbDistTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDistFiller IsNot Nothing Then
                                .VbDistFiller = QSSHPNET.VBStrToHPStr(VbDistFiller.PadRight(6), 6)
                            Else
                                .VbDistFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbDistSeq = QSSHPNET.VarToHPUnsignedNum(VbDistSeq, 4, 0)
                            ' The Site group has the same shape again: a 16-wide name, two
                            ' numbers, then 8, 1, 1 and 6 wide text, and a sequence number.
                            If VbSiteName IsNot Nothing Then
                                .VbSiteName = QSSHPNET.VBStrToHPStr(VbSiteName.PadRight(16), 16)
                            Else
                                .VbSiteName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbSiteStart = QSSHPNET.VarToHPUnsignedNum(VbSiteStart, 4, 0)
                            .VbSiteLen = QSSHPNET.VarToHPUnsignedNum(VbSiteLen, 4, 0)
                            If VbSiteFormat IsNot Nothing Then
                                .VbSiteFormat = QSSHPNET.VBStrToHPStr(VbSiteFormat.PadRight(8), 8)
                            Else
                                .VbSiteFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbSiteOn IsNot Nothing Then
                                .VbSiteOn = QSSHPNET.VBStrToHPStr(VbSiteOn.PadRight(1), 1)
                            Else
                                .VbSiteOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbSiteTag IsNot Nothing Then
                                .VbSiteTag = QSSHPNET.VBStrToHPStr(VbSiteTag.PadRight(1), 1)
                            Else
                                .VbSiteTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbSiteFiller IsNot Nothing Then
                                .VbSiteFiller = QSSHPNET.VBStrToHPStr(VbSiteFiller.PadRight(6), 6)
                            Else
                                .VbSiteFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbSiteSeq = QSSHPNET.VarToHPUnsignedNum(VbSiteSeq, 4, 0)
                            ' The Year group, same shape and widths as the groups before it.
                            If VbYearName IsNot Nothing Then
                                .VbYearName = QSSHPNET.VBStrToHPStr(VbYearName.PadRight(16), 16)
                            Else
                                .VbYearName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbYearStart = QSSHPNET.VarToHPUnsignedNum(VbYearStart, 4, 0)
                            .VbYearLen = QSSHPNET.VarToHPUnsignedNum(VbYearLen, 4, 0)
                            If VbYearFormat IsNot Nothing Then
                                .VbYearFormat = QSSHPNET.VBStrToHPStr(VbYearFormat.PadRight(8), 8)
                            Else
                                .VbYearFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbYearOn IsNot Nothing Then
                                .VbYearOn = QSSHPNET.VBStrToHPStr(VbYearOn.PadRight(1), 1)
                            Else
                                .VbYearOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbYearTag IsNot Nothing Then
                                .VbYearTag = QSSHPNET.VBStrToHPStr(VbYearTag.PadRight(1), 1)
                            Else
                                .VbYearTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbYearFiller IsNot Nothing Then
                                .VbYearFiller = QSSHPNET.VBStrToHPStr(VbYearFiller.PadRight(6), 6)
                            Else
                                .VbYearFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbYearSeq = QSSHPNET.VarToHPUnsignedNum(VbYearSeq, 4, 0)
                            ' The first Tag group; its members end in 1, and the following group
                            ' repeats it with members ending in 2.
                            If VbTagName1 IsNot Nothing Then
                                .VbTagName1 = QSSHPNET.VBStrToHPStr(VbTagName1.PadRight(16), 16)
                            Else
                                .VbTagName1 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbTagStart1 = QSSHPNET.VarToHPUnsignedNum(VbTagStart1, 4, 0)
                            .VbTagLen1 = QSSHPNET.VarToHPUnsignedNum(VbTagLen1, 4, 0)
                            If VbTagFormat1 IsNot Nothing Then
                                .VbTagFormat1 = QSSHPNET.VBStrToHPStr(VbTagFormat1.PadRight(8), 8)
                            Else
                                .VbTagFormat1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbTagOn1 IsNot Nothing Then
                                .VbTagOn1 = QSSHPNET.VBStrToHPStr(VbTagOn1.PadRight(1), 1)
                            Else
                                .VbTagOn1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagTag1 IsNot Nothing Then
                                .VbTagTag1 = QSSHPNET.VBStrToHPStr(VbTagTag1.PadRight(1), 1)
                            Else
                                .VbTagTag1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagFiller1 IsNot Nothing Then
                                .VbTagFiller1 = QSSHPNET.VBStrToHPStr(VbTagFiller1.PadRight(6), 6)
                            Else
                                .VbTagFiller1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbTagSeq1 = QSSHPNET.VarToHPUnsignedNum(VbTagSeq1, 4, 0)
                            ' The second Tag group mirrors the first field for field.
                            If VbTagName2 IsNot Nothing Then
                                .VbTagName2 = QSSHPNET.VBStrToHPStr(VbTagName2.PadRight(16), 16)
                            Else
                                .VbTagName2 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbTagStart2 = QSSHPNET.VarToHPUnsignedNum(VbTagStart2, 4, 0)
                            .VbTagLen2 = QSSHPNET.VarToHPUnsignedNum(VbTagLen2, 4, 0)
                            If VbTagFormat2 IsNot Nothing Then
                                .VbTagFormat2 = QSSHPNET.VBStrToHPStr(VbTagFormat2.PadRight(8), 8)
                            Else
                                .VbTagFormat2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbTagOn2 IsNot Nothing Then
                                .VbTagOn2 = QSSHPNET.VBStrToHPStr(VbTagOn2.PadRight(1), 1)
                            Else
                                .VbTagOn2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagTag2 IsNot Nothing Then
                                .VbTagTag2 = QSSHPNET.VBStrToHPStr(VbTagTag2.PadRight(1), 1)
                            Else
                                .VbTagTag2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagFiller2 IsNot Nothing Then
                                .VbTagFiller2 = QSSHPNET.VBStrToHPStr(VbTagFiller2.PadRight(6), 6)
                            Else
                                .VbTagFiller2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbTagSeq2 = QSSHPNET.VarToHPUnsignedNum(VbTagSeq2, 4, 0)
                            ' The Field group is the last of the seven repeated groups.
                            If VbFieldName IsNot Nothing Then
                                .VbFieldName = QSSHPNET.VBStrToHPStr(VbFieldName.PadRight(16), 16)
                            Else
                                .VbFieldName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbFieldStart = QSSHPNET.VarToHPUnsignedNum(VbFieldStart, 4, 0)
                            .VbFieldLen = QSSHPNET.VarToHPUnsignedNum(VbFieldLen, 4, 0)
                            If VbFieldFormat IsNot Nothing Then
                                .VbFieldFormat = QSSHPNET.VBStrToHPStr(VbFieldFormat.PadRight(8), 8)
                            Else
                                .VbFieldFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbFieldOn IsNot Nothing Then
                                .VbFieldOn = QSSHPNET.VBStrToHPStr(VbFieldOn.PadRight(1), 1)
                            Else
                                .VbFieldOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbFieldTag IsNot Nothing Then
                                .VbFieldTag = QSSHPNET.VBStrToHPStr(VbFieldTag.PadRight(1), 1)
                            Else
                                .VbFieldTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbFieldFiller IsNot Nothing Then
                                .VbFieldFiller = QSSHPNET.VBStrToHPStr(VbFieldFiller.PadRight(6), 6)
                            Else
                                .VbFieldFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbFieldSeq = QSSHPNET.VarToHPUnsignedNum(VbFieldSeq, 4, 0)
                            ' MiscFlag20 is a single 20-character text field after the groups.
                            ' Adding Mfkey, Desc and DateTime (100 characters) and the groups' 224
                            ' gives 344 text characters in this layout, not counting the numeric
                            ' fields.
                            If MiscFlag20 IsNot Nothing Then
                                .MiscFlag20 = QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20)
                            Else
                                .MiscFlag20 = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            '  Note there is no ctlparmsrfu in QDBI.  It was dropped for TELTANOR2000.
                        End With

                        ' Turning the filled member into text is delegated to sQDBIInt's own
                        ' AsString, so the order and encoding of fields in the result are set by
                        ' that member's type, not by the order of the assignments above.
                        Temp = sQDBIInt.AsString
                    Catch exp As Exception
                        ' MsgBox blocks until the user dismisses it, so the caller only receives
                        ' the exception after the dialog closes.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text inside its own message. Callers therefore always catch
                        ' ApplicationException, whatever the underlying failure type was.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    End Try
                ' Any normalized format name other than QDBI, including an empty one, is written
                ' with the sHPInt layout.
                Case Else
                    ' This Try mirrors the QDBI branch: the filling and the final AsString are
                    ' covered together and handled the same way.
                    Try
                        ' This block mirrors the QDBI one field for field, with identical widths
                        ' and null handling. The only differences are VarToCOMP for numbers and
                        ' the extra CtlParmsRfu member at the end.
                        With sHPInt
                            If Mfkey IsNot Nothing Then
                                ' Same padding rule as the QDBI branch: Mfkey is padded to exactly
                                ' 24 characters when shorter, and becomes 24 spaces when Nothing.
                                .Mfkey = QSSHPNET.VBStrToHPStr(Mfkey.PadRight(24), 24)
                            Else
                                .Mfkey = QSSHPNET.VBStrToHPStr(Space(24), 24)
                            End If
                            If Desc IsNot Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If DateTime IsNot Nothing Then
                                .DateTime = QSSHPNET.VBStrToHPStr(DateTime.PadRight(16), 16)
                            Else
                                .DateTime = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If VbDescName IsNot Nothing Then
                                .VbDescName = QSSHPNET.VBStrToHPStr(VbDescName.PadRight(16), 16)
                            Else
                                .VbDescName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            ' Numeric fields here use VarToCOMP with the same 4 and 0 arguments
                            ' that the QDBI branch passes to VarToHPUnsignedNum. The same instance
                            ' values can therefore be encoded differently in the two layouts.
                            .VbDescStart = QSSHPNET.VarToCOMP(VbDescStart, 4, 0)
                            .VbDescLen = QSSHPNET.VarToCOMP(VbDescLen, 4, 0)
                            If VbDescFormat IsNot Nothing Then
                                .VbDescFormat = QSSHPNET.VBStrToHPStr(VbDescFormat.PadRight(8), 8)
                            Else
                                .VbDescFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbDescOn IsNot Nothing Then
                                .VbDescOn = QSSHPNET.VBStrToHPStr(VbDescOn.PadRight(1), 1)
                            Else
                                .VbDescOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDescTag IsNot Nothing Then
                                .VbDescTag = QSSHPNET.VBStrToHPStr(VbDescTag.PadRight(1), 1)
                            Else
                                .VbDescTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDescFiller IsNot Nothing Then
                                .VbDescFiller = QSSHPNET.VBStrToHPStr(VbDescFiller.PadRight(6), 6)
                            Else
                                .VbDescFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Desc's sequence number uses the same VarToCOMP conversion as its
                            ' Start and Len, again with no null check.
                            .VbDescSeq = QSSHPNET.VarToCOMP(VbDescSeq, 4, 0)
                            If VbDistName IsNot Nothing Then
                                .VbDistName = QSSHPNET.VBStrToHPStr(VbDistName.PadRight(16), 16)
                            Else
                                .VbDistName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbDistStart = QSSHPNET.VarToCOMP(VbDistStart, 4, 0)
                            .VbDistLen = QSSHPNET.VarToCOMP(VbDistLen, 4, 0)
                            If VbDistFormat IsNot Nothing Then
                                .VbDistFormat = QSSHPNET.VBStrToHPStr(VbDistFormat.PadRight(8), 8)
                            Else
                                .VbDistFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbDistOn IsNot Nothing Then
                                .VbDistOn = QSSHPNET.VBStrToHPStr(VbDistOn.PadRight(1), 1)
                            Else
                                .VbDistOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDistTag IsNot Nothing Then
                                .VbDistTag = QSSHPNET.VBStrToHPStr(VbDistTag.PadRight(1), 1)
                            Else
                                .VbDistTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbDistFiller IsNot Nothing Then
                                .VbDistFiller = QSSHPNET.VBStrToHPStr(VbDistFiller.PadRight(6), 6)
                            Else
                                .VbDistFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbDistSeq = QSSHPNET.VarToCOMP(VbDistSeq, 4, 0)
                            ' Widths are written out separately in each branch, so changing a
                            ' width here leaves the matching QDBI field unchanged.
                            If VbSiteName IsNot Nothing Then
                                .VbSiteName = QSSHPNET.VBStrToHPStr(VbSiteName.PadRight(16), 16)
                            Else
                                .VbSiteName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbSiteStart = QSSHPNET.VarToCOMP(VbSiteStart, 4, 0)
                            .VbSiteLen = QSSHPNET.VarToCOMP(VbSiteLen, 4, 0)
                            If VbSiteFormat IsNot Nothing Then
                                .VbSiteFormat = QSSHPNET.VBStrToHPStr(VbSiteFormat.PadRight(8), 8)
                            Else
                                .VbSiteFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbSiteOn IsNot Nothing Then
                                .VbSiteOn = QSSHPNET.VBStrToHPStr(VbSiteOn.PadRight(1), 1)
                            Else
                                .VbSiteOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbSiteTag IsNot Nothing Then
                                .VbSiteTag = QSSHPNET.VBStrToHPStr(VbSiteTag.PadRight(1), 1)
                            Else
                                .VbSiteTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbSiteFiller IsNot Nothing Then
                                .VbSiteFiller = QSSHPNET.VBStrToHPStr(VbSiteFiller.PadRight(6), 6)
                            Else
                                .VbSiteFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbSiteSeq = QSSHPNET.VarToCOMP(VbSiteSeq, 4, 0)
                            ' The Year group in this layout, with the same widths as its QDBI
                            ' counterpart.
                            If VbYearName IsNot Nothing Then
                                .VbYearName = QSSHPNET.VBStrToHPStr(VbYearName.PadRight(16), 16)
                            Else
                                .VbYearName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbYearStart = QSSHPNET.VarToCOMP(VbYearStart, 4, 0)
                            .VbYearLen = QSSHPNET.VarToCOMP(VbYearLen, 4, 0)
                            If VbYearFormat IsNot Nothing Then
                                .VbYearFormat = QSSHPNET.VBStrToHPStr(VbYearFormat.PadRight(8), 8)
                            Else
                                .VbYearFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbYearOn IsNot Nothing Then
                                .VbYearOn = QSSHPNET.VBStrToHPStr(VbYearOn.PadRight(1), 1)
                            Else
                                .VbYearOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbYearTag IsNot Nothing Then
                                .VbYearTag = QSSHPNET.VBStrToHPStr(VbYearTag.PadRight(1), 1)
                            Else
                                .VbYearTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbYearFiller IsNot Nothing Then
                                .VbYearFiller = QSSHPNET.VBStrToHPStr(VbYearFiller.PadRight(6), 6)
                            Else
                                .VbYearFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbYearSeq = QSSHPNET.VarToCOMP(VbYearSeq, 4, 0)
                            ' Tag group 1 in this layout, converted with VarToCOMP like every
                            ' other numeric field in this branch.
                            If VbTagName1 IsNot Nothing Then
                                .VbTagName1 = QSSHPNET.VBStrToHPStr(VbTagName1.PadRight(16), 16)
                            Else
                                .VbTagName1 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbTagStart1 = QSSHPNET.VarToCOMP(VbTagStart1, 4, 0)
                            .VbTagLen1 = QSSHPNET.VarToCOMP(VbTagLen1, 4, 0)
                            If VbTagFormat1 IsNot Nothing Then
                                .VbTagFormat1 = QSSHPNET.VBStrToHPStr(VbTagFormat1.PadRight(8), 8)
                            Else
                                .VbTagFormat1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbTagOn1 IsNot Nothing Then
                                .VbTagOn1 = QSSHPNET.VBStrToHPStr(VbTagOn1.PadRight(1), 1)
                            Else
                                .VbTagOn1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagTag1 IsNot Nothing Then
                                .VbTagTag1 = QSSHPNET.VBStrToHPStr(VbTagTag1.PadRight(1), 1)
                            Else
                                .VbTagTag1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagFiller1 IsNot Nothing Then
                                .VbTagFiller1 = QSSHPNET.VBStrToHPStr(VbTagFiller1.PadRight(6), 6)
                            Else
                                .VbTagFiller1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbTagSeq1 = QSSHPNET.VarToCOMP(VbTagSeq1, 4, 0)
                            If VbTagName2 IsNot Nothing Then
                                .VbTagName2 = QSSHPNET.VBStrToHPStr(VbTagName2.PadRight(16), 16)
                            Else
                                .VbTagName2 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbTagStart2 = QSSHPNET.VarToCOMP(VbTagStart2, 4, 0)
                            .VbTagLen2 = QSSHPNET.VarToCOMP(VbTagLen2, 4, 0)
                            If VbTagFormat2 IsNot Nothing Then
                                .VbTagFormat2 = QSSHPNET.VBStrToHPStr(VbTagFormat2.PadRight(8), 8)
                            Else
                                .VbTagFormat2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbTagOn2 IsNot Nothing Then
                                .VbTagOn2 = QSSHPNET.VBStrToHPStr(VbTagOn2.PadRight(1), 1)
                            Else
                                .VbTagOn2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagTag2 IsNot Nothing Then
                                .VbTagTag2 = QSSHPNET.VBStrToHPStr(VbTagTag2.PadRight(1), 1)
                            Else
                                .VbTagTag2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbTagFiller2 IsNot Nothing Then
                                .VbTagFiller2 = QSSHPNET.VBStrToHPStr(VbTagFiller2.PadRight(6), 6)
                            Else
                                .VbTagFiller2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbTagSeq2 = QSSHPNET.VarToCOMP(VbTagSeq2, 4, 0)
                            ' The Field group, the last repeated group before the trailing text
                            ' fields.
                            If VbFieldName IsNot Nothing Then
                                .VbFieldName = QSSHPNET.VBStrToHPStr(VbFieldName.PadRight(16), 16)
                            Else
                                .VbFieldName = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            .VbFieldStart = QSSHPNET.VarToCOMP(VbFieldStart, 4, 0)
                            .VbFieldLen = QSSHPNET.VarToCOMP(VbFieldLen, 4, 0)
                            If VbFieldFormat IsNot Nothing Then
                                .VbFieldFormat = QSSHPNET.VBStrToHPStr(VbFieldFormat.PadRight(8), 8)
                            Else
                                .VbFieldFormat = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If VbFieldOn IsNot Nothing Then
                                .VbFieldOn = QSSHPNET.VBStrToHPStr(VbFieldOn.PadRight(1), 1)
                            Else
                                .VbFieldOn = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbFieldTag IsNot Nothing Then
                                .VbFieldTag = QSSHPNET.VBStrToHPStr(VbFieldTag.PadRight(1), 1)
                            Else
                                .VbFieldTag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If VbFieldFiller IsNot Nothing Then
                                .VbFieldFiller = QSSHPNET.VBStrToHPStr(VbFieldFiller.PadRight(6), 6)
                            Else
                                .VbFieldFiller = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            .VbFieldSeq = QSSHPNET.VarToCOMP(VbFieldSeq, 4, 0)
                            ' MiscFlag20 is 20 characters, exactly as in the QDBI branch.
                            If MiscFlag20 IsNot Nothing Then
                                .MiscFlag20 = QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20)
                            Else
                                .MiscFlag20 = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            ' CtlParmsRfu exists only in this layout and is 80 characters wide. It
                            ' brings this layout's text total to 424 characters, against 344 for
                            ' QDBI.
                            If CtlParmsRfu IsNot Nothing Then
                                .CtlParmsRfu = QSSHPNET.VBStrToHPStr(CtlParmsRfu.PadRight(80), 80)
                            Else
                                .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            End If
                        End With

                        ' As in the QDBI branch, the final text comes from the staging member's
                        ' own AsString, here sHPInt.
                        Temp = sHPInt.AsString
                    Catch exp As Exception
                        ' The error handling is the same as in the QDBI branch: the dialog shows
                        ' the message and stack trace before the rethrow.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                        ' The message text is identical in both branches, so it does not say which
                        ' layout was being built when the failure occurred.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    End Try
            End Select

            ' Reaching this line means one layout was filled and serialized without error, because
            ' both Catch blocks rethrow instead of returning.
            Return Temp

        End Function


    End Structure

End Class
