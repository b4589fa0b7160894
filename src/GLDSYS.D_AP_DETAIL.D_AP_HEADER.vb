Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS
#Region "Detail Data Items"
#Region "Structures"
    Partial Public Structure D_AP_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "QDBI Structure"
        Partial Private Structure QDBIStruct

            Friend Function FromString(ByVal str As String) As D_AP_DETAIL.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The string is copied to unmanaged memory as ANSI, one byte per character
                    ' plus a trailing null, so field offsets in QDBIStruct are byte positions
                    ' within the fixed-width record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                    ' PtrToStructure builds a managed copy of the fields, so the returned value
                    ' stays valid after the unmanaged buffer is released below.
                    Dim ret As QDBIStruct = CType( _
                        Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)
                    Return ret

                Catch ex As Exception
                    ' The user sees the error first; the caller then gets an ApplicationException
                    ' whose text carries the original message and stack trace.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and " & _
                           "structure>D_AP_DETAIL.  message>" & _
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." & _
                                                   "  Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    'based on QDBIStruct as it is not initialized unless from table on disk, and has no Tag variable for filenumber.
                    Dim size As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                    ' A missing array yields a blank record the full QDBI width, so callers always
                    ' get a string of record length.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim builder = New StringBuilder()
                        ' Chr maps each byte to one character through the system ANSI code page,
                        ' so the result has exactly as many characters as there are bytes; 3 bytes
                        ' give a 3-character string.
                        For Each byt In byteArray
                            builder.Append(Chr(byt))
                        Next

                        Return builder.ToString()

                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AP_DETAIL.  message>" & _
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                                                   "Class>GLDSYS and structure>D_AP_DETAIL.  message>" & _
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian with no byte-order mark from
                    ' GetBytes, so each character becomes two bytes; "AB" gives 4 bytes: 41 00 42
                    ' 00.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' A Nothing string makes GetBytes throw ArgumentNullException, which lands in
                    ' the handler below.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                                                   "Class>GLDSYS and structure>D_AP_DETAIL.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region
    End Structure
#End Region
#End Region

#Region "Structures"
    ''' <summary>
    ''' Header level code
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure D_AP_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "MODIFICATIONS"


        '********************************************************************************************
        'To Change Header and Detail data dictionary faster
        'If changes are made to data dictionary or VM, these items need to be
        'checked.  DO NOT USE SearchAndReplace or SearchFiles when making those changes.
        'If you do, it will mangle these sections, and they will have to be re-coded.
        'These sections (class level) have code for rapidly getting information needed 
        'and having to do or change less each time.
        'See description in basMasterfile file for function TELTANORMasterFileLoad()
        '********************************************************************************************

#End Region

#Region "Data Items"

        ''' <summary>
        ''' Fields are numbered to follow the data dictionary order, and each '#n and 'End #n pair
        ''' marks the section the banner above says must be edited by hand.
        ''' </summary>
        Public AphdRefDist As String '#1
        'End #1

        Public AphdRefYear As String '#2
        'End #2

        Public AphdRefType As String '#3
        'End #3

        Public AphdNo As String '#4
        'End #4

        Public AphdDist As String '#5
        'End #5

        Public AphdYear As String '#6
        'End #6

        Public AphdType As String '#7
        'End #7

        Public AphdDiNo As String '#8
        'End #8

        Public AphdYrNo As String '#9
        'End #9

        Public AphdViDi As String '#10
        'End #10

        Public AphdViVe As String '#11
        'End #11

        Public AphdViInv As String '#12
        'End #12

        Public AphdVeAddrNo As String '#13
        'End #13

        Public AphdDateEnt As Date '#14
        'End #14

        Public AphdDatePaid As Date '#15
        'End #15

        Public AphdInvDate As Date '#16
        'End #16

        Public AphdBatch As Integer '#17
        'End #17

        Public AphdAddtlDesc As String '#18
        'End #18

        Public AphdHoldFlag As String '#19
        'End #19

        Public AphdMileageFlag As String '#20
        'End #20

        Public AphdRfuFlags As String '#21
        'End #21

        Public AphdLocalUse As String '#22
        'End #22

        Public AphdAuditDate As Date  '#23
        'End #23

        Public AphdAuditId As String  '#24
        'End #24

        Public AphdAuditTime As Integer '#25
        'End #25

        Public AphdSeparateCheckFlag As String '#26
        'End #26

        Public AphdDiscountPct As Double  '#26
        'End #26

        Public AphdPaymentDueDate As Date '#27

        '(org. APND-XDD)
        Public AphdXDdStatus As String '#28

        ''' <summary>
        ''' These three XDd audit fields follow the same ID, date and time pattern as the header
        ''' audit fields #23 to #25.
        ''' </summary>
        Public AphdXDdAuditId As String '#29

        Public AphdXDdAuditDate As Date '#30

        Public AphdXDdAuditTime As Integer  '#31

        Public AphdRfu As String '#32


        ''' <summary>
        ''' These shared instances exist only so Marshal.SizeOf has a value of each layout type to
        ''' measure; nothing shown here writes to them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' [VS.NET] Required to permit an array of D_AP_HEADERS
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' A Visual Basic structure cannot declare a parameterless constructor, so this
            ' overload is the only place Tag and ExtraData get created. Default instances, such as
            ' new array elements, have both set to Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns size of the structure (retained for use by some Base related functions)
        ''' </summary>
        ''' <param name="DataFormatString">Datafile type.  "QDBI" returns the size of the QDBI
        ''' structure, any other value the size of the MPE structure.</param>
        ''' <returns>Returns size of the structure</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before it is compared with "QDBI". Any other
            ' value, including Nothing, which Visual Basic compares as an empty string, falls
            ' through to the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_AP_HEADER.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>" & _
                                                   "D_AP_HEADER.  message>" & ex.Message.ToString & _
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    'MPE always used the Header format to determine the size
                    'of the record!
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & _
                          ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>" & _
                    "D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

#End Region


    End Structure
#End Region

End Class
