' Converts hospital master-file records between a structure of public fields and fixed-width
' strings in two layouts, QDBI and MPE, where MPE is used for any format name other than QDBI.
' AsString pads each field, encodes it with QSSHPNET helpers into a shared layout structure, and
' returns that structure's own string form. FromString goes the other way: it parses the string
' into the same shared structure and decodes each field into a new M_HOSPITAL. GetSize reports the
' marshalled size of the chosen layout, and ObjectToString and StringToObject expose the
' conversions through IMasterfileRetriever. Every failure is rethrown as an ApplicationException
' that carries the method name, message and stack trace, after a message box in debug builds.
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.PERPAY
Imports System.Data.OleDb

Partial Public Class PERPAY

#Region " Structures "

#Region " M_HANDICAP Structure "
    Partial Public Structure M_HANDICAP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct


#Region " StringToByteArray Helper"
            ''' <summary>
            ''' Encodes the string with UnicodeEncoding, which is UTF-16 little-endian at two bytes
            ''' per character, so "AB" becomes the four bytes 41 00 42 00.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch Ex As Exception
#If DEBUG Then
                    ' Only debug builds show the message box, so release builds go straight to the
                    ' rethrow below with the same text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_HANDICAP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                    ' The original exception survives only as text (its message and stack trace)
                    ' in the new message, not as an inner exception, so callers see only
                    ' ApplicationException.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_HANDICAP.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure

    End Structure

#End Region

#Region " M_HOSPITAL Structure "
        Partial Public Structure M_HOSPITAL
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


            ''' <summary>
            ''' Only the one-argument constructor sets Tag and ExtraData. An M_HOSPITAL created by
            ''' default initialization has both as Nothing, so code that reads ExtraData should get
            ''' its values through New(...), as FromString does.
            ''' </summary>
            Public Tag As Object, ExtraData As Dictionary(Of String, Object)

            Public IsDirty As Boolean


            ''' <summary>
            ''' The dummy argument is never read, so any value works, including the Nothing that
            ''' FromString passes.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                'the default constructor for this structure is banned by .Net Design Guidelines - hence the need for this'
                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
            End Sub

            ''' <summary>
            ''' Scratch layout for the MPE format, shared by every M_HOSPITAL value rather than held
            ''' per instance. Each AsString or FromString call on the MPE path overwrites it, and
            ''' GetSize measures its type.
            ''' </summary>
            Private Shared sHPInt As HPStruct

            ''' <summary>
            ''' Scratch layout for the QDBI format, shared and overwritten in the same way as
            ''' sHPInt, but only on the QDBI path.
            ''' </summary>
            Private Shared sQDBIInt As QDBIStruct

            ''' <summary>
            ''' Written as two characters in the MPE layout but widened to three in the QDBI layout,
            ''' then narrowed back to two when read.
            ''' </summary>
            Public Dist As String
            Public Code As String
            Public Name As String
            Public NameAbbr As String
            Public Street As String
            Public City As String
            Public State As String
            Public ZipCode As String
            ''' <summary>
            ''' The phone-related integers are written with a width argument of 3 for each area code
            ''' and 7 for each phone number, in both layouts.
            ''' </summary>
            Public AdAreaCode As Integer
            Public AdPhoneNo As Integer
            Public EmAreaCode As Integer
            Public EmPhoneNo As Integer
            Public CtAreaCode As Integer
            Public CtPhoneNo As Integer
            Public ContactPerson As String
            Public Comment As String
            Public Kind As String
            Public AuditId As String
            ''' <summary>
            ''' AuditDate is encoded differently per layout: through VBDateToHPUnsignedNum for QDBI
            ''' and VBDateToCOMP for MPE.
            ''' </summary>
            Public AuditDate As DateTime
            ''' <summary>
            ''' Written with a width argument of 8 in both layouts, as an HP unsigned number for
            ''' QDBI and as COMP for MPE.
            ''' </summary>
            Public AuditTime As Integer


            ''' <summary>
            ''' This function returns the size in bytes of an object
            ''' of this class (which can then be serialized
            ''' as a byte array or a string)
            ''' </summary>
            ''' <param name="DataFormatString">"MPE" or "QDBI"</param>
            ''' <returns>the number of bytes in the data format described by DataFormatString</returns>
            ''' <remarks>Throws an ApplicationException</remarks>

            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' The name is trimmed and upper-cased first, as in AsString and FromString, so
                ' "qdbi" or " QDBI" also selects the QDBI size here.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ' Marshal.SizeOf on a structure value depends only on its type's
                        ' marshalled layout, so the current contents of the shared buffer do not
                        ' affect the result.
                        GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Catch Ex As Exception
