' Converts a D_GL_HEADER record to and from a fixed-width character string in one of two layouts,
' chosen by a format name: "QDBI" selects the QDBIStruct layout and any other name selects the
' HPStruct layout. Writing copies each property into the matching layout field (sQDBIInt or
' sHPInt) through a QSSHPNET converter, then marshals that layout to unmanaged memory and reads it
' back as one character per byte. Reading runs the other way: the string is marshalled into a
' layout, and each slot is converted back into a new D_GL_HEADER. ObjectToString and
' StringToObject expose the same two paths through IMasterfileRetriever. Every failure is shown in
' a message box and then rethrown as an ApplicationException that carries the message and stack
' trace as text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_GL_HEADER
        Implements IMasterfileRetriever

#Region "pass through Properties"


#End Region
        ''' <summary>
        ''' Builds the record string for this instance. The format name is trimmed and upper-cased
        ''' first, so " qdbi " selects the QDBI layout, while any other text, including an empty
        ''' string or Nothing, falls to the HP layout. Each branch either assigns
        ''' FunctionReturnValue or throws.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim FunctionReturnValue As String

            Select Case Trim(UCase(DataFormatString))

                Case Is = "QDBI"

                    Try
                        ' The converted values are written into the sQDBIInt field, not a local,
                        ' so that field keeps the layout of the last record written in this
                        ' format.
                        With sQDBIInt

                            ' Copy the values from this instance into sQDBIInt
                            '
                            If Not RefDist Is Nothing Then
                                ' PadRight(3) ensures at least three characters reach
                                ' InflateString, e.g. "12" becomes "12 ". PadRight never shortens,
                                ' so a longer value reaches the converter at its full length.
                                .RefDist = CType(QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False), Char())
                            Else
                                ' Nothing is replaced by three spaces, the same width the padded
                                ' branch sends, so the slot is still filled.
                                .RefDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If

                            If Not RefYear Is Nothing Then
                                ' The QDBI layout holds the year in four characters, using the
                                ' "XXXX" pattern, where the HP layout keeps two. FromString reads
                                ' it back with "XX".
                                .RefYear = CType(QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX"), Char())
                            Else
                                .RefYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If

                            If Not Code Is Nothing Then
                                ' Code is padded to only one character here, but VBStrToHPStr is
                                ' asked for width 2, which matches the two-character Code slot.
                                ' The HP branch pads to 2 instead.
                                .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(1), 2), Char())
                            Else
                                .Code = CType(QSSHPNET.VBStrToHPStr(Space(1), 2), Char())
                            End If

                            If Not No Is Nothing Then
                                .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(6), 6), Char())
                            Else
                                .No = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If

                            ' Date values go straight to the converter with no Nothing check. In
                            ' this layout each date fills an eight-character unsigned-number slot,
                            ' against four characters in the HP layout's COMP form.
                            .DateStamp = CType(QSSHPNET.VBDateToHPUnsignedNum(DateStamp), Char())

                            If Not Desc Is Nothing Then
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If

                            .AppDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AppDate), Char())

                            If Not AppOprId Is Nothing Then
                                .AppOprId = CType(QSSHPNET.VBStrToHPStr(AppOprId.PadRight(8), 8), Char())
                            Else
                                .AppOprId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If

                            ' AppTime is boxed with CObj for the converter. The 8 and 0 arguments
                            ' are the same for both times in both layouts, and FromString reads
                            ' the value back through HPUnsignedNumToVar and CInt.
                            .AppTime = CType(QSSHPNET.VarToHPUnsignedNum(CObj(AppTime), 8, 0), Char())

                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())

                            If Not AuditId Is Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If

                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CObj(AuditTime), 8, 0), Char())

                            ' Convert the struct to a string
                            '
                            FunctionReturnValue = sQDBIInt.AsString

                        End With
                    Catch ex As Exception
                        ' The message box appears before the throw, so the exception is raised
                        ' only after the user closes it. The new ApplicationException holds the
                        ' original message and stack trace as text, not as an inner exception.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

                ' Any format other than QDBI uses the HP layout. Unlike QDBI, it has separate
                ' Dist, Year and TransCode slots, and it gives IDs, dates and times four
                ' characters each.
                Case Else

                    Try
                        With sHPInt

                            ' Copy the values from this instance into sHPInt
                            '
                            If Not RefDist Is Nothing Then
                                ' Every text field in this branch is padded to exactly the
                                ' SizeConst of its HPStruct slot before VBStrToHPStr. For example,
                                ' RefDist "7" becomes "7 " for its two-character slot, and Nothing
                                ' becomes the same number of spaces.
                                .RefDist = CType(QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2), Char())
                            Else
                                .RefDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If Not RefYear Is Nothing Then
                                .RefYear = CType(QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2), Char())
                            Else
                                .RefYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If Not Code Is Nothing Then
                                .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2), Char())
                            Else
                                .Code = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If Not No Is Nothing Then
                                .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(6), 6), Char())
                            Else
                                .No = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If

                            ' Dist, Year and TransCode are written only in this layout. The QDBI
                            ' branch has no slot for them and drops them.
                            If Not Dist Is Nothing Then
                                .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                            Else
                                .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If Not Year Is Nothing Then
                                .Year = CType(QSSHPNET.VBStrToHPStr(Year.PadRight(2), 2), Char())
                            Else
                                .Year = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            If Not TransCode Is Nothing Then
                                .TransCode = CType(QSSHPNET.VBStrToHPStr(TransCode.PadRight(2), 2), Char())
                            Else
                                .TransCode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If

                            ' Dates use the COMP converter here and fill the four-character
                            ' DateStamp, AppDate and AuditDate slots.
                            .DateStamp = CType(QSSHPNET.VBDateToCOMP(DateStamp), Char())

                            If Not Desc Is Nothing Then
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30), Char())
                            Else
                                .Desc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If

                            .AppDate = CType(QSSHPNET.VBDateToCOMP(AppDate), Char())

                            If Not AppOprId Is Nothing Then
                                ' Operator and audit IDs get four characters in this layout,
                                ' against eight in QDBI.
                                .AppOprId = CType(QSSHPNET.VBStrToHPStr(AppOprId.PadRight(4), 4), Char())
                            Else
                                .AppOprId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If

                            .AppTime = CType(QSSHPNET.VarToCOMP(CObj(AppTime), 8, 0), Char())

                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())

                            If Not AuditId Is Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If

                            .AuditTime = CType(QSSHPNET.VarToCOMP(CObj(AuditTime), 8, 0), Char())

                            ' Convert the struct to a string
                            '
                            FunctionReturnValue = sHPInt.AsString

                        End With
                    Catch ex As Exception
                        ' Reporting matches the QDBI branch, so callers get an
                        ' ApplicationException with the same wording from either layout.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

            End Select

            Return FunctionReturnValue

        End Function


        ''' <summary>
        ''' Returns a new D_GL_HEADER parsed from str rather than changing this instance's
        ''' properties, but it does overwrite this instance's sQDBIInt or sHPInt with the parsed
        ''' layout. The two layouts put fields at different offsets, so a string must be read with
        ''' the same format name it was written with.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_GL_HEADER
            Dim l_D_GL_HEADER As D_GL_HEADER
            Try
                l_D_GL_HEADER = New D_GL_HEADER

                Select Case Trim(UCase(DataFormatString))

                    Case Is = "QDBI"

                        ' The QDBI string is marshalled into sQDBIInt, and each slot is then
                        ' converted into the matching property of the new record.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Now populate the properties on the class from sQDBIInt
                        '
                        l_D_GL_HEADER.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)

                        ' RefDist was written inflated to three characters and is deflated back to
                        ' two with "0" in the line above. RefYear likewise comes back from four
                        ' characters through the "XX" pattern.
                        l_D_GL_HEADER.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")

                        l_D_GL_HEADER.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))

                        l_D_GL_HEADER.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))

                        ' The QDBI layout has no Dist, Year or TransCode slots, so these three
                        ' properties are filled from the RefDist, RefYear and Code slots with the
                        ' same conversions. After a QDBI round trip, Dist equals RefDist, Year
                        ' equals RefYear and TransCode equals Code.
                        l_D_GL_HEADER.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)

                        l_D_GL_HEADER.Year = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")

                        l_D_GL_HEADER.TransCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))

                        ' Dates come back through the unsigned-number converter, which mirrors the
                        ' VBDateToHPUnsignedNum calls in AsString for this layout.
                        l_D_GL_HEADER.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))

                        l_D_GL_HEADER.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))

                        l_D_GL_HEADER.AppDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AppDate))

                        l_D_GL_HEADER.AppOprId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AppOprId))

                        ' CInt narrows the converted time to Integer and throws an
                        ' OverflowException if the value lies outside Integer range, which aborts
                        ' the whole parse.
                        l_D_GL_HEADER.AppTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AppTime), 0))

                        l_D_GL_HEADER.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))

                        l_D_GL_HEADER.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))

                        l_D_GL_HEADER.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))

                    Case Else

                        ' In the HP layout each slot maps straight back to the property of the
                        ' same name, with COMP decoding for the dates and times.
                        sHPInt = sHPInt.FromString(str)

                        ' Now populate the properties on the class from sHPInt
                        '
                        l_D_GL_HEADER.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))

                        l_D_GL_HEADER.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))

                        l_D_GL_HEADER.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))

                        l_D_GL_HEADER.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))

                        l_D_GL_HEADER.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))

                        l_D_GL_HEADER.Year = QSSHPNET.HPStrToVBStr(New String(sHPInt.Year))

                        l_D_GL_HEADER.TransCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransCode))

                        l_D_GL_HEADER.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))

                        l_D_GL_HEADER.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))

                        l_D_GL_HEADER.AppDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AppDate))

                        l_D_GL_HEADER.AppOprId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AppOprId))

                        l_D_GL_HEADER.AppTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AppTime), 0))

                        l_D_GL_HEADER.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))

                        l_D_GL_HEADER.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))

                        l_D_GL_HEADER.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))

                End Select

                Return l_D_GL_HEADER

            Catch ex As Exception
                ' Any failed conversion aborts the parse, so no partly filled record is returned,
                ' and the caller gets the ApplicationException after the message box is closed.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is ignored: the string always comes from this instance, whatever object
        ''' is passed in.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function


        ''' <summary>
        ''' FromString returns a structure, so returning it as IMasterfileRetriever boxes a copy.
        ''' This instance changes only in its sQDBIInt or sHPInt field.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with ByValArray character arrays gives a fixed-width record whose
        ''' SizeConst values add up to 76. Each slot's offset is the sum of the sizes before it; for
        ''' example, No starts at 6, after RefDist, RefYear and Code. Field order is record order,
        ''' so moving a field shifts every later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDist As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYear As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend No As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Year As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransCode As Char()

            ''' <summary>
            ''' From DateStamp onward, every slot except the 30-character Desc is four characters
            ''' wide, so Desc starts at offset 22 and AppDate at 52.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateStamp As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Desc As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AppDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AppOprId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AppTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()

            ' Business methods
            '
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, so size is the record width
                    ' that StructureToPtr writes and Marshal.Copy reads back into Result.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Result As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Result, 0, size)
                    Finally
                        ' The Finally block frees the unmanaged block even when StructureToPtr or
                        ' Copy throws, so a failed conversion does not leave the allocation
                        ' behind.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the returned string has exactly size
                    ' characters.
                    AsString = ByteArrayToString(Result)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' str is padded with spaces to the record width, so the ANSI copy is at least
                    ' as long as the bytes PtrToStructure reads; e.g. a 10-character string is
                    ' sent as 76 characters. A longer string is copied whole, but only its first
                    ' size bytes are read.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me is used only for its type and size, so PtrToStructure builds a fresh
                    ' HPStruct from the unmanaged bytes and leaves this instance's arrays
                    ' untouched.
                    Dim myStruct As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Add the length of the Len fields to get the total length of this record
                    '
                    Dim recordLength As Integer = Marshal.SizeOf(sHPInt)

                    ' A Nothing array yields a blank record: a string of spaces as long as the
                    ' marshalled size of sHPInt.
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), recordLength)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr turns each byte into one character, mapping values above 127 through
                        ' the current ANSI code page, so the string length always equals the byte
                        ' count.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, e.g. "AB" gives four bytes, unlike
            ''' the one-character-per-byte mapping in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record layout: the SizeConst values shown add up to 101 characters. It is wider
            ''' than the HP layout because RefDist takes three characters, the year four, and dates,
            ''' times and IDs eight each, and it has no Dist, Year or TransCode slots.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RefDist As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RefYear As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend No As Char()

            ''' <summary>
            ''' DateStamp starts at offset 15, after the 3 + 4 + 2 + 6 characters of RefDist,
            ''' RefYear, Code and No.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateStamp As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Desc As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AppDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AppOprId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AppTime As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()

            ' Business methods
            '
            Friend Function AsString() As String
                Try
                    ' Same marshal-and-copy sequence as HPStruct.AsString, so the returned string
                    ' is as long as this layout's marshalled size, one character per byte.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Result As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Result, 0, size)
                    Finally
                        ' The block is freed in Finally, so it is released whether or not
                        ' marshalling succeeds.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(Result)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


        End Structure

    End Structure

End Class
