' Converts fixed-layout records to and from strings and reports their marshalled sizes. QDBIStruct
' copies its own unmanaged image into a byte array and maps each byte to one character, and
' FromString pads a string to that same size and reads it back into a structure. D_ABT_INT_RULES
' keeps one record's values in public fields, and GetSize measures either the QDBI layout or the
' HP layout through shared default instances. Every error is shown in a message box and then
' rethrown as an ApplicationException, so callers still see the failure.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.ExceptionMgt
Imports LorroZo.TELTANORNetBase.Tools
Imports LorroZo.TELTANORNetBase.BaseClass
Imports LorroZo.TELTANORNetBase.Delegates


Partial Public Class PERPAY


    Partial Public Structure D_ABT_CAT_MAP
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            Friend Function AsString() As String
                Try
                    ' The buffer and the byte array both use the structure's unmanaged size, not
                    ' its managed size, so the copied image is the exact record layout.
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    Dim dtestr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, dtestr, 0, sz)
                    Finally
                        ' The free sits in Finally, so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so a structure of sz bytes yields a string
                    ' of sz characters.
                    Return ByteArrayToString(dtestr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    ' Padding with spaces makes the ANSI buffer at least sz bytes long before
                    ' PtrToStructure reads sz bytes from it. For example, with sz = 40, "ABC"
                    ' becomes "ABC" followed by 37 spaces. A longer string is not cut, and only
                    ' its first sz bytes are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    Dim dte As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' A Nothing result from PtrToStructure falls back to a default structure
                    ' instead of failing on the cast.
                    Dim retval As QDBIStruct = If(dte Is Nothing, New QDBIStruct(), DirectCast(dte, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim sz As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' When there is no array, the result is a blank string of the record's
                        ' length, for example ten spaces when the size is 10.
                        Return New String(Space(1), sz)
                    Else
                        Dim enc As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            enc.Append(Chr(b))
                        Next
                        Return enc.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" becomes four
                    ' bytes.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABT_CAT_MAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure 'D_ABT_CAT_MAP


    ''' <summary>
    ''' For Adding records to D_ABT_INT_RULES
    ''' </summary>
    Partial Public Structure D_ABT_INT_RULES
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are only created by the constructor that takes an argument, so a
        ''' structure made with New D_ABT_INT_RULES() leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DaiDiNo As String
        Public DaiSiteNo As String
        Public DaiLeaveGroup As String
        Public DaiDistNo As String
        Public DaiSite As String
        Public DaiDistNo2 As String
        Public DaiSiteNoSrs As String
        Public DaiSiteNoExt As String
        Public DaiLoadSiteFlag As String
        Public DaiLoadEmpFlag As String
        Public DaiIgnoreMaxFlag As String
        Public DaiUseMapFlag As String
        ''' <summary>
        ''' The numeric fields come in From/To/Abs groups, four that end in Hrs and four that end in
        ''' Days, with the numbers paired by digit.
        ''' </summary>
        Public DaiFromHrs11 As Double
        Public DaiToHrs11 As Double
        Public DaiAbsHrs1 As Double
        Public DaiFromHrs12 As Double
        Public DaiToHrs12 As Double
        Public DaiAbsHrs2 As Double
        Public DaiFromHrs13 As Double
        Public DaiToHrs13 As Double
        Public DaiAbsHrs3 As Double
        Public DaiFromHrs14 As Double
        Public DaiToHrs14 As Double
        Public DaiAbsHrs4 As Double
        Public DaiFromHrs21 As Double
        Public DaiToHrs21 As Double
        Public DaiAbsDays1 As Double
        Public DaiFromHrs22 As Double
        Public DaiToHrs22 As Double
        Public DaiAbsDays2 As Double
        Public DaiFromHrs23 As Double
        Public DaiToHrs23 As Double
        Public DaiAbsDays3 As Double
        Public DaiFromHrs24 As Double
        Public DaiToHrs24 As Double
        Public DaiAbsDays4 As Double
        Public DaiAuditId As String
        Public DaiAuditDate As DateTime
        Public DaiAuditTime As Integer

        ''' <summary>
        ''' These shared default instances are used only for Marshal.SizeOf, so that the size can be
        ''' read without building a record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless constructor, so the unused
        ''' argument is what lets this initialization run.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        ''' <summary>
        ''' Gets the size of the record used to write.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format name is upper-cased and trimmed, so " qdbi " also selects the QDBI size.
            ' Any other text, empty text included, selects the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure 'D_ABT_INT_RULES

End Class