#If DEBUG Then
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Reached for "MPE" and for every other value, including an empty or
                        ' misspelt name, so an unrecognised format silently yields the MPE size.
                        GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Catch Ex As Exception
#If DEBUG Then
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try
                End If
                Return GetSize
            End Function

            ''' <summary>
            ''' This function returns a string which is the string
            ''' representation of this object in the data format
            ''' DataFormatString (i.e. "MPE" or "QDBI")
            ''' </summary>
            ''' <param name="DataFormatString">gives the data format</param>
            ''' <returns>A string of bytes exactly as the object is stored in the mpe or qdbi files</returns>
            ''' <remarks>Throws an ApplicationException</remarks>

            Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
                ' Normalising the name means "qdbi" and " QDBI " both pick the QDBI layout. A
                ' Nothing format name never equals "QDBI", so it takes the MPE branch.
                Dim DFSU As String = Trim(UCase(DataFormatString))
                If DFSU = "QDBI" Then
                    Try
                        ' With on a shared field of structure type refers to the field's own
                        ' storage, so each assignment below lands in sQDBIInt itself rather than
                        ' in a temporary copy that would be discarded.
                        With sQDBIInt
                            If Not Me.Dist Is Nothing Then
                                ' Dist is padded to three characters and passed to InflateString
                                ' with width 3 and "0" as the fill argument. FromString reverses
                                ' this with DeflateString to width 2, so the two calls must keep
                                ' matching widths.
                                .Dist = QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not Me.Code Is Nothing Then
                                ' The text fields all follow one pattern. PadRight only lengthens,
                                ' so "H1" becomes "H1  " for width 4, while a longer value keeps
                                ' its length and is left to VBStrToHPStr with the width argument.
                                ' Nothing becomes Space(width), so an unset field is written as
                                ' blanks.
                                .Code = QSSHPNET.VBStrToHPStr(Me.Code.PadRight(4), 4)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not Me.Name Is Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.NameAbbr Is Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not Me.Street Is Nothing Then
                                .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.City Is Nothing Then
                                .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18)
                            Else
                                .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If Not Me.State Is Nothing Then
                                .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2)
                            Else
                                .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Me.ZipCode Is Nothing Then
                                .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(10), 10)
                            Else
                                .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' The last argument is 0 for every numeric field here, and the middle
                            ' argument gives the digit width: 3 for area codes, 7 for phone
                            ' numbers.
                            .AdAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.AdAreaCode, 3, 0)
                            .AdPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.AdPhoneNo, 7, 0)
                            .EmAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.EmAreaCode, 3, 0)
                            .EmPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.EmPhoneNo, 7, 0)
                            .CtAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.CtAreaCode, 3, 0)
                            .CtPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.CtPhoneNo, 7, 0)
                            If Not Me.ContactPerson Is Nothing Then
                                .ContactPerson = QSSHPNET.VBStrToHPStr(Me.ContactPerson.PadRight(20), 20)
                            Else
                                .ContactPerson = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            If Not Me.Comment Is Nothing Then
                                .Comment = QSSHPNET.VBStrToHPStr(Me.Comment.PadRight(30), 30)
                            Else
                                .Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.Kind Is Nothing Then
                                .Kind = QSSHPNET.VBStrToHPStr(Me.Kind.PadRight(2), 2)
                            Else
                                .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Me.AuditId Is Nothing Then
                                ' AuditId is eight characters wide in the QDBI layout but four in
                                ' the MPE layout below.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date goes through the HP unsigned-number encoding here, whereas
                            ' the MPE branch uses COMP, so the two layouts are not byte-compatible
                            ' for this field.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        End With
                        ' Called only after every field has been assigned, so the string reflects
                        ' this record alone and no values are left over from an earlier call
                        ' through the shared buffer.
                        Return sQDBIInt.AsString
                    Catch Ex As Exception
