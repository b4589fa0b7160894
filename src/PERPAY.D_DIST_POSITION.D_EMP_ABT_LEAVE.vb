' Holds two record structures of the PERPAY class. For D_DIST_POSITION, the nested QDBIStruct
' converts between masterfile data and its marshaled layout: FromString copies a padded string
' into unmanaged memory and reads the structure back from it, ByteArrayToString turns the raw
' bytes into one character per byte, and StringToByteArray encodes text back into bytes.
' D_EMP_ABT_LEAVE holds the fields of an employee leave record, a constructor that allocates its
' arrays, and GetSize, which returns the record length for a given data format. Each conversion
' and size helper handles an error by showing a message box and then throwing an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNet.Base
Imports ArraySizes

Partial Public Class PERPAY

#Region " Structure D_DIST_POSITION "
    Partial Public Structure D_DIST_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Instantiates a QDBI structure from a string (binary data will be represented by characters as in QDBI File)
            ''' </summary>
            ''' <remarks>This function should NOT BE CALLED EXCEPT FOR BY IMasterfileReader.Instatiate</remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The string is padded with spaces to the structure's marshaled size, so the
                    ' unmanaged copy holds at least that many bytes for the structure to be read
                    ' from. For example, with a size of 100 and a 60-character string, 40 spaces
                    ' are appended. A longer string is left as it is, and its extra bytes are not
                    ' read into the structure.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' The fields are read from the ANSI bytes using the layout of the runtime
                    ' type, so the result is a managed copy that no longer depends on the buffer.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType()), QDBIStruct)
                    ' This must stay after PtrToStructure, because the result is copied out of
                    ' this buffer.
                    Marshal.FreeHGlobal(buffer)
                    Return result
                Catch ex As Exception
                    ' The user sees the error first, and the new exception then carries the same
                    ' text. Only the message and stack trace text of the original exception
                    ' survive in it.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a Byte Array read from the Masterfile into a string
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sz As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With no bytes, the method returns a record of all spaces as long as the
                        ' QDBI structure, which matches the padding FromString applies.
                        Return New String(CChar(Space(1)), sz)
                    End If
                    Dim sb As String = ""
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so byte 65 gives "A"; values
                        ' above 127 map through the current ANSI code page. The string is rebuilt
                        ' on every byte.
                        sb = sb & Chr(CInt(b)).ToString
                    Next b
                    Return sb
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a String to a Byte Array that can be written to the Masterfile
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character, so
                    ' "AB" gives the four bytes 65, 0, 66, 0.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region

#Region " Structure D_EMP_ABT_LEAVE "
    Partial Public Structure D_EMP_ABT_LEAVE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public EalDiSsn As String
        Public EalSsn0 As Integer
        Public EalSsn As Integer
        Public EalLg As String
        Public EalDiNo As String
        Public EalLgNo As String
        Public EalLgCode As String
        Public EalLgStartDate As DateTime
        Public EalLgEndDate As DateTime
        Public EalBaseDate As DateTime
        Public EalPayRate As Double
        ''' <summary>
        ''' The constructor allocates each of these five arrays with an upper bound of 9.
        ''' </summary>
        <ArraySize(9)>
        Public EalBalance() As Double
        <ArraySize(9)>
        Public EalProbFlag() As String
        <ArraySize(9)>
        Public EalProbEndDate() As DateTime
        Public EalHrsOrDys As String
        <ArraySize(9)>
        Public EalOverrideFlag() As String
        <ArraySize(9)>
        Public EalOverrideRate() As Double
        Public EalHoursPerDay As Double
        Public EalDaysPerYear As Double
        Public EalMonthsPerYear As Double
        Public EalDateLastRolled As DateTime
        Public EalDateLastChanged As DateTime
        Public EalAuditId As String
        Public EalAuditDate As DateTime
        Public EalAuditTime As Integer
        Public EalDockRate As Double
        Public EalAltDockRate As Double

        ''' <summary>
        ''' These shared instances serve only as arguments to Marshal.SizeOf in GetSize, which
        ''' measures their marshaled layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The argument is ignored; it lets callers get allocated arrays and a dictionary. A
        ''' default structure, such as one from Nothing or an array element, has Nothing in Tag,
        ''' ExtraData and all five arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' In Visual Basic, New Double(9) {} has an upper bound of 9, so it gives ten elements
            ' with indices 0 through 9.
            EalBalance = New Double(9) {}
            EalProbFlag = New String(9) {}
            EalProbEndDate = New DateTime(9) {}
            EalOverrideFlag = New String(9) {}
            EalOverrideRate = New Double(9) {}
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDBI size.
            ' Any other value, including Nothing, returns the HP size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' This is the unmanaged marshaled size of the layout, which can differ
                        ' from its managed size.
                        Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function
    End Structure
#End Region

End Class
