' Turns one database record string into an M_MASTERFILES value, and carries that value through the
' IMasterfileRetriever interface. FromString picks a parser by format name. For "QDBI" it fills
' the sQDBIInt member from the string; any other name fills the sHPInt member. It then copies each
' parsed field into a fresh M_MASTERFILES, converting text and numeric fields with separate
' helpers. StringToObject simply forwards to FromString, and ObjectToString forwards to AsString,
' so both directions of the interface reuse the generated routines of this structure.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

'NOTE: the following comment block is used as the basis for code generation for this class.
'Namespace(s): LorroZo.Databases
'Import(s): LorroZo.TELTANORNetBase.QSSHPNET
'Class Name: SYSCTL
'Procedure Name: HPChDirNoLock
'Generate Structs: M_MASTERFILES
'Generate AsString: True
'BlockBufferFactory: MasterfilesBlockBufferFactory
'Generate ToString: True
'Generate FromString: True
'Generate Update: True
'Generate Update All: True
'Custom Class Imports: LorroZo.TELTANORNetBase,LorroZo.TELTANORNetBase.QSSHPNET
'Generate DeclareOnly:false
'Generate Test:FALSE
Partial Public Class SYSCTL

#Region " structure - M_MASTERFILES"
    ''' <summary>
    ''' M_MASTERFILES
    ''' </summary>
    ''' <remarks>Accessible structure does not exist</remarks>
    Partial Public Structure M_MASTERFILES
        Implements IMasterfileRetriever


#Region " Public Declarations - M_MASTERFILES"
        'IXRIVAN DATABASE KEY
        'INFO
        'MISC

#End Region 'Public Declarations -M_MASTERFILES

#Region "super block - SYSCTL"


#End Region 'super block