#If DEBUG Then
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                        ' Any failure on the QDBI path, including one inside a QSSHPNET helper,
                        ' ends here and is rethrown as ApplicationException.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Same With-on-field behaviour as the QDBI branch: these assignments fill
                        ' the shared sHPInt directly.
                        With sHPInt
                            If Not Me.Dist Is Nothing Then
                                ' In the MPE layout Dist is stored as a plain two-character field,
                                ' with no InflateString step.
                                .Dist = QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Me.Code Is Nothing Then
                                .Code = QSSHPNET.VBStrToHPStr(Me.Code.PadRight(4), 4)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not Me.Name Is Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.NameAbbr Is Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not Me.Street Is Nothing Then
                                .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.City Is Nothing Then
                                .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18)
                            Else
                                .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If Not Me.State Is Nothing Then
                                .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2)
                            Else
                                .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Me.ZipCode Is Nothing Then
                                .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(10), 10)
                            Else
                                .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' Same numeric widths as the QDBI branch: 3 for area codes and 7 for
                            ' phone numbers, each with 0 as the last argument.
                            .AdAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.AdAreaCode, 3, 0)
                            .AdPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.AdPhoneNo, 7, 0)
                            .EmAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.EmAreaCode, 3, 0)
                            .EmPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.EmPhoneNo, 7, 0)
                            .CtAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.CtAreaCode, 3, 0)
                            .CtPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.CtPhoneNo, 7, 0)
                            If Not Me.ContactPerson Is Nothing Then
                                .ContactPerson = QSSHPNET.VBStrToHPStr(Me.ContactPerson.PadRight(20), 20)
                            Else
                                .ContactPerson = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            If Not Me.Comment Is Nothing Then
                                .Comment = QSSHPNET.VBStrToHPStr(Me.Comment.PadRight(30), 30)
                            Else
                                .Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not Me.Kind Is Nothing Then
                                .Kind = QSSHPNET.VBStrToHPStr(Me.Kind.PadRight(2), 2)
                            Else
                                .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Me.AuditId Is Nothing Then
                                ' Four characters wide here, half the QDBI width. FromString reads
                                ' back whatever width the layout holds.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' MPE stores the audit date and time through the COMP helpers instead
                            ' of the unsigned-number helpers used for QDBI.
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                        End With
                        ' Returns the string form of the now fully populated shared MPE buffer.
                        Return sHPInt.AsString
                    Catch Ex As Exception
