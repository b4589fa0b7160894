' Converts a fixed-width job code master record between a 238-character string and a structure of
' fixed-size character fields. AsString marshals the structure into unmanaged memory, copies the
' bytes out and turns each byte into one character. FromString pads the incoming string, copies it
' into unmanaged ANSI memory and reads a new structure back from it. The MarshalAs size constants
' and the field order set where each value sits in the record string. Each of the four methods
' shows a message box on failure and then throws an ApplicationException that carries the message
' and stack trace as text.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANOR.Utility
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Structure M_JOB_CODE         'master file
Implements IMasterfileRetriever


        ''' <summary>
        ''' Sequential layout with the ANSI charset marshals each Char as one byte, in declaration
        ''' order. Every field is a byte-sized array, so there is no padding between fields, and the
        ''' widths add up to 238.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets start at 0. Dist covers 0-1, Code 2-7, Name 8-37, NameAbbr 38-45 and
            ''' Category 46-47, so the requirement segment begins at offset 48.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Category() As Char
            'Requirement segment: 1
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_1() As Char
            ''' <summary>
            ''' ReqCredential_1 to _3 take offsets 48-71, and the three ReqSkill fields that follow
            ''' take 72-83.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReqCredential_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSkill_3() As Char
            ''' <summary>
            ''' The ReqExperience, ReqExpYears and ReqDegree groups are two characters each and fill
            ''' offsets 84-101.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExperience_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqExpYears_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqDegree_3() As Char
            ''' <summary>
            ''' The subject, test and test score groups have six entries while the others have
            ''' three. Subjects fill 102-125, ProgGrad 126-137, tests 138-161 and test scores
            ''' 162-173.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqSubject_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqProgGrad_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ReqTest_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ReqTestScore_6() As Char
            ''' <summary>
            ''' There are 27 single-character fields from here through ReqTs_6, filling offsets
            ''' 174-200.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqCr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSk_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqEx_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqDt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqSu_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqPg_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqTs_6() As Char
            'Reporting not filed
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ReqRf() As Char
            ''' <summary>
            ''' ReqRf sits at offset 201, and this 12-character field takes 202-213.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend ReqRfu() As Char
            ''' <summary>
            ''' Eeo1 and Eeo2 fill offsets 214-225.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Eeo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend Eeo2() As Char
            ''' <summary>
            ''' The three audit fields are four characters each at offsets 226-237, which end the
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Produces one character per marshaled byte, 238 for this layout, so positions in the
            ''' text match the field offsets above.
            ''' </summary>
            Friend Function AsString() As String
                'Define the structure and Fill it with all data

                Dim byteArr() As Byte
                Dim structSize As Integer
                Dim ptr As IntPtr

                Try
                    structSize = Marshal.SizeOf(Me)								            'Get fixed length size of structure data

                    ' This gives the same size as structSize, so the array has indices 0 to 237
                    ' and takes the whole block in one copy.
                    ReDim byteArr(0 To (Marshal.SizeOf(Me) - 1))				            'Resize the byte array to be the correct size of the fixed length structure

                    ' This memory is unmanaged, and the Finally below releases it even when
                    ' marshaling throws.
                    ptr = Marshal.AllocHGlobal(structSize)					                'Allocate the memory for the process length 'Me' structure

                    Try
                        ' Writes each Char array as ANSI bytes at its offset. An array whose
                        ' length differs from its SizeConst makes this call throw, and the outer
                        ' Catch reports it.
                        Marshal.StructureToPtr(Me, ptr, True)    				                'Set the pointer from the Structure to the physical area in memory just created above

                        ' The bytes land in byteArr in field order, so byteArr(0) is the first
                        ' character of Dist.
                        Marshal.Copy(ptr, byteArr, 0, structSize)					            'Copy from the pointer of the structure to the byte array for the size of the fixed length structure

                    Finally
                        Marshal.FreeHGlobal(ptr)									            'Free the allocated physical storage area
                    End Try

                    ' This runs after the Finally has freed the buffer, so the conversion uses
                    ' only the managed copy.
                    Return ByteArrayToString(byteArr)						                'Return the result to the caller
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, so the exception below is
                    ' raised only after the user responds.
                    MsgBox("Error in Internal AsString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as an inner exception, so callers see
                    ' its message and trace only inside this text.
                    Throw New ApplicationException("Error in Internal AsString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Returns a new structure and leaves the one it is called on unchanged, because Me
            ''' supplies only the size and type. For example, a 10-character string fills Dist, Code
            ''' and the first two characters of Name. The other 28 characters of Name and every
            ''' later field come back as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                'Define the structure and Fill it with all data

                Dim ptr As IntPtr
                Dim structSize As Integer
                Dim obj As Object
                Dim rStruct As HPStruct

                Try
                    structSize = Marshal.SizeOf(Me)							                'Get fixed length size of structure data
                    ' StringToHGlobalAnsi converts the text through the system ANSI code page into
                    ' newly allocated unmanaged memory, which must be freed after the read.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))					                'Allocate the physical memory Locator pointer for string data
                    ' Reads exactly the structure's size from the start of the buffer, so
                    ' characters past 238 are ignored. A shorter str is first padded with spaces
                    ' to a full 238-character record.
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' PtrToStructure returns a boxed value, and CType unboxes it into the typed
                    ' structure.
                    rStruct = CType(obj, HPStruct)											'Copy the physical memory to the Structure.  Also does the conversion to defined Structure object	
                    ' Freeing here does not affect rStruct, because PtrToStructure has already
                    ' copied the bytes into new managed arrays.
                    Marshal.FreeHGlobal(ptr)								                'Free the allocated physical storage area
                    Return rStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Chr maps each byte through the current ANSI code page to exactly one character, so
            ''' 238 bytes give a 238-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'Allows you to take a byte array and return the string of the converted values
                '   in the array

                Dim iSizeOfObject As Integer
                Dim str As String

                Try
                    ' The size comes from sHPInt and is used only for the Nothing case below.
                    iSizeOfObject = Marshal.SizeOf(sHPInt)  'Calc the structure size

                    ' A missing array gives a string of spaces of that size rather than an empty
                    ' string.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iSizeOfObject)
                    End If

                    str = ""

                    ' Each pass concatenates one character, producing a new string every time.
                    For Each b As Byte In byteArray
                        str = str & Chr(b).ToString
                    Next

                    Return str

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' This conversion uses UTF-16 little-endian with two bytes per character, unlike the
            ''' one-byte ANSI conversions above. A 238-character record therefore gives 476 bytes,
            ''' not a record-sized array.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Allows you to take a string and return a standard Unicode byte array

                Try
                    Dim ue As New Text.UnicodeEncoding
                    ' A Nothing input makes GetBytes throw. The Catch below shows it and rethrows
                    ' it as an ApplicationException.
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " _
                           & "Class>PERPAY" _
                           & " and structure>M_JOB_CODE" _
                           & ".  message>" & ex.Message.ToString _
                           & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

End Class