#Region " FromString - M_MASTERFILES"

        ''' <summary>
        '''     Public FromString - M_MASTERFILES
        ''' </summary>
        ''' <param name="str">String containing Database Record</param>
        ''' <returns>M_MASTERFILES object based on the passed string.</returns>
        ''' <remarks>Passed value will be upcased prior to evaluation.</remarks>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_MASTERFILES
            ' Any exception from parsing or from a field conversion is caught below. It is
            ' reported and rethrown as an ApplicationException, so callers see that one type
            ' rather than the original exception.
            Try
                ' The result starts from the one-argument constructor, so any field not assigned
                ' in the chosen branch keeps whatever that constructor gives it.
                Dim returnObj As New M_MASTERFILES(Nothing)
                ' Only the format name is trimmed and upper-cased; str is passed on unchanged. For
                ' example, " qdbi " becomes "QDBI" and takes the first branch. "HP", an empty
                ' string or Nothing matches no case and falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parse result is stored back into the sQDBIInt member rather than a
                        ' local, so that member holds the last QDBI record parsed after this call
                        ' returns.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The copy order follows the record layout. It has the key, description
                        ' and date-time, then seven groups: Desc, Dist, Site, Year, Tag 1, Tag 2
                        ' and Field. Each group holds Name, Start, Len, Format, On, Tag, Filler
                        ' and Seq, and MiscFlag20 comes last, for 60 fields in this branch.
                        returnObj.Mfkey = HPStrToVBStr(sQDBIInt.Mfkey)                                      'ixrivan file keys
                        returnObj.Desc = HPStrToVBStr(sQDBIInt.Desc)                                        'basic info
                        returnObj.DateTime = HPStrToVBStr(sQDBIInt.DateTime)                                'basic info
                        returnObj.VbDescName = HPStrToVBStr(sQDBIInt.VbDescName)
                        ' In the QDBI layout the numeric members (Start, Len, Seq) are converted
                        ' with HPUnsignedNumToVar, each with the same second argument 0. Text
                        ' members go through HPStrToVBStr.
                        returnObj.VbDescStart = HPUnsignedNumToVar(sQDBIInt.VbDescStart, 0)
                        returnObj.VbDescLen = HPUnsignedNumToVar(sQDBIInt.VbDescLen, 0)
                        returnObj.VbDescFormat = HPStrToVBStr(sQDBIInt.VbDescFormat)
                        returnObj.VbDescOn = HPStrToVBStr(sQDBIInt.VbDescOn)
                        returnObj.VbDescTag = HPStrToVBStr(sQDBIInt.VbDescTag)
                        returnObj.VbDescFiller = HPStrToVBStr(sQDBIInt.VbDescFiller)
                        returnObj.VbDescSeq = HPUnsignedNumToVar(sQDBIInt.VbDescSeq, 0)
                        returnObj.VbDistName = HPStrToVBStr(sQDBIInt.VbDistName)
                        returnObj.VbDistStart = HPUnsignedNumToVar(sQDBIInt.VbDistStart, 0)
                        returnObj.VbDistLen = HPUnsignedNumToVar(sQDBIInt.VbDistLen, 0)
                        returnObj.VbDistFormat = HPStrToVBStr(sQDBIInt.VbDistFormat)
                        returnObj.VbDistOn = HPStrToVBStr(sQDBIInt.VbDistOn)
                        returnObj.VbDistTag = HPStrToVBStr(sQDBIInt.VbDistTag)
                        returnObj.VbDistFiller = HPStrToVBStr(sQDBIInt.VbDistFiller)
                        returnObj.VbDistSeq = HPUnsignedNumToVar(sQDBIInt.VbDistSeq, 0)
                        returnObj.VbSiteName = HPStrToVBStr(sQDBIInt.VbSiteName)
                        returnObj.VbSiteStart = HPUnsignedNumToVar(sQDBIInt.VbSiteStart, 0)
                        returnObj.VbSiteLen = HPUnsignedNumToVar(sQDBIInt.VbSiteLen, 0)
                        returnObj.VbSiteFormat = HPStrToVBStr(sQDBIInt.VbSiteFormat)
                        returnObj.VbSiteOn = HPStrToVBStr(sQDBIInt.VbSiteOn)
                        returnObj.VbSiteTag = HPStrToVBStr(sQDBIInt.VbSiteTag)
                        returnObj.VbSiteFiller = HPStrToVBStr(sQDBIInt.VbSiteFiller)
                        returnObj.VbSiteSeq = HPUnsignedNumToVar(sQDBIInt.VbSiteSeq, 0)
                        returnObj.VbYearName = HPStrToVBStr(sQDBIInt.VbYearName)
                        returnObj.VbYearStart = HPUnsignedNumToVar(sQDBIInt.VbYearStart, 0)
                        returnObj.VbYearLen = HPUnsignedNumToVar(sQDBIInt.VbYearLen, 0)
                        returnObj.VbYearFormat = HPStrToVBStr(sQDBIInt.VbYearFormat)
                        returnObj.VbYearOn = HPStrToVBStr(sQDBIInt.VbYearOn)
                        returnObj.VbYearTag = HPStrToVBStr(sQDBIInt.VbYearTag)
                        returnObj.VbYearFiller = HPStrToVBStr(sQDBIInt.VbYearFiller)
                        returnObj.VbYearSeq = HPUnsignedNumToVar(sQDBIInt.VbYearSeq, 0)
                        returnObj.VbTagName1 = HPStrToVBStr(sQDBIInt.VbTagName1)
                        returnObj.VbTagStart1 = HPUnsignedNumToVar(sQDBIInt.VbTagStart1, 0)
                        returnObj.VbTagLen1 = HPUnsignedNumToVar(sQDBIInt.VbTagLen1, 0)
                        returnObj.VbTagFormat1 = HPStrToVBStr(sQDBIInt.VbTagFormat1)
                        returnObj.VbTagOn1 = HPStrToVBStr(sQDBIInt.VbTagOn1)
                        returnObj.VbTagTag1 = HPStrToVBStr(sQDBIInt.VbTagTag1)
                        returnObj.VbTagFiller1 = HPStrToVBStr(sQDBIInt.VbTagFiller1)
                        returnObj.VbTagSeq1 = HPUnsignedNumToVar(sQDBIInt.VbTagSeq1, 0)
                        returnObj.VbTagName2 = HPStrToVBStr(sQDBIInt.VbTagName2)
                        returnObj.VbTagStart2 = HPUnsignedNumToVar(sQDBIInt.VbTagStart2, 0)
                        returnObj.VbTagLen2 = HPUnsignedNumToVar(sQDBIInt.VbTagLen2, 0)
                        returnObj.VbTagFormat2 = HPStrToVBStr(sQDBIInt.VbTagFormat2)
                        returnObj.VbTagOn2 = HPStrToVBStr(sQDBIInt.VbTagOn2)
                        returnObj.VbTagTag2 = HPStrToVBStr(sQDBIInt.VbTagTag2)
                        returnObj.VbTagFiller2 = HPStrToVBStr(sQDBIInt.VbTagFiller2)
                        returnObj.VbTagSeq2 = HPUnsignedNumToVar(sQDBIInt.VbTagSeq2, 0)
                        returnObj.VbFieldName = HPStrToVBStr(sQDBIInt.VbFieldName)
                        returnObj.VbFieldStart = HPUnsignedNumToVar(sQDBIInt.VbFieldStart, 0)
                        returnObj.VbFieldLen = HPUnsignedNumToVar(sQDBIInt.VbFieldLen, 0)
                        returnObj.VbFieldFormat = HPStrToVBStr(sQDBIInt.VbFieldFormat)
                        returnObj.VbFieldOn = HPStrToVBStr(sQDBIInt.VbFieldOn)
                        returnObj.VbFieldTag = HPStrToVBStr(sQDBIInt.VbFieldTag)
                        returnObj.VbFieldFiller = HPStrToVBStr(sQDBIInt.VbFieldFiller)
                        returnObj.VbFieldSeq = HPUnsignedNumToVar(sQDBIInt.VbFieldSeq, 0)
                        ' This branch ends with MiscFlag20 and does not assign CtlParmsRfu, so a
                        ' QDBI-parsed result keeps the constructor's CtlParmsRfu value.
                        returnObj.MiscFlag20 = HPStrToVBStr(sQDBIInt.MiscFlag20)
                    ' Every format name other than "QDBI" is parsed with the sHPInt layout, so an
                    ' unrecognised name is not rejected here.
                    Case Else
                        ' As in the QDBI branch, the parsed record replaces the sHPInt member
                        ' itself and stays there after the call.
                        sHPInt = sHPInt.FromString(str)
                        returnObj.Mfkey = HPStrToVBStr(sHPInt.Mfkey)                                        'ixrivan file keys
                        returnObj.Desc = HPStrToVBStr(sHPInt.Desc)                                          'basic info
                        returnObj.DateTime = HPStrToVBStr(sHPInt.DateTime)                                  'basic info
                        returnObj.VbDescName = HPStrToVBStr(sHPInt.VbDescName)
                        ' The field sequence matches the QDBI branch one for one. The only
                        ' conversion difference is that numeric members go through COMPToVar
                        ' instead of HPUnsignedNumToVar, still with 0 as the second argument.
                        returnObj.VbDescStart = COMPToVar(sHPInt.VbDescStart, 0)
                        returnObj.VbDescLen = COMPToVar(sHPInt.VbDescLen, 0)
                        returnObj.VbDescFormat = HPStrToVBStr(sHPInt.VbDescFormat)
                        returnObj.VbDescOn = HPStrToVBStr(sHPInt.VbDescOn)
                        returnObj.VbDescTag = HPStrToVBStr(sHPInt.VbDescTag)
                        returnObj.VbDescFiller = HPStrToVBStr(sHPInt.VbDescFiller)
                        returnObj.VbDescSeq = COMPToVar(sHPInt.VbDescSeq, 0)
                        returnObj.VbDistName = HPStrToVBStr(sHPInt.VbDistName)
                        returnObj.VbDistStart = COMPToVar(sHPInt.VbDistStart, 0)
                        returnObj.VbDistLen = COMPToVar(sHPInt.VbDistLen, 0)
                        returnObj.VbDistFormat = HPStrToVBStr(sHPInt.VbDistFormat)
                        returnObj.VbDistOn = HPStrToVBStr(sHPInt.VbDistOn)
                        returnObj.VbDistTag = HPStrToVBStr(sHPInt.VbDistTag)
                        returnObj.VbDistFiller = HPStrToVBStr(sHPInt.VbDistFiller)
                        returnObj.VbDistSeq = COMPToVar(sHPInt.VbDistSeq, 0)
                        returnObj.VbSiteName = HPStrToVBStr(sHPInt.VbSiteName)
                        returnObj.VbSiteStart = COMPToVar(sHPInt.VbSiteStart, 0)
                        returnObj.VbSiteLen = COMPToVar(sHPInt.VbSiteLen, 0)
                        returnObj.VbSiteFormat = HPStrToVBStr(sHPInt.VbSiteFormat)
                        returnObj.VbSiteOn = HPStrToVBStr(sHPInt.VbSiteOn)
                        returnObj.VbSiteTag = HPStrToVBStr(sHPInt.VbSiteTag)
                        returnObj.VbSiteFiller = HPStrToVBStr(sHPInt.VbSiteFiller)
                        returnObj.VbSiteSeq = COMPToVar(sHPInt.VbSiteSeq, 0)
                        returnObj.VbYearName = HPStrToVBStr(sHPInt.VbYearName)
                        returnObj.VbYearStart = COMPToVar(sHPInt.VbYearStart, 0)
                        returnObj.VbYearLen = COMPToVar(sHPInt.VbYearLen, 0)
                        returnObj.VbYearFormat = HPStrToVBStr(sHPInt.VbYearFormat)
                        returnObj.VbYearOn = HPStrToVBStr(sHPInt.VbYearOn)
                        returnObj.VbYearTag = HPStrToVBStr(sHPInt.VbYearTag)
                        returnObj.VbYearFiller = HPStrToVBStr(sHPInt.VbYearFiller)
                        returnObj.VbYearSeq = COMPToVar(sHPInt.VbYearSeq, 0)
                        returnObj.VbTagName1 = HPStrToVBStr(sHPInt.VbTagName1)
                        returnObj.VbTagStart1 = COMPToVar(sHPInt.VbTagStart1, 0)
                        returnObj.VbTagLen1 = COMPToVar(sHPInt.VbTagLen1, 0)
                        returnObj.VbTagFormat1 = HPStrToVBStr(sHPInt.VbTagFormat1)
                        returnObj.VbTagOn1 = HPStrToVBStr(sHPInt.VbTagOn1)
                        returnObj.VbTagTag1 = HPStrToVBStr(sHPInt.VbTagTag1)
                        returnObj.VbTagFiller1 = HPStrToVBStr(sHPInt.VbTagFiller1)
                        returnObj.VbTagSeq1 = COMPToVar(sHPInt.VbTagSeq1, 0)
                        returnObj.VbTagName2 = HPStrToVBStr(sHPInt.VbTagName2)
                        returnObj.VbTagStart2 = COMPToVar(sHPInt.VbTagStart2, 0)
                        returnObj.VbTagLen2 = COMPToVar(sHPInt.VbTagLen2, 0)
                        returnObj.VbTagFormat2 = HPStrToVBStr(sHPInt.VbTagFormat2)
                        returnObj.VbTagOn2 = HPStrToVBStr(sHPInt.VbTagOn2)
                        returnObj.VbTagTag2 = HPStrToVBStr(sHPInt.VbTagTag2)
                        returnObj.VbTagFiller2 = HPStrToVBStr(sHPInt.VbTagFiller2)
                        returnObj.VbTagSeq2 = COMPToVar(sHPInt.VbTagSeq2, 0)
                        returnObj.VbFieldName = HPStrToVBStr(sHPInt.VbFieldName)
                        returnObj.VbFieldStart = COMPToVar(sHPInt.VbFieldStart, 0)
                        returnObj.VbFieldLen = COMPToVar(sHPInt.VbFieldLen, 0)
                        returnObj.VbFieldFormat = HPStrToVBStr(sHPInt.VbFieldFormat)
                        returnObj.VbFieldOn = HPStrToVBStr(sHPInt.VbFieldOn)
                        returnObj.VbFieldTag = HPStrToVBStr(sHPInt.VbFieldTag)
                        returnObj.VbFieldFiller = HPStrToVBStr(sHPInt.VbFieldFiller)
                        returnObj.VbFieldSeq = COMPToVar(sHPInt.VbFieldSeq, 0)
                        returnObj.MiscFlag20 = HPStrToVBStr(sHPInt.MiscFlag20)
                        ' CtlParmsRfu is copied only in this branch, making 61 assignments here
                        ' against 60 in the QDBI branch.
                        returnObj.CtlParmsRfu = HPStrToVBStr(sHPInt.CtlParmsRfu)
                End Select

                ' The return value is a new structure built from the parsed record. The instance
                ' FromString was called on is not replaced, apart from the sQDBIInt or sHPInt
                ' member assigned above.
                Return returnObj
            Catch ex As Exception
                ' A message box showing the exception text and stack trace is raised before the
                ' rethrow, so the error is displayed even if the caller later handles the
                ' exception.
                MsgBox("Error in Public FromString.  Class>" & "SYSCTL" & " and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the same text as the message box, including the
                ' original message and stack trace as strings. The original exception is not
                ' attached as the inner exception.
                Throw New ApplicationException("Error in Public FromString.  Class>" & "SYSCTL" & " and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


#End Region 'public fromstring

#Region " StringToObject"
        ''' <summary>
        ''' Implements the interface's parse direction. The M_MASTERFILES built by FromString is
        ''' returned boxed as IMasterfileRetriever, so callers need a cast to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The format name is forwarded unchanged, so the same "QDBI" versus everything-else
            ' choice applies here.
            Return FromString(str, DataFormatString)
        End Function
#End Region 'stringtoobject

#Region " ObjectToString"
        ''' <summary>
        ''' Implements the interface's serialise direction. The obj argument is never read, so the
        ''' text always describes the instance this method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The result comes from AsString on the current instance with the given format name.
            ' To serialise a particular record, call this on that record itself rather than
            ' passing it as obj.
            Return AsString(DataFormatString)
        End Function
#End Region 'objecttostring
    End Structure 'struct m_masterfiles
#End Region 'masterfiles
End Class 'class sysctl
