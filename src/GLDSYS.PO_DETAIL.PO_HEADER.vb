' Defines fixed-width text record layouts for purchase order detail lines, and record widths for
' purchase order headers. Conversion between a structure and a flat string goes through unmanaged
' memory. Each nested layout in PO_DETAIL holds its fields as fixed-length character arrays:
' AsString copies the marshaled bytes out as one character per byte, and FromString pads a string
' to the record width, copies it as ANSI into unmanaged memory and reads a structure back. GetSize
' on PO_HEADER picks a record width by data format name by measuring the shared sQDBIInt or sHPInt
' instance. Every conversion that fails shows a message box and then rethrows the failure wrapped
' in an ApplicationException carrying the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

    Partial Structure PO_DETAIL
        Implements IMasterfileRetriever

        'master < pobon >
        'temp < poboeb >
        'header < poboh >
        'header temp < poboht >
        'public constants for size of each array for master and header
        'record type  = A (0) (1)
        'record status = M (2) (3)
        'purchase order number
        'transaction line number
        'account class
        'dollar amount
        'stat pay this invoice
        'parking
        'use this only to get size of array
        Private Structure HPStruct
            ''' <summary>
            ''' Each field is a fixed-length array whose SizeConst sets its width in the record, and
            ''' the declaration order is the order of the fields in the marshaled string; the widths
            ''' here add up to 62 (4+40+15+2+1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PodxAtLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend PodxAtAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend PodxAtAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PodxAtStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PodxAtOvTrans() As Char


            Friend Function AsString() As String
                Try

                    Dim len As Integer
                    ' The length comes from the marshaled layout rather than from the arrays'
                    ' current lengths, so the string has the record's width.
                    len = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    ' The inner Finally frees the unmanaged buffer even when marshaling or the
                    ' copy throws, before the outer handler reports the error.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The string has one character per byte, so field offsets in the string match
                    ' the byte offsets of the layout.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    Dim errMessage As String = "Error in Internal AsString.  Class>GLDSYS and structure>PO_DETAIL."
                    ' The message box blocks until dismissed, and the same text is then thrown, so
                    ' the caller receives an ApplicationException rather than the original
                    ' exception type.
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shorter input is padded with spaces to the full record width, because PtrToStructure
            ''' reads that many bytes from the ANSI copy of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim len As Integer
                    Dim myobj As Object
                    len = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    ' PtrToStructure reads only the record width from the buffer, so characters
                    ' beyond it are ignored; a 70-character string fed to this 62-wide layout
                    ' keeps its first 62 characters.
                    myobj = Marshal.PtrToStructure(ptr, Me.GetType())


                    ' The boxed result is unboxed into a new value, so the instance FromString is
                    ' called on is left unchanged and only its type and size are used.
                    Dim retVal As HPStruct = myobj
                    Marshal.FreeHGlobal(ptr)

                    Return retVal
                Catch ex As Exception
                    Dim errMessage As String = "Error in Internal FromString.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try
                    ' The width for the Nothing case is measured from the shared sHPInt instance,
                    ' so a missing array yields a blank record of that width.
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), len)

                    Dim sbString As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr turns each byte into one character, keeping the string length equal
                        ' to the byte count.
                        sbString.Append(Chr(b))
                    Next

                    Return sbString.ToString()
                Catch ex As Exception
                    Dim errMessage As String = "Error in ByteArrayToString.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function ' ByteArrayToString


            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' GetBytes from UnicodeEncoding writes two bytes per character, so a
                    ' 62-character string becomes 124 bytes, unlike the one byte per character
                    ' that ByteArrayToString reads.
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    Dim errMessage As String = "Error in StringToByteArray.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' StringToByteArray


        End Structure

        'use this only to get size of array
        Private Structure QDBIStruct
            ''' <summary>
            ''' Same field order as HPStruct but with wider account class and amount fields, for 73
            ''' characters in all (4+50+16+2+1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PodxAtLine() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PodxAtAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PodxAtAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PodxAtStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PodxAtOvTrans() As Char


            Friend Function AsString() As String
                Try

                    Dim len As Integer
                    len = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        ' As in HPStruct, the buffer holds exactly the marshaled size of this
                        ' wider layout.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    Dim errMessage As String = "Error in Internal AsString.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim len As Integer
                    Dim myobj As Object
                    len = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    ' The first 4 characters become PodxAtLine, the next 50 PodxAtAcctclass, then
                    ' 16, 2 and 1 for the remaining fields, matching the offsets AsString writes.
                    myobj = Marshal.PtrToStructure(ptr, Me.GetType())


                    Dim retVal As QDBIStruct = myobj
                    Marshal.FreeHGlobal(ptr)

                    Return retVal
                Catch ex As Exception
                    Dim errMessage As String = "Error in Internal FromString.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try
                    ' Here the blank fallback width is measured from sQDBIInt instead of sHPInt.
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), len)

                    Dim sbString As New StringBuilder
                    For Each b As Byte In byteArray
                        sbString.Append(Chr(b))
                    Next

                    Return sbString.ToString()
                Catch ex As Exception
                    Dim errMessage As String = "Error in ByteArrayToString.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function ' ByteArrayToString


            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    Dim errMessage As String = "Error in StringToByteArray.  Class>GLDSYS and structure>PO_DETAIL."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' StringToByteArray


        End Structure


    End Structure


    Partial Structure PO_HEADER
        Implements IMasterfileRetriever

        'master < pobox >
        'temp < poboex >

        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' sHPInt and sQDBIInt are only passed to Marshal.SizeOf here, so only their layout
        ''' matters, not their contents.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes a
        ''' string it ignores; it creates Tag and ExtraData, which otherwise stay Nothing in a
        ''' default PO_HEADER.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retVal As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' layout. Any other value, including Nothing or an empty string, gets the HP
            ' record width.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Each branch measures in its own Try so the error text names which layout
                    ' failed.
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    Dim errMessage As String = "Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_HEADER."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    Dim errMessage As String = "Error in GetSizeMPE.  Class>GLDSYS and structure>PO_HEADER."
                    MsgBox(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException(errMessage & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' Callers always get one of the two layout widths, because no third format is
            ' recognised.
            Return retVal
        End Function


        ''' <summary>
        ''' Set to a fresh Object by the string constructor and left Nothing otherwise.
        ''' </summary>
        Public Tag As Object
        '< pohlen >
        'length of record

        'total record length

        '< pohdist >

        '< pohtype >
        '< pohdate >
        'date record returned

        '< pohsampl >
        'sample page
        '< pohrfu >
        '< pohauddt >
        'date created at header
        '< pohatilen >
        'length of transaction
        '< pohatimax >
        'max # of transactions

        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this structure sets IsDirty, so it stays False until a caller changes it.
        ''' </summary>
        Public IsDirty As Boolean

        'header length
        Public PohxHeaderLen As Integer
        Public PohxDist As String       'po distribution code= not used
        Public PohxYear As String
        'Bltin.empno = current year and month (use curDate)
        Public PohxNo As String         'new PO #
        Public PohxDateEnt As Date      'cur date
        Public PohxDatePaid As Date     'not used
        Public PohxDate As Date         'cur date
        Public PohxVeNo As String
        Public PohxApprovedFlag As String
        Public PohxEcommerceFlag As String
        Public PohxDesc As String
        Public PohxReqNo As String
        Public PohxVeAddrNo As String
        Public PohxType As String
        Public PohxAuditDate As Date
        Public PohxAuditId As String
        Public PohxAuditTime As Integer
        Public PohxRfu As String


#Region "rest of file"

        'transaction line length
        Public PohxAtiLen As Integer
        'transaction max number
        Public PohxAtiMax As Integer


#End Region


    End Structure


End Class
