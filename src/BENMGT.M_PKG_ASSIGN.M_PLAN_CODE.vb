#If _MYTYPE <> "Web" Then
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text

Partial Public Class BENMGT


    Partial Public Structure M_PKG_ASSIGN : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region " Master File Structure "

#Region " Oracle DB Structure of Master File "


#End Region


#Region " Host file Structure of Master File "
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Converts from Host data file format
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Marshalling copies the string as single-byte ANSI text, and PtrToStructure then
                ' reads a full record from that buffer, so a shorter string is first padded with
                ' spaces to the record length.
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim i As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim z As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType), LorroZo.Databases.BENMGT.M_PKG_ASSIGN.HPStruct)
                    ' PtrToStructure has already copied the bytes into z, so the unmanaged
                    ' buffer can be freed before returning.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return z
                Catch exc As Exception

                    ' MsgBox waits for the user to dismiss it before the exception is raised.
                    ' The whole file is compiled only when _MYTYPE is not Web.
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    ' Callers always receive an ApplicationException. The original message and
                    ' stack trace survive only as text inside its message.
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Helper function to pass host data file string to structure
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim strLen As Integer

                Try
                    strLen = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A missing byte array yields a blank record: one space for each byte of
                    ' the record size.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), strLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        ' Each byte becomes exactly one character, so the string length equals
                        ' the byte count.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If

                Catch exc As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Converts string to a byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16, two bytes per character. For example, 81
                    ' characters become 162 bytes, unlike the one-byte-per-character text
                    ' ByteArrayToString produces.
                    Dim enc As Text.UnicodeEncoding = New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch exc As Exception

                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Field order and sizeconst values set the byte offsets of the host record. Reordering
        ''' or resizing a field moves every later field in the file.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each Char marshals as one byte under the default ANSI layout, so the record is
            ''' 81 bytes: 3+2+2+50+8+8+8. BpaDiNo is at offsets 0-2, BpaAuditId at 73-80.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend BpaDiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend BpaSsNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend BpaPackage() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Friend BpaRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend BpaAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend BpaAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend BpaAuditId() As Char

            ''' <summary>
            ''' Converts to Host data file format
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Dim strLen As Integer

                Try
                    ' The record length is taken from the layout rather than a constant, so it
                    ' follows any change to the field attributes.
                    strLen = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strLen)
                    Try
                        ' Each array field must hold exactly its declared count of characters, or
                        ' StructureToPtr throws.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes must be copied out before FreeHGlobal releases the block.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, strLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Returned text has one character per record byte, so it can be passed
                    ' back to FromString.
                    Return ByteArrayToString(bytes)

                Catch exc As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts from Host data file format
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Unlike the host form, a string shorter than the 81 bytes of this layout is
                ' padded with blanks before marshalling.
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim i As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(size))
                    Dim z As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType), LorroZo.Databases.BENMGT.M_PKG_ASSIGN.QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return z
                Catch exc As Exception

                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Helper function to pass host data file string to structure
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim strLen As Integer

                Try
                    strLen = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing byte array gives a string of spaces as long as the QDBI
                        ' record.
                        Return New String(Space(1), strLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If

                Catch exc As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            '''Converts string to a byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch exc As Exception

                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)

                End Try
            End Function
        End Structure
#End Region


#End Region

    End Structure

    Partial Public Structure M_PLAN_CODE : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Master File Structure "

#Region " SQL Server DB Structure of Master File "



        ''' <summary>For any additional data specific to user process, not found in the master file structure.</summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is Nothing on a default instance. Only the constructor taking a string
        ''' creates the dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Nothing here sets or clears IsDirty. Its meaning depends on the code that assigns
        ''' it.
        ''' </summary>
        Public IsDirty As Boolean

        ' Key -- BpcDist, BpcPlan
        Public BpcDist As String   '	BpcDist            CHAR  2
        ''' <summary>
        ''' Together with BpcDist this forms the record key. In the host record it is 4
        ''' characters.
        ''' </summary>
        Public BpcPlan As String   '	BpcPlan            CHAR  4

        Public BpcName As String   '   BpcName              CHAR 24
        Public BpcNameAbbr As String   '   BpcNameAbbr          CHAR  6
        Public BpcPayeeName As String   '   BpcPayeeName         CHAR 24
        Public BpcAddr1 As String   '   BpcAddr1             CHAR 24
        Public BpcAddr2 As String   '   BpcAddr2             CHAR 24
        Public BpcAddr3 As String   '   BpcAddr3             CHAR 24
        Public BpcCity As String   '   BpcCity              CHAR 18
        Public BpcState As String   '   BpcState             CHAR  2
        Public BpcZipCode As String   '   BpcZipCode           CHAR 10
        ''' <summary>
        ''' The host record holds the date fields as 8-character text. The in-memory form keeps
        ''' them as DateTime.
        ''' </summary>
        Public BpcDateStart As DateTime   '	BpcDateStart         CHAR  8
        Public BpcDateEnd As DateTime   '	BpcDateEnd           CHAR  8
        Public BpcSection125 As String   '	BpcSection125        CHAR  1
        Public BpcPlanType As String   '	BpcPlanType          CHAR  1
        Public BpcRfuFlag3 As String   '       BpcRfuFlag3          CHAR  1
        Public BpcRfuFlag4 As String   '       BpcRfuFlag4          CHAR  1
        Public BpcAuditDate As DateTime   '	BpcAuditDate         CHAR  8
        ''' <summary>
        ''' Audit time is 8 characters in the host record but an Integer in memory.
        ''' </summary>
        Public BpcAuditTime As Integer   '	BpcAuditTime         CHAR  8
        Public BpcAuditId As String   '	BpcAuditId           CHAR  8
        Public BpcDftLevel As String   '	BpcDftLevel          CHAR  1
        Public BpcVeDist As String   '	BpcVeDist            CHAR  2
        Public BpcVeNo As String   '	BpcVeNo              CHAR  4
        Public BpcVdNo As String   '	BpcVdNo              CHAR  4
        Public BpcBillingBasis As String   '	BpcBillingBasis      CHAR  1
        Public BpcMinBenefit As Integer   '	BpcMinBenefit        NUMBER  4  0
        Public BpcMaxBenefit As Integer   '	BpcMaxBenefit        NUMBER  4  0
        ''' <summary>
        ''' Unlike the other NUMBER fields, this one is held as a String.
        ''' </summary>
        Public BpcMaxBenMulti As String   '	BpcMaxBenMulti       NUMBER  4  0
        Public BpcIncrement As Integer   '	BpcIncrement         NUMBER  4  0
        Public BpcRfu As String   '	BpcRfu           VARCHAR2  40
        '	BPC_KEY		   BPC_DIST_NO, BPC_PLAN_NO    

        ''' <summary>
        ''' The argument is ignored. Its purpose is to give the structure a constructor that
        ''' also creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Resetting Me first clears every field to its default before the two reference
            ' fields are created.
            MyClass.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#End Region


#Region " Host file Structure of Master File "

        ''' <summary>
        ''' Returns the size of the master file record in the given data format
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
            ' also selects the database layout. Every other value, including an empty string or
            ' Nothing, returns the host layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size of the layout, which counts one
                    ' byte per character field here.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exc As Exception
                    ' Errors are shown to the user and then rethrown wrapped in an
                    ' ApplicationException.
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_PLAN_CODE.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

#Region " ------ Constructors " ' (keep this region at the end of the structure)



#End Region

#End Region

    End Structure

End Class
#End If
