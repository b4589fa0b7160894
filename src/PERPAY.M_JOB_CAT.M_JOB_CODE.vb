' Turns fixed-width text records into PERPAY.M_JOB_CAT values in one of two layouts, QDBI or a
' default layout used for any other format string. StringToObject passes to FromString, which
' loads the text into a layout structure through unmanaged memory and then converts each raw field
' into a record field with QSSHPNET helpers. The layout structures' AsString goes the other way,
' copying a structure's bytes out and mapping each byte to one character. Parsing writes into the
' shared sHPInt and sQDBIInt instances. Every method shows a message box and then throws an
' ApplicationException when anything fails.
#Region " Imports "

Imports System
Imports LorroZo.TELTANORNet
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

#End Region

Partial Public Class PERPAY

#Region " Structures "

#Region " Masterfile  Structures "

    Partial Public Structure M_JOB_CAT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Picks the layout from DataFormatString, parses str into that layout's structure, and
        ''' copies each of the seven fields into a new record after converting it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_JOB_CAT
            Try
                ' Passing Nothing selects the structure's parameterized constructor, because a
                ' Structure cannot declare a parameterless Sub New.
                Dim rec As New PERPAY.M_JOB_CAT(Nothing)
                ' Trimming and upper-casing first means "qdbi " also matches; any other value,
                ' including an empty string, takes the default layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed result is stored in the shared field, so it is overwritten by
                        ' every call and read back on the lines below.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only in the QDBI layout does Dist go through DeflateString with 2 and
                        ' "0"; the default layout reads it with HPStrToVBStr like the text fields.
                        rec.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        rec.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        rec.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The two layouts use different converters for the audit stamp:
                        ' HPUnsignedNum here, COMP in the default branch.
                        rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' CInt throws OverflowException if the converted value lies outside the
                        ' Integer range, and the Catch below reports it.
                        rec.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        rec.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        rec.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        rec.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        rec.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End Select
                Return rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text comes from this instance's AsString in the
        ''' requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses into a new M_JOB_CAT, which is then returned as the interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Its byte layout comes from Marshal.SizeOf of the structure, so AsString, FromString and
        ''' GetSize all depend on the structure's field declarations staying in step.
        ''' </summary>
        Private Structure HPStruct

            Friend Function AsString() As String
                Try
                    ' The buffer, the unmanaged block and the returned string all have this
                    ' length, so a structure of size N becomes exactly N characters.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure filled from str and leaves Me unchanged; Me only supplies
            ''' the size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' Padding with spaces up to the structure size gives PtrToStructure a
                    ' full-length buffer, so "AB" with a size of 10 becomes "AB" followed by 8
                    ' spaces. A longer string is not cut, and only its first size bytes are read.
                    ' Characters are converted with the system ANSI code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so the output length equals the input
            ''' length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array produces a string of spaces as long as the layout, so a
                    ' caller still gets a full-width record.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives 4 bytes; this
            ''' does not reverse ByteArrayToString, which maps each byte to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Same marshalling steps as HPStruct, but sized by this QDBI layout and using sQDBIInt for
        ''' the empty-array length.
        ''' </summary>
        Private Structure QDBIStruct

            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' Same padding rule as HPStruct.FromString, measured against the QDBI
                    ' structure size.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' For a Nothing array, returns spaces sized to the QDBI layout rather than the default
            ''' one.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_JOB_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Defaults to Nothing unless the record is built with the String constructor, which gives
        ''' it a plain object.
        ''' </summary>
        Public Tag As Object


        ''' <summary>
        ''' Created empty by the String constructor; a record made with New M_JOB_CODE() without an
        ''' argument leaves it Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' Shared by all M_JOB_CODE values and used as the sizing template for the default layout
        ''' in GetSize.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()

        ''' <summary>
        ''' Shared QDBI template measured by GetSize when the format is QDBI.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The argument is ignored; it exists because a Structure needs a parameterized constructor
        ''' before it can set up its reference fields.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim X(2) allocates indices 0 to 2, three slots; the arrays set with (5) get six
            ' slots, 0 to 5.
            ReDim ReqCredential(2)
            ReDim ReqSkill(2)
            ReDim ReqExperience(2)
            ReDim ReqExpYears(2)
            ReDim ReqDegree(2)
            ReDim ReqSubject(5)
            ReDim ReqProgGrad(2)
            ReDim ReqTest(5)
            ReDim ReqTestScore(5)
            ReDim ReqCr(2)
            ReDim ReqSk(2)
            ReDim ReqEx(2)
            ReDim ReqDt(2)
            ReDim ReqSu(5)
            ReDim ReqPg(2)
            ReDim ReqTs(5)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like M_JOB_CAT.FromString, this comparison trims and upper-cases first, so "QDBI",
            ' "qdbi" or "QDBI " returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Any format other than QDBI, including an empty string, returns the size of
                    ' the default layout.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

#End Region

#End Region

End Class