#If DEBUG Then
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Given a string of bytes (MPE or QDBI format depending on DataFormatString)
            ''' the function returns the decoded object
            ''' </summary>
            ''' <param name="str">The string of bytes describing this object</param>
            ''' <param name="DataFormatString">Either "MPE" or "QDBI"</param>
            ''' <returns>The decoded object</returns>
            ''' <remarks>Throws an ApplicationException</remarks>

            Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_HOSPITAL
                Try
                    ' A fresh record is built, so Tag and ExtraData are initialised and the
                    ' instance FromString is called on is never read or changed.
                    Dim hp As New M_HOSPITAL(Nothing)
                    Dim DFSU As String = Trim(UCase(DataFormatString))
                    If DFSU = "QDBI" Then
                        ' sQDBIInt.FromString returns a new structure value, and it is assigned
                        ' back into the shared field so that the With block below reads the parsed
                        ' data.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' DeflateString narrows the three-character QDBI district to two
                            ' characters, the inverse of the InflateString call in AsString.
                            hp.Dist = QSSHPNET.DeflateString(New String(.Dist), 2, "0", True)
                            ' Each character-array field of the layout is turned into a String
                            ' with New String(...) before decoding.
                            hp.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                            hp.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            hp.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            hp.Street = QSSHPNET.HPStrToVBStr(New String(.Street))
                            hp.City = QSSHPNET.HPStrToVBStr(New String(.City))
                            hp.State = QSSHPNET.HPStrToVBStr(New String(.State))
                            hp.ZipCode = QSSHPNET.HPStrToVBStr(New String(.ZipCode))
                            ' Numeric fields are decoded with 0 as the second argument, matching
                            ' the 0 passed when they were encoded.
                            hp.AdAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.AdAreaCode), 0)
                            hp.AdPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.AdPhoneNo), 0)
                            hp.EmAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.EmAreaCode), 0)
                            hp.EmPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.EmPhoneNo), 0)
                            hp.CtAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.CtAreaCode), 0)
                            hp.CtPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.CtPhoneNo), 0)
                            hp.ContactPerson = QSSHPNET.HPStrToVBStr(New String(.ContactPerson))
                            hp.Comment = QSSHPNET.HPStrToVBStr(New String(.Comment))
                            hp.Kind = QSSHPNET.HPStrToVBStr(New String(.Kind))
                            hp.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' The date is decoded with the HP unsigned-number helper, the
                            ' counterpart of VBDateToHPUnsignedNum in AsString.
                            hp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                            hp.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0)
                        End With
                    Else
                        ' Any format other than QDBI parses the input as the MPE layout. The
                        ' string is assumed to be in that layout, because nothing here checks its
                        ' length or format.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ' Unlike the QDBI branch, Dist is decoded like any other text field,
                            ' with no deflation step.
                            hp.Dist = QSSHPNET.HPStrToVBStr(New String(.Dist))
                            hp.Code = QSSHPNET.HPStrToVBStr(New String(.Code))
                            hp.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            hp.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            hp.Street = QSSHPNET.HPStrToVBStr(New String(.Street))
                            hp.City = QSSHPNET.HPStrToVBStr(New String(.City))
                            hp.State = QSSHPNET.HPStrToVBStr(New String(.State))
                            hp.ZipCode = QSSHPNET.HPStrToVBStr(New String(.ZipCode))
                            hp.AdAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.AdAreaCode), 0)
                            hp.AdPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.AdPhoneNo), 0)
                            hp.EmAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.EmAreaCode), 0)
                            hp.EmPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.EmPhoneNo), 0)
                            hp.CtAreaCode = QSSHPNET.HPUnsignedNumToVar(New String(.CtAreaCode), 0)
                            hp.CtPhoneNo = QSSHPNET.HPUnsignedNumToVar(New String(.CtPhoneNo), 0)
                            hp.ContactPerson = QSSHPNET.HPStrToVBStr(New String(.ContactPerson))
                            hp.Comment = QSSHPNET.HPStrToVBStr(New String(.Comment))
                            hp.Kind = QSSHPNET.HPStrToVBStr(New String(.Kind))
                            hp.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                            ' COMPToVBDate and COMPToVar undo the VBDateToCOMP and VarToCOMP
                            ' encodings used by AsString on the MPE path.
                            hp.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                            hp.AuditTime = QSSHPNET.COMPToVar(New String(.AuditTime), 0)
                        End With
                    End If
                    Return hp
                Catch Ex As Exception
#If DEBUG Then
                    MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
#End If
                    ' A malformed string or an unknown layout mismatch surfaces here as
                    ' ApplicationException, not as the underlying parse error.
                    Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' The result comes from this instance's own fields through AsString, and the obj
            ''' argument is not consulted.
            ''' </summary>
            Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
                Return AsString(DataFormatString)
            End Function

            Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
                ' The returned M_HOSPITAL is a structure, so passing it back as
                ' IMasterfileRetriever boxes it; changes made through the interface affect that
                ' boxed copy, not any local variable.
                Return FromString(str, DataFormatString)
            End Function

        End Structure

#End Region

#End Region

End Class
