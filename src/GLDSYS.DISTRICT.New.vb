' Part of the DISTRICT structure nested in GLDSYS: the constructor allocates the structure's
' dictionary and sixteen-slot arrays, and GetSize reports the unmanaged byte size of one of two
' record layouts, QDBI or HP. Errors in GetSize are shown in a message box and then rethrown.
Imports System.Runtime.InteropServices
Imports TELTANOR.Interop.NetAPI
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever
        ''' <summary>
        ''' One shared instance of each layout type, used only as the argument to Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Calling New DISTRICT() with no argument leaves these reference fields Nothing, so code
        ''' that indexes the arrays needs this overload.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New String(15) {} makes 16 elements, indices 0 through 15, each Nothing; the Integer
            ' arrays start at 0.
            MappingBeg = New String(15) {}
            MappingLen = New String(15) {}
            AcFieldId = New String(15) {}
            AcFieldDelim = New String(15) {}
            AcFieldLink = New Integer(15) {}
            AcFieldSig = New String(15) {}
            AcFieldType = New String(15) {}
            AcCountyControl = New String(15) {}
            AcFyControl = New String(15) {}
            AcFieldStart = New Integer(15) {}
            AcFieldLen = New Integer(15) {}
            AcFieldBalsheet = New String(15) {}
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" also picks the QDBI size; any
        ''' other value, Nothing included, gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim ReturnValue As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, not the managed object, and
                    ' throws when the type cannot be marshaled.
                    ReturnValue = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The caller still gets an exception, but the original message and stack trace
                    ' survive only as text, not as InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ReturnValue = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>DISTRICT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return ReturnValue
        End Function
    End Structure
End Class
