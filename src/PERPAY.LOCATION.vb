' Converts a location record between its public text and number fields and a fixed-width record
' string, in one of two layouts chosen by a format string: "QDBI" (compared after trimming and
' upper-casing) or, for any other value, the MPE layout held in HPStruct. Writing runs from the
' public fields through per-field converters into a shared internal structure (sQDBIInt or
' sHPInt), which is marshalled to bytes and then turned into a string. Reading runs the other way:
' the shared structure is filled from the string and its converted values are copied into a new
' LOCATION. GetSize reports the marshalled size of the same shared structure for the chosen
' format. Both internal structures are Shared fields, because the Shared GetSize reads them, so
' every AsString and FromString call overwrites the same buffers.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure LOCATION
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Private DataStructure Structure"

        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential)>
        Private Partial Structure HPStruct
            ''' <summary>
            ''' Sequential layout with ByValArray sizes makes each field a fixed-width slot in
            ''' declaration order, so the marshalled record is these fields laid end to end. The
            ''' SizeConst values total 162 (2+4+30+8+1+1+30+3+7+4+30+18+2+10+4+4+4). Reordering a
            ''' field or changing a SizeConst moves every later field's offset in the record and
            ''' changes what GetSize returns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend No() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend UseFlag() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Filler() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Contact() As Char
            ''' <summary>
            ''' AreaCode and PhoneNo are filled by VarToHPUnsignedNum with widths 3 and 7, the same
            ''' as their SizeConst values.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend AreaCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend PhoneNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PhoneExt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Street() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)>
            Friend City() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend State() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend ZipCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            ''' <summary>
            ''' AuditDate and AuditTime are four-character slots that the MPE branch of the public
            ''' AsString fills from VBDateToCOMP and VarToCOMP, and that FromString reads back with
            ''' COMPToVBDate and COMPToVar.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            ''' <summary>
            ''' Serialises the structure by marshalling it into unmanaged memory and copying out the
            ''' raw bytes. The result therefore follows the fixed-width layout above, not the
            ''' lengths of the managed arrays.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' arr is declared with an upper bound of SizeOf - 1, so it holds exactly
                    ' RecordLen bytes, and the Copy below fills it completely.
                    Dim RecordLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(RecordLen)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, RecordLen)
                    Finally
                        ' AllocHGlobal memory is not reclaimed by the garbage collector, so it is
                        ' freed in Finally, even if StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns the record bytes into the string that is used for
                    ' file writing.
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    ' A failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. Every method below repeats this pattern, so callers see
                    ' ApplicationException instead of the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

#Region "Spec Internal data"

        ''' <summary>
        ''' This will return the numeric length of the record, depending on the FPOS or KSAM mode
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This compare trims and upper-cases first, as AsString and FromString do. Here "qdbi"
            ' or " QDBI" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Only the trimmed, upper-cased value "QDBI" reaches this branch, and the size
                ' reported is the marshalled byte count of the shared QDBI structure.
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format string measures the shared MPE structure. For the HPStruct
                    ' layout, this is the same figure its AsString uses as RecordLen, so it
                    ' matches the byte length of an MPE record.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' This will return the record structure as a string filled with data
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString 'This will return the record structure as string to be used for file writing

            'Since the length of the string ( ie padded spaces) will be determined by the internal structures NOT the 
            ' public one, we will always ROUND LEFT and not truncate any data into the MPE 

            Dim FormatString As String = Trim(UCase(DataFormatString))

            ' This uses the same trimmed, upper-cased test as GetSize, so the record built here
            ' and the size reported there always refer to the same internal structure.
            If FormatString = ("QDBI") Then

                Try

                    'AreaCode is 3 bytes in QDBI and this is a numeric field

                    With sQDBIInt

                        ' DiNo is the one text field that goes through InflateString. The value is
                        ' padded to 3 characters and inflated to width 3 with "0" as the fill
                        ' argument. FromString reverses this with DeflateString to width 2, so a
                        ' QDBI record holds a 3-character DiNo where MPE holds 2.
                        If Not IsNothing(DiNo) Then
                            .DiNo = (InflateString((Me.DiNo.PadRight(3)), 3, "0", False)).ToCharArray
                        Else
                            .DiNo = (InflateString(Space(3), 3, "0", False)).ToCharArray
                        End If

                        ' No is padded to 3 characters here but converted with a width of 4, the
                        ' same width the MPE branch uses.
                        If Not IsNothing(No) Then
                            .No = (VBStrToHPStr((Me.No.PadRight(3)), 4)).ToCharArray
                        Else
                            .No = (VBStrToHPStr(Space(3), 4)).ToCharArray
                        End If

                        ' Text fields follow one pattern. A Nothing value becomes spaces of the
                        ' field width. Otherwise the value is padded on the right to that width
                        ' before VBStrToHPStr fits it to the slot; PadRight never shortens a
                        ' longer value. For example, a Name of "Main" goes in as "Main" followed
                        ' by 26 spaces.
                        If Not IsNothing(Name) Then
                            .Name = (VBStrToHPStr((Me.Name.PadRight(30)), 30)).ToCharArray
                        Else
                            .Name = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        If Not IsNothing(NameAbbr) Then
                            .NameAbbr = (VBStrToHPStr((Me.NameAbbr.PadRight(8)), 8)).ToCharArray
                        Else
                            .NameAbbr = (VBStrToHPStr(Space(8), 8)).ToCharArray
                        End If

                        If Not IsNothing(UseFlag) Then
                            .UseFlag = (VBStrToHPStr((Me.UseFlag.PadRight(1)), 1)).ToCharArray
                        Else
                            .UseFlag = (VBStrToHPStr(Space(1), 1)).ToCharArray
                        End If

                        If Not IsNothing(Filler) Then
                            .Filler = (VBStrToHPStr((Me.Filler.PadRight(1)), 1)).ToCharArray
                        Else
                            .Filler = (VBStrToHPStr(Space(1), 1)).ToCharArray
                        End If

                        If Not IsNothing(Contact) Then
                            .Contact = (VBStrToHPStr((Me.Contact.PadRight(30)), 30)).ToCharArray
                        Else
                            .Contact = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        ' AreaCode and PhoneNo have no Nothing check. They go straight through
                        ' VarToHPUnsignedNum with widths 3 and 7 and a final argument of 0.
                        ' FromString turns them back with HPUnsignedNumToVar and CInt.
                        .AreaCode = (VarToHPUnsignedNum(Me.AreaCode, 3, 0)).ToCharArray

                        'PhoneNo is 7 bytes in QDBI and this is a numeric field
                        .PhoneNo = (VarToHPUnsignedNum(Me.PhoneNo, 7, 0)).ToCharArray

                        If Not IsNothing(PhoneExt) Then
                            .PhoneExt = (VBStrToHPStr((Me.PhoneExt.PadRight(4)), 4)).ToCharArray
                        Else
                            .PhoneExt = (VBStrToHPStr(Space(4), 4)).ToCharArray
                        End If

                        If Not IsNothing(Street) Then
                            .Street = (VBStrToHPStr((Me.Street.PadRight(30)), 30)).ToCharArray
                        Else
                            .Street = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        If Not IsNothing(City) Then
                            .City = (VBStrToHPStr((Me.City.PadRight(18)), 18)).ToCharArray
                        Else
                            .City = (VBStrToHPStr(Space(18), 18)).ToCharArray
                        End If

                        If Not IsNothing(State) Then
                            .State = (VBStrToHPStr((Me.State.PadRight(2)), 2)).ToCharArray
                        Else
                            .State = (VBStrToHPStr(Space(2), 2)).ToCharArray
                        End If

                        If Not IsNothing(ZipCode) Then
                            .ZipCode = (VBStrToHPStr((Me.ZipCode.PadRight(10)), 10)).ToCharArray
                        Else
                            .ZipCode = (VBStrToHPStr(Space(10), 10)).ToCharArray
                        End If

                        If Not IsNothing(AuditId) Then
                            ' AuditId is converted at width 8 in this QDBI branch, while the MPE
                            ' branch below uses width 4.
                            .AuditId = (VBStrToHPStr((Me.AuditId.PadRight(8)), 8)).ToCharArray
                        Else
                            .AuditId = (VBStrToHPStr(Space(8), 8)).ToCharArray
                        End If

                        'AuditDate is a numeric field in QDBI
                        .AuditDate = (VBDateToHPUnsignedNum(Me.AuditDate)).ToCharArray


                        'AuditTime is a numeric field in QDBI
                        .AuditTime = (VarToHPUnsignedNum(Me.AuditTime, 8, 0)).ToCharArray

                        'LastAllowableUseDate is a numeric field in QDBI
                        .LastAllowableUseDate = (VBDateToHPUnsignedNum(Me.LastAllowableUseDate)).ToCharArray

                    End With

                    ' Every assignment above writes into the shared sQDBIInt, which then
                    ' serialises itself. That includes LastAllowableUseDate, which only this QDBI
                    ' branch writes.
                    AsString = sQDBIInt.AsString


                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else ' mpe
                Try

                    ' The MPE branch assigns each of the seventeen HPStruct fields above. As a
                    ' result, nothing left in the shared sHPInt by an earlier call can survive
                    ' into this record.
                    With sHPInt
                        ' Here DiNo is plain text of width 2, not the inflated 3-character QDBI
                        ' form.
                        If Not IsNothing(DiNo) Then
                            .DiNo = (VBStrToHPStr((Me.DiNo.PadRight(2)), 2)).ToCharArray
                        Else
                            .DiNo = (VBStrToHPStr(Space(2), 2)).ToCharArray
                        End If

                        If Not IsNothing(No) Then
                            .No = (VBStrToHPStr((Me.No.PadRight(4)), 4)).ToCharArray
                        Else
                            .No = (VBStrToHPStr(Space(4), 4)).ToCharArray
                        End If

                        If Not IsNothing(Name) Then
                            .Name = (VBStrToHPStr((Me.Name.PadRight(30)), 30)).ToCharArray
                        Else
                            .Name = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        If Not IsNothing(NameAbbr) Then
                            .NameAbbr = (VBStrToHPStr((Me.NameAbbr.PadRight(8)), 8)).ToCharArray
                        Else
                            .NameAbbr = (VBStrToHPStr(Space(8), 8)).ToCharArray
                        End If

                        If Not IsNothing(UseFlag) Then
                            .UseFlag = (VBStrToHPStr((Me.UseFlag.PadRight(1)), 1)).ToCharArray
                        Else
                            .UseFlag = (VBStrToHPStr(Space(1), 1)).ToCharArray
                        End If

                        If Not IsNothing(Filler) Then
                            .Filler = (VBStrToHPStr((Me.Filler.PadRight(1)), 1)).ToCharArray
                        Else
                            .Filler = (VBStrToHPStr(Space(1), 1)).ToCharArray
                        End If

                        If Not IsNothing(Contact) Then
                            .Contact = (VBStrToHPStr((Me.Contact.PadRight(30)), 30)).ToCharArray
                        Else
                            .Contact = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        ' AreaCode and PhoneNo use the same unsigned-number conversion and the
                        ' same arguments as in the QDBI branch, so they are encoded the same way
                        ' in both layouts.
                        .AreaCode = (VarToHPUnsignedNum(Me.AreaCode, 3, 0)).ToCharArray

                        .PhoneNo = (VarToHPUnsignedNum(Me.PhoneNo, 7, 0)).ToCharArray

                        If Not IsNothing(PhoneExt) Then
                            .PhoneExt = (VBStrToHPStr((Me.PhoneExt.PadRight(4)), 4)).ToCharArray
                        Else
                            .PhoneExt = (VBStrToHPStr(Space(4), 4)).ToCharArray
                        End If

                        If Not IsNothing(Street) Then
                            .Street = (VBStrToHPStr((Me.Street.PadRight(30)), 30)).ToCharArray
                        Else
                            .Street = (VBStrToHPStr(Space(30), 30)).ToCharArray
                        End If

                        If Not IsNothing(City) Then
                            .City = (VBStrToHPStr((Me.City.PadRight(18)), 18)).ToCharArray
                        Else
                            .City = (VBStrToHPStr(Space(18), 18)).ToCharArray
                        End If

                        If Not IsNothing(State) Then
                            .State = (VBStrToHPStr((Me.State.PadRight(2)), 2)).ToCharArray
                        Else
                            .State = (VBStrToHPStr(Space(2), 2)).ToCharArray
                        End If

                        If Not IsNothing(ZipCode) Then
                            .ZipCode = (VBStrToHPStr((Me.ZipCode.PadRight(10)), 10)).ToCharArray
                        Else
                            .ZipCode = (VBStrToHPStr(Space(10), 10)).ToCharArray
                        End If

                        If Not IsNothing(AuditId) Then
                            ' AuditId uses width 4 here, matching its SizeConst of 4 in HPStruct.
                            .AuditId = (VBStrToHPStr((Me.AuditId.PadRight(4)), 4)).ToCharArray
                        Else
                            .AuditId = (VBStrToHPStr(Space(4), 4)).ToCharArray
                        End If

                        'AuditDate is 4 bytes in MPE and this is a numeric field
                        .AuditDate = (VBDateToCOMP(Me.AuditDate)).ToCharArray


                        'AuditTime is 4 bytes in MPE and this is a numeric field
                        .AuditTime = (VarToCOMP(Me.AuditTime, 8, 0)).ToCharArray

                    End With

                    ' Marshalling the filled sHPInt yields the fixed-width MPE record, 162 slots
                    ' by the SizeConst values above.
                    AsString = sHPInt.AsString

                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' This will fill the record structure with the data from a record string returned from MPE 
        ''' </summary>
        ''' <param name="str" > String to fill structure with.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FromString(str As String, DataFormatString As String) As LOCATION 'Purposely NOT shared

            'we will always use ROUND LEFT and not truncate any data that is longer that the public paramter into the MPE interal structure.

            ' use the MPE filter on the array we already have in a Filler object. Use that to fill the MPE structure. Then all the data will just be a straight filler transfer
            Try

                ' Results go into a fresh LOCATION built with Nothing, so the public fields of the
                ' value this method is called on stay unchanged. Only the shared internal
                ' structure for the chosen format is overwritten.
                Dim Instance As LOCATION = New LOCATION(Nothing)
                Dim FormatString As String = Trim(UCase(DataFormatString))

                If FormatString = ("QDBI") Then

                    ' The QDBI structure's own FromString parses the file string, and its return
                    ' value replaces the shared copy before any field is read.
                    sQDBIInt = sQDBIInt.FromString(str) 'Fill the QDBI structure from the FILE string

                    ' DiNo is deflated back to 2 characters with "0" as the fill argument, undoing
                    ' the inflation to 3 done in AsString. The other text fields are simply
                    ' converted back with HPStrToVBStr.
                    Instance.DiNo = (DeflateString((New String(sQDBIInt.DiNo)), 2, "0", True))
                    Instance.No = (HPStrToVBStr(New String(sQDBIInt.No)))
                    Instance.Name = (HPStrToVBStr(New String(sQDBIInt.Name)))
                    Instance.NameAbbr = (HPStrToVBStr(New String(sQDBIInt.NameAbbr)))
                    Instance.UseFlag = (HPStrToVBStr(New String(sQDBIInt.UseFlag)))
                    Instance.Filler = (HPStrToVBStr(New String(sQDBIInt.Filler)))
                    Instance.Contact = (HPStrToVBStr(New String(sQDBIInt.Contact)))
                    ' Numeric slots are parsed with HPUnsignedNumToVar and a second argument of 0,
                    ' then narrowed with CInt. If a parsed value cannot become an Integer, CInt
                    ' throws and the Catch below reports it.
                    Instance.AreaCode = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AreaCode), 0))
                    Instance.PhoneNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PhoneNo), 0))
                    Instance.PhoneExt = (HPStrToVBStr(New String(sQDBIInt.PhoneExt)))
                    Instance.Street = (HPStrToVBStr(New String(sQDBIInt.Street)))
                    Instance.City = (HPStrToVBStr(New String(sQDBIInt.City)))
                    Instance.State = (HPStrToVBStr(New String(sQDBIInt.State)))
                    Instance.ZipCode = (HPStrToVBStr(New String(sQDBIInt.ZipCode)))
                    Instance.AuditId = (HPStrToVBStr(New String(sQDBIInt.AuditId)))

                    ' Dates come back through HPUnsignedNumToVBDate, the reverse of
                    ' VBDateToHPUnsignedNum in AsString. LastAllowableUseDate is read only on this
                    ' QDBI path.
                    Instance.AuditDate = (HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate)))
                    Instance.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    Instance.LastAllowableUseDate = (HPUnsignedNumToVBDate(New String(sQDBIInt.LastAllowableUseDate)))

                Else 'mpe

                    ' The MPE path mirrors the QDBI one, except that it parses the shared sHPInt
                    ' and reads DiNo as plain 2-character text.
                    sHPInt = sHPInt.FromString(str) 'Fill the MPE structure from the FILE string

                    Instance.DiNo = (HPStrToVBStr(New String(sHPInt.DiNo)))
                    Instance.No = (HPStrToVBStr(New String(sHPInt.No)))
                    Instance.Name = (HPStrToVBStr(New String(sHPInt.Name)))
                    Instance.NameAbbr = (HPStrToVBStr(New String(sHPInt.NameAbbr)))
                    Instance.UseFlag = (HPStrToVBStr(New String(sHPInt.UseFlag)))
                    Instance.Filler = (HPStrToVBStr(New String(sHPInt.Filler)))
                    Instance.Contact = (HPStrToVBStr(New String(sHPInt.Contact)))
                    Instance.AreaCode = CInt(HPUnsignedNumToVar(New String(sHPInt.AreaCode), 0))
                    Instance.PhoneNo = CInt(HPUnsignedNumToVar(New String(sHPInt.PhoneNo), 0))
                    Instance.PhoneExt = (HPStrToVBStr(New String(sHPInt.PhoneExt)))
                    Instance.Street = (HPStrToVBStr(New String(sHPInt.Street)))
                    Instance.City = (HPStrToVBStr(New String(sHPInt.City)))
                    Instance.State = (HPStrToVBStr(New String(sHPInt.State)))
                    Instance.ZipCode = (HPStrToVBStr(New String(sHPInt.ZipCode)))
                    Instance.AuditId = (HPStrToVBStr(New String(sHPInt.AuditId)))

                    ' AuditDate and AuditTime are decoded from their 4-character slots with
                    ' COMPToVBDate and COMPToVar, the reverses of the MPE converters in AsString.
                    ' LastAllowableUseDate is not set on this path, so it keeps whatever value the
                    ' constructor gave the new instance.
                    Instance.AuditDate = (COMPToVBDate(New String(sHPInt.AuditDate)))
                    Instance.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))

                End If

                ' Callers must use the returned instance, because the value FromString is called
                ' on keeps its old public fields.
                FromString = Instance

            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point for writing: it encodes this instance's fields with AsString for
        ''' the given format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for reading: the LOCATION built by FromString is boxed and
        ''' returned as IMasterfileRetriever, so a caller must cast it back to LOCATION to reach its
        ''' fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
