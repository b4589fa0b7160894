Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared


Partial Public Class GLDSYS
    '
    Partial Public Structure CREDIT_MEMO
        'CREDIT MEMO FILE (including 1099 info)
        'This is the credit memo s initial entry file.
        'Each entry in this file is numbered from M000000 to 
        'M999999.  The entry is numbered the fist time the credit is
        'entered into the system.
        'Memos that are not applied to invoices, are stored in this 
        'file until a JV system cycle has been completed.
        '
        Implements IMasterfileRetriever
        '
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are set only by the String constructor. A structure created with New
        ''' CREDIT_MEMO() or by default leaves both Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        '
        Public IsDirty As Boolean
        'applied
        'be applied
        '
        Private Shared sHPInt As HPStruct = New HPStruct()
        ''' <summary>
        ''' These shared instances are measured by GetSize. Marshal.SizeOf reports their unmanaged
        ''' layout size, which is the binary record length for each format.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
        '
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            'Used if any objects are to instantiated.
        End Sub
        '
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also matches. An empty string
            ' or Nothing falls through to the HP layout size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' A failure is shown and rethrown, so a caller never gets a silent zero
                        ' size.
                        GetSize = Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI." & "  Class>" &
                            "GLDSYS" & " and structure>" & "CREDIT_MEMO" &
                            ".  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI." &
                            "  Class>" & "GLDSYS" & " and structure>" & "CREDIT_MEMO" &
                            ".  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        GetSize = Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE." & "  Class>" &
                            "GLDSYS" & " and structure>" & "CREDIT_MEMO" &
                            ".  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE." &
                            "  Class>" & "GLDSYS" & " and structure>" & "CREDIT_MEMO" &
                            ".  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        '
    End Structure
    '
End Class
