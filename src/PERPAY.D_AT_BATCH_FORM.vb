' Converts one record between public .NET fields and two fixed-width text layouts, chosen by a
' format string: "QDBI" selects the QDBI layout and any other value selects the MPE/iX layout that
' HPStruct describes. AsString converts each field with a QSSHPNET helper into a shared layout
' structure and returns that structure's marshaled text. FromString parses text into the same
' shared structure and converts each field back into a new instance. GetSize reports the layout
' length, and the two interface methods delegate to AsString and FromString. Every failure shows a
' message box and is then rethrown as an ApplicationException.
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Created 2/1/17 12:01:50 PM by CodeClassModule4 - Last Modified 2/2/24 11:09:17 AM"
    Partial Public Structure D_AT_BATCH_FORM
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Dim inside a Structure declares public members, so these fields and the ones below are
        ''' public. Tag and ExtraData are created only by the one-argument constructor, so a
        ''' default-initialized value leaves both Nothing. IsDirty is neither set nor read here.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean

#Region " D_AT_BATCH_FORM public properties "
        ' Automating this part of the routine regenerating this
        ' class if the fields change in the ZYMA formats.


        Dim AtfDiSsn As String
        ''' <summary>
        ''' Integer fields are written with a fixed digit count. AtfSsn0 and AtfSsn02 use 1 digit,
        ''' AtfSsn and AtfSsn2 use 9, AtfFormNo uses 6 and AtfAuditTime uses 8, each with 0 as the
        ''' last argument.
        ''' </summary>
        Dim AtfSsn0 As Int32
        Dim AtfSsn As Int32
        ''' <summary>
        ''' The "2" and "3" fields are written only in the MPE/iX layout. The QDBI branch of
        ''' AsString does not write them.
        ''' </summary>
        Dim AtfDiSsn2 As String
        Dim AtfSsn02 As Int32
        Dim AtfSsn2 As Int32
        Dim AtfRefYear As String
        Dim AtfNo As String
        Dim AtfSite As String
        Dim AtfDiSsn3 As String
        Dim AtfRefYear3 As String
        Dim AtfFormNo As Int32
        Dim AtfFormSeqNo As String
        Dim AtfPppSeqNo As String
        Dim AtfAuditId As String
        ''' <summary>
        ''' AtfAuditDate is written with VBDateToHPUnsignedNum for QDBI and with VBDateToCOMP for
        ''' MPE/iX. It is read back with the matching reverse converter.
        ''' </summary>
        Dim AtfAuditDate As Date
        Dim AtfAuditTime As Int32

#End Region


        ''' <summary>
        ''' The dummy parameter's value is never read. Visual Basic does not allow a structure to
        ''' declare a parameterless Sub New, so a parameter is needed for a constructor that creates
        ''' the collections. FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Added to set default and instantiate collections
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        Private Partial Structure HPStruct

            ''' <summary>
            ''' Fields form the MPE/iX record in declaration order, and their SizeConst widths add
            ''' up to 62 characters. Marshal.SizeOf uses these declared widths rather than the
            ''' current array contents, so every record has the same size.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AtfSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AtfSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfDiSsn2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AtfSsn02 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AtfSsn2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfRefYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfSite As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfDiSsn3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfRefYear3 As Char()
            ''' <summary>
            ''' AtfFormNo is 6 characters wide, matching the 6 digits passed to VarToHPUnsignedNum
            ''' when it is written.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AtfFormNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfFormSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AtfPppSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfAuditId As Char()
            ''' <summary>
            ''' AtfAuditDate and AtfAuditTime are 4 characters each and are filled by the COMP
            ''' converters. AtfAuditTime is converted with an 8-digit count.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AtfAuditTime As Char()

            ''' <summary>
            ''' Sizes an unmanaged buffer with Marshal.SizeOf and copies the structure into it with
            ''' StructureToPtr. Those bytes are then copied into a managed array, which is passed to
            ''' ByteArrayToString. The public AsString calls this after it has filled every field.
            ''' </summary>
            Friend Function AsString() As String

                Dim myObjectSize As Integer
                Dim rawdatastream As Byte(), ptrdata As IntPtr

                Try

                    myObjectSize = Marshal.SizeOf(Me)
                    ReDim rawdatastream(Marshal.SizeOf(Me) - 1)

                    ' AllocHGlobal memory is outside the garbage collector, so the inner Finally
                    ' frees it even when StructureToPtr or Copy throws.
                    ptrdata = Marshal.AllocHGlobal(myObjectSize)

                    Try
                        Marshal.StructureToPtr(Me, ptrdata, True)

                        Marshal.Copy(ptrdata, rawdatastream, 0, myObjectSize)
                    Finally
                        Marshal.FreeHGlobal(ptrdata)
                    End Try

                    AsString = ByteArrayToString(rawdatastream)

                Catch ex As Exception
                    ' The failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as an inner exception. Every
                    ' handler below follows this pattern with its own label.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' A single shared scratch instance per layout serves every D_AT_BATCH_FORM. AsString
        ''' overwrites the fields it writes, and FromString replaces the instance with the parsed
        ''' record, so after any call it holds the last record processed.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Returns the marshaled length of one record, in the QDBI layout or otherwise the MPE/iX
        ''' one. The lengths come from fixed MarshalAs sizes, so the result does not depend on what
        ''' the shared instances hold.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
            ' also selects the QDBI size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Builds the record text for the chosen format by converting each field into the matching
        ''' shared structure and returning that structure's AsString. The format check ignores case
        ''' and surrounding spaces, and any value other than "QDBI", including an empty one, gives
        ''' MPE/iX.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim DataFormatType As String

            DataFormatType = Trim(UCase(DataFormatString))
            If DataFormatType = "QDBI" Then
                'convert data to QDBI data
                Try
                    With sQDBIInt
                        ' Each string is padded on the right to its target width, and Nothing
                        ' becomes that many spaces, so the converters never receive Nothing. For
                        ' example, AtfNo "7A" is passed as "7A" followed by two spaces. PadRight
                        ' never shortens, so a longer value reaches the converter at full length.
                        If AtfDiSsn IsNot Nothing Then
                            ' In QDBI the 2-character AtfDiSsn is padded to 3 and passed to
                            ' InflateString with "0" as the fill argument. FromString reverses
                            ' this with DeflateString to width 2.
                            .AtfDiSsn = QSSHPNET.InflateString(AtfDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .AtfDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' Only AtfSsn is written here. AtfSsn0, AtfDiSsn2, AtfSsn02, AtfSsn2,
                        ' AtfDiSsn3 and AtfRefYear3 do not appear in the QDBI branch.
                        .AtfSsn = QSSHPNET.VarToHPUnsignedNum(AtfSsn, 9, 0)
                        If AtfRefYear IsNot Nothing Then
                            ' The reference year is padded to 4 characters and converted with the
                            ' "XXXX" pattern. FromString reads it back with the 2-character "XX"
                            ' pattern.
                            .AtfRefYear = QSSHPNET.VBStrToQDBIYear(AtfRefYear.PadRight(4), "XXXX")
                        Else
                            .AtfRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If AtfNo IsNot Nothing Then
                            .AtfNo = QSSHPNET.VBStrToHPStr(AtfNo.PadRight(4), 4)
                        Else
                            .AtfNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If AtfSite IsNot Nothing Then
                            .AtfSite = QSSHPNET.VBStrToHPStr(AtfSite.PadRight(4), 4)
                        Else
                            .AtfSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AtfFormNo = QSSHPNET.VarToHPUnsignedNum(AtfFormNo, 6, 0)
                        If AtfFormSeqNo IsNot Nothing Then
                            .AtfFormSeqNo = QSSHPNET.VBStrToHPStr(AtfFormSeqNo.PadRight(4), 4)
                        Else
                            .AtfFormSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If AtfPppSeqNo IsNot Nothing Then
                            .AtfPppSeqNo = QSSHPNET.VBStrToHPStr(AtfPppSeqNo.PadRight(2), 2)
                        Else
                            .AtfPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AtfAuditId IsNot Nothing Then
                            ' AtfAuditId is padded to 8 characters in QDBI, but only to 4 in the
                            ' MPE/iX branch.
                            .AtfAuditId = QSSHPNET.VBStrToHPStr(AtfAuditId.PadRight(8), 8)
                        Else
                            .AtfAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' QDBI stores the date and time through the unsigned-number converters,
                        ' whereas the MPE/iX branch uses the COMP converters.
                        .AtfAuditDate = QSSHPNET.VBDateToHPUnsignedNum(AtfAuditDate)
                        .AtfAuditTime = QSSHPNET.VarToHPUnsignedNum(AtfAuditTime, 8, 0)

                        ' Serialization runs inside the With block, after every field assigned
                        ' above has been set on the shared QDBI structure.
                        AsString = sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'convert data to MPE/iX data
                Try
                    ' The MPE/iX branch writes all 17 HPStruct fields in their declared order,
                    ' each padded to the width of its SizeConst.
                    With sHPInt
                        If AtfDiSsn IsNot Nothing Then
                            .AtfDiSsn = QSSHPNET.VBStrToHPStr(AtfDiSsn.PadRight(2), 2)
                        Else
                            .AtfDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .AtfSsn0 = QSSHPNET.VarToHPUnsignedNum(AtfSsn0, 1, 0)
                        .AtfSsn = QSSHPNET.VarToHPUnsignedNum(AtfSsn, 9, 0)
                        If AtfDiSsn2 IsNot Nothing Then
                            .AtfDiSsn2 = QSSHPNET.VBStrToHPStr(AtfDiSsn2.PadRight(2), 2)
                        Else
                            .AtfDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .AtfSsn02 = QSSHPNET.VarToHPUnsignedNum(AtfSsn02, 1, 0)
                        .AtfSsn2 = QSSHPNET.VarToHPUnsignedNum(AtfSsn2, 9, 0)
                        If AtfRefYear IsNot Nothing Then
                            .AtfRefYear = QSSHPNET.VBStrToHPStr(AtfRefYear.PadRight(2), 2)
                        Else
                            .AtfRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AtfNo IsNot Nothing Then
                            .AtfNo = QSSHPNET.VBStrToHPStr(AtfNo.PadRight(4), 4)
                        Else
                            .AtfNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If AtfSite IsNot Nothing Then
                            .AtfSite = QSSHPNET.VBStrToHPStr(AtfSite.PadRight(4), 4)
                        Else
                            .AtfSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If AtfDiSsn3 IsNot Nothing Then
                            .AtfDiSsn3 = QSSHPNET.VBStrToHPStr(AtfDiSsn3.PadRight(2), 2)
                        Else
                            .AtfDiSsn3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AtfRefYear3 IsNot Nothing Then
                            .AtfRefYear3 = QSSHPNET.VBStrToHPStr(AtfRefYear3.PadRight(2), 2)
                        Else
                            .AtfRefYear3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .AtfFormNo = QSSHPNET.VarToHPUnsignedNum(AtfFormNo, 6, 0)
                        If AtfFormSeqNo IsNot Nothing Then
                            .AtfFormSeqNo = QSSHPNET.VBStrToHPStr(AtfFormSeqNo.PadRight(4), 4)
                        Else
                            .AtfFormSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If AtfPppSeqNo IsNot Nothing Then
                            .AtfPppSeqNo = QSSHPNET.VBStrToHPStr(AtfPppSeqNo.PadRight(2), 2)
                        Else
                            .AtfPppSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AtfAuditId IsNot Nothing Then
                            .AtfAuditId = QSSHPNET.VBStrToHPStr(AtfAuditId.PadRight(4), 4)
                        Else
                            .AtfAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Date and time go through VBDateToCOMP and VarToCOMP, whose results fill
                        ' HPStruct's 4-character fields.
                        .AtfAuditDate = QSSHPNET.VBDateToCOMP(AtfAuditDate)
                        .AtfAuditTime = QSSHPNET.VarToCOMP(AtfAuditTime, 8, 0)

                        AsString = sHPInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses record text into a new D_AT_BATCH_FORM and returns it, leaving the instance it is
        ''' called on unchanged. The text is first parsed into the shared layout structure by that
        ''' structure's own FromString. Each field is then converted back with the reverse of the
        ''' converter AsString uses.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_AT_BATCH_FORM

            Dim DataFormatType As String

            Try
                ' Built with the one-argument constructor, so the returned value has Tag and
                ' ExtraData created.
                FromString = New D_AT_BATCH_FORM(Nothing)
                With FromString
                    DataFormatType = Trim(UCase(DataFormatString))
                    If DataFormatType = "QDBI" Then
                        sQDBIInt = sQDBIInt.FromString(str)
                        .AtfDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.AtfDiSsn), 2, "0", True)
                        .AtfSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AtfSsn), 0)
                        ' The "2" and "3" copies are filled from the same QDBI fields as the first
                        ' ones. After a QDBI read, AtfDiSsn2 and AtfDiSsn3 equal AtfDiSsn, AtfSsn2
                        ' equals AtfSsn and AtfRefYear3 equals AtfRefYear. AtfSsn0 and AtfSsn02
                        ' keep their default of 0.
                        .AtfDiSsn2 = QSSHPNET.DeflateString(New String(sQDBIInt.AtfDiSsn), 2, "0", True)
                        .AtfSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AtfSsn), 0)
                        .AtfRefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AtfRefYear), "XX")
                        .AtfNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AtfNo))
                        .AtfSite = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AtfSite))
                        .AtfDiSsn3 = QSSHPNET.DeflateString(New String(sQDBIInt.AtfDiSsn), 2, "0", True)
                        .AtfRefYear3 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AtfRefYear), "XX")
                        .AtfFormNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AtfFormNo), 0)
                        .AtfFormSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AtfFormSeqNo))
                        .AtfPppSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AtfPppSeqNo))
                        .AtfAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AtfAuditId))
                        .AtfAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AtfAuditDate))
                        .AtfAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AtfAuditTime), 0)

                    Else
                        'MPE/iX data
                        sHPInt = sHPInt.FromString(str)
                        ' Each HPStruct field is turned back through HPStrToVBStr,
                        ' HPUnsignedNumToVar or the COMP converters, mirroring the MPE/iX branch
                        ' of AsString field for field.
                        .AtfDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfDiSsn))
                        .AtfSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AtfSsn0), 0)
                        .AtfSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AtfSsn), 0)
                        .AtfDiSsn2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfDiSsn2))
                        .AtfSsn02 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AtfSsn02), 0)
                        .AtfSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AtfSsn2), 0)
                        .AtfRefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfRefYear))
                        .AtfNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfNo))
                        .AtfSite = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfSite))
                        .AtfDiSsn3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfDiSsn3))
                        .AtfRefYear3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfRefYear3))
                        .AtfFormNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.AtfFormNo), 0)
                        .AtfFormSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfFormSeqNo))
                        .AtfPppSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfPppSeqNo))
                        .AtfAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AtfAuditId))
                        .AtfAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AtfAuditDate))
                        .AtfAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AtfAuditTime), 0)

                    End If
                End With
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_AT_BATCH_FORM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not used; the text always comes from the instance this method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Converting the returned structure to the interface type boxes it, so the caller
            ' receives its own copy, separate from this instance.
            Return DirectCast(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

    End Structure

#End Region

End Class
