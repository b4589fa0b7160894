' Converts one fixed-width assignment record between a flat string and the fields of
' STT_D_ASSIGNMENT, in either an HP layout or a QDBI layout. The public FromString marshals the
' raw text into HPStruct or QDBIStruct, whose fixed-size Char arrays cut the string into columns
' by position. It then turns each column back into a String and passes it to the decoding helper
' that suits that column's type. The nested AsString methods run the marshalling the other way,
' giving one character per byte. StringToObject and ObjectToString expose this through
' IMasterfileRetriever, and every failure shows a message box before it is rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices



Partial Public Class PERPAY

    Partial Public Structure STT_D_ASSIGNMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' One HP-format record is laid out as consecutive fixed-size Char arrays, so marshalling
        ''' can split a flat string into columns purely by offset. At one byte per character the 32
        ''' widths add up to 142 (2+1+9+8+2+1+9+2+2+1+9+2+8+2+2+2+4+28+8+6+2+2+2+2+4+1+1+1+7+4+4+4).
        ''' Changing any SizeConst moves every later column and changes the record width that
        ''' FromString pads to.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The arrays are Friend so the outer structure's FromString can read them after
            ''' marshalling. Their declaration order is the column order, because a VB Structure is
            ''' marshalled sequentially.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSsdDiNo() As Char              ''''STT-D-SCHOOL-SUBJECT-DI-NO PIC X(2) 
            '''STT-D-SCHOOL-SUBJECT-SSN.                             
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasSsdSsn0() As Char             ''''05  STT-D-SSD-SSN-0                       PIC X(01).                    
            ''' <summary>
            ''' The nine-character SSN column follows its own one-character column. FromString
            ''' decodes both with HPUnsignedNumToVar, into StasSsdSsn0 and StasSsdSsn.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend StasSsdSsn() As Char               ''' 05  STT-D-SSD-SSN                         PIC X(09).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasSsdDate() As Char              '''05  STT-D-SSD-DATE                        PIC X(08).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSubDiNo() As Char              ''' 03  STT-D-SUBJECT-DI-NO.                  PIC X(02).                    
            ''' 05  STT-D-SUBJECT-SSN.                              
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasSubSsn0() As Char             ''' 05  STT-D-SUBJECT-SSN-0                    PIC X(01).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend StasSubSsn() As Char               ''' 05  STT-D-SUBJECT-SSN-9                    PIC X(09).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSubFy() As Char              ''' 05  STT-D-SUBJECT-FY                       PIC X(02).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasTchrDiNo() As Char              ''' 05  STT-D-TCHR-DI-NO.                               PIC X(02).                    
            ''' 05  STT-D-TCHR-SSN.                              
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasTchrSsn0() As Char             ''' 03  STT-D-TCHR-SSN-0                       PIC X(01).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend StasTchrSsn() As Char               ''' 03  STT-D-TCHR-SSN-9                       PIC X(09).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasTchrFy() As Char              ''' 03  STT-D-TCHR-FY                          PIC X(02).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAssignDate() As Char           ''' 05  STT-D-ASSIGN-DATE.                     PIC X(08).                    
            ''' 05  STT-D-ASSIGN-YR-NO.                             
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasDiNo() As Char              ''' 07  STT-D-ASSIGN-DI-NO                    PIC X(02).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasYrNo() As Char              ''' 03  STT-D-ASSIGN-YR-NO                     PIC X(02).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSeq() As Char              '''03  STT-D-ASSIGN-SEQ                       PIC X(02).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasSchoolCode() As Char       '''03  STT-D-ASSIGN-SCHOOL-CODE               PIC X(04).                    
            ''' <summary>
            ''' The teacher name is the widest column, at 28 characters. HPStrToVBStr receives all
            ''' of them, so any trimming of trailing padding is done by that helper.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=28)> Friend StasTeacherName() As Char     '''03  STT-D-ASSIGN-TEACHER-NAME             PIC X(28).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasSubjectGrade() As Char      '''03  STT-D-ASSIGN-SUBJECT-GRADE             PIC X(08).                    
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend StasPseudo() As Char           '''03  STT-D-ASSIGN-PSEUDO     X(06)       
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSatDiNo() As Char           '''05     STAS-SAT-DI-NO                   PIC X(02)       
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSatType() As Char           '''05     STAS-SAT-TYPE                    PIC X(02)       
            ''' <summary>
            ''' This two-character column holds the binary COMP bytes as raw characters, so they
            ''' need not be printable. The HP branch of FromString decodes them with COMPToVar using
            ''' 1 as its second argument.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasAssignDay() As Char           '''03     STAS-ASSIGN-DAY                  PIC 99v99       COMP.     
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasAssignPeriod() As Char           '''03     STAS-ASSIGN-PERIOD               PIC X(02).     
            ''' <summary>
            ''' These four raw bytes reach COMP3ToVar with 5 and 2, which match the five digits and
            ''' two decimal places of the S999V99 picture.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasAssignRate() As Char           ''' 03     STAS-ASSIGN-RATE          PIC S999V99 COMP-3.        
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasActiveFlag() As Char           ''' 03     STAS-ACTIVE-FLAG          PIC X(01).           
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasOrigLocType() As Char           ''' 0s     STAS-ORIG-LOC-TYPE        PIC X(01).           
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasCurrLocType() As Char           ''' 05     STAS-CURR-LOC-TYPE        PIC X(01).           
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend StasRfu() As Char           ''' 03     STAS-RFU                  PIC X(07).           
            ''' <summary>
            ''' The three audit columns are four raw bytes each. FromString decodes the date with
            ''' COMPToVBDate, and the time and this id as shown in the HP branch.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasAuditId() As Char           ''' 05    STAS-AUDIT-ID.                         
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasAuditDate() As Char           ''' 05    STAS-AUDIT-DATE.                       
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasAuditTime() As Char           '''05     STAS-AUDIT-TIME                  PIC S9(08) comp 


            ''' <summary>
            ''' Marshals Me into unmanaged memory that is exactly Marshal.SizeOf(Me) bytes long,
            ''' then copies those bytes into a managed array. Each byte becomes one character, so
            ''' the returned string is as long as the marshalled record.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iSize As Integer
                    ' The size comes from the marshalled layout, meaning the SizeConst values, and
                    ' not from whatever arrays Me currently holds.
                    iSize = Marshal.SizeOf(Me)

                    ' VB array bounds are inclusive, so the upper bound is size minus one. For
                    ' example, a 142-byte record gives arr(141), which has 142 elements.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' This buffer is released in the Finally below, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' Each Char array is written as its fixed number of bytes. If an array's
                        ' length does not match its SizeConst, marshalling throws, and the Catch
                        ' below reports it.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the whole record, including any binary COMP bytes, into arr
                        ' unchanged.
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns each byte into one character. This keeps the string
                    ' the same width as the record, so FromString can read it back.
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    ' The message box shows the message and the stack trace. A new
                    ' ApplicationException with the same text is then thrown, and the original
                    ' exception is not attached as its inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me supplies only its size and type, so
            ''' the values already in the receiver do not affect the result, and the receiver itself
            ''' is not modified.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim iSize As Integer
                    ' The record width in bytes. It is used both to pad str and, through
                    ' PtrToStructure, to decide how much is read.
                    iSize = Marshal.SizeOf(Me)


                    ' The string is copied to unmanaged memory as ANSI bytes, one byte per
                    ' character. Then PtrToStructure reads the full record width from that memory,
                    ' so a shorter str is first padded with spaces to a whole 142-character record.
                    ' A character outside the current ANSI code page does not keep its original byte.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads exactly iSize bytes and splits them into the arrays in
                    ' declaration order. Characters after the record width in a longer str are
                    ' never read. For example, a 150-character string gives the same structure as
                    ' its first 142 characters.
                    Dim structObj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' Unboxes the object that PtrToStructure returned. The arrays now hold managed
                    ' copies of the column bytes.
                    Dim result As HPStruct = CType(structObj, HPStruct)
                    ' The ANSI buffer can be freed here because result holds its own copies of the
                    ' data.
                    Marshal.FreeHGlobal(ptr)

                    Return result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Turns a byte array into a string with one character per byte. For Nothing it returns
            ''' a blank record instead: as many spaces as sHPInt's marshalled size, whatever
            ''' structure's bytes were expected.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String


                Try

                    Dim iSize As Integer
                    ' The width comes from sHPInt and is used only for the Nothing case below.
                    iSize = Marshal.SizeOf(sHPInt)

                    If IsNothing(byteArray) Then
                        ' Space(1) is the one-character string " ", which converts to the space
                        ' Char that fills every position. With a width of 142 the result is 142
                        ' spaces.
                        Return New String(Space(1), iSize)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each item As Byte In byteArray
                        ' Chr returns the matching ASCII character for bytes 0 to 127. Bytes 128
                        ' to 255 go through the current code page, so high binary bytes in COMP
                        ' columns depend on that code page.
                        sb.Append(Chr(item))
                    Next

                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 little-endian with no byte-order mark,
            ''' giving two bytes per character. For example, "AB" gives the four bytes 65, 0, 66, 0.
            ''' That is twice as many bytes as the one-byte-per-character layout that AsString and
            ''' FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim Encoder As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' GetBytes throws ArgumentNullException for Nothing. The Catch below reports
                    ' it and rethrows it as an ApplicationException.
                    Return Encoder.GetBytes(str)


                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' 03     STAS-SSD-DI-NO                   PIC 999           COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend StasSsdDiNo() As Char

            ''' <summary>
            ''' 03     STAS-SSD-SSN                     PIC 999999999     COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend StasSsdSsn() As Char

            ''' <summary>
            ''' 03     STAS-SSD-DATE                    PIC 99999999      COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasSsdDate() As Char

            ''' <summary>
            ''' 03     STAS-SUBJECT-FY                  PIC 99999         COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasSubFy() As Char

            ''' <summary>
            ''' 03     STAS-TCHR-SSN                    PIC 999999999     COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend StasTchrSsn() As Char

            ''' <summary>
            ''' 03     STAS-ASSIGN-DATE                 PIC 99999999      COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAssignDate() As Char

            ''' <summary>
            ''' 03     STAS-SEQ                         PIC 99.           
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSeq() As Char

            ''' <summary>
            ''' 03     STAS-SCHOOL-CODE                 PIC XXXX.         
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasSchoolCode() As Char

            ''' <summary>
            ''' 03     STAS-TEACHER-NAME                PIC X(28).        
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=28)> Friend StasTeacherName() As Char

            ''' <summary>
            ''' 03     STAS-SUBJECT-GRADE               PIC X(08).        
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasSubjectGrade() As Char

            ''' <summary>
            ''' 03     STAS-PSEUDO                      PIC X(06)
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend StasPseudo() As Char

            ''' <summary>
            ''' 03     STAS-SAT-TYPE                    PIC XX            COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasSatType() As Char

            ''' <summary>
            ''' 03     STAS-ASSIGN-DAY                  PIC 99v99         COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend StasAssignDay() As Char

            ''' <summary>
            ''' 03     STAS-ASSIGN-PERIOD               PIC XX            COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StasAssignPeriod() As Char


            ''' <summary>
            ''' 03     STAS-ASSIGN-RATE                 PIC 999V99        COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAssignRate() As Char

            ''' <summary>
            ''' 03     STAS-ACTIVE-FLAG                 PIC X             COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasActiveFlag() As Char

            ''' <summary>
            ''' 03     STAS-ORIG-LOC-TYPE               PIC X             COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasOrigLocType() As Char

            ''' <summary>
            ''' 03     STAS-CURR-LOC-TYPE               PIC X             COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StasCurrLocType() As Char

            ''' <summary>
            ''' 03     STAS-RFU                         PIC X(7).         
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend StasRfu() As Char

            ''' <summary>
            ''' 03     STAS-AUDIT-ID                    PIC X(08).        
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAuditId() As Char

            ''' <summary>
            ''' 03     STAS-AUDIT-DATE                  PIC 9(08)      COMP.     
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAuditDate() As Char

            ''' <summary>
            ''' 03     STAS-AUDIT-TIME                  PIC S9(08)     COMP      
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StasAuditTime() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString: the QDBI layout is marshalled into
            ''' unmanaged memory, copied out, and returned with one character per byte.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)

                    ' The array holds one element per marshalled byte, because the upper bound is
                    ' the size minus one.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString returns a string of spaces sized from sHPInt for Nothing,
                    ' but arr is always allocated here, so this path just converts each byte.
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Builds a new QDBIStruct from a record string. As with HPStruct, the receiver
            ''' supplies only its size and type, and the values it holds do not matter.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    ' At one byte per character, the 22 columns declared here add up to 139
                    ' (3+9+8+4+9+8+2+4+28+8+6+2+4+2+8+1+1+1+7+8+8+8). So a shorter string is
                    ' padded with spaces to that width.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Padding only lengthens the string. A longer string is cut at the record
                    ' width only because PtrToStructure reads no more than iSize bytes.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Reading the structure and unboxing it happen in one step. The arrays receive
                    ' managed copies, so the buffer can be freed on the next line.
                    Dim result As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try
            End Function


        End Structure


        ''' <summary>
        ''' Decodes a record string into a new STT_D_ASSIGNMENT, choosing the layout from
        ''' DataFormatString. The raw text is first parsed into a nested structure, and each Char
        ''' array is then rebuilt as a String for its decoding helper. A failure inside a nested
        ''' FromString has already shown a message box and thrown. The Catch here catches that
        ''' exception and wraps it again, so one bad record produces two message boxes.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STT_D_ASSIGNMENT
            Try
                Dim result As STT_D_ASSIGNMENT = New STT_D_ASSIGNMENT
                ' Trim and UCase make the match forgiving, so " qdbi " selects the QDBI branch.
                ' Nothing, an empty string or any other text falls through to Case Else.
                Select Case UCase(Trim(DataFormatString))

                    Case "QDBI"
                        ' The parsed raw record is stored back in sQDBIInt, so that field keeps
                        ' the last QDBI record decoded through this instance. The decoded values
                        ' themselves go into result.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' The three-character QDBI district column goes to DeflateString with
                            ' a width of 2 and "0". The lines for StasSubDiNo, StasTchrDiNo,
                            ' StasDiNo and StasSatDiNo reuse the same column, so all five district
                            ' fields get the same value.
                            result.StasSsdDiNo = DeflateString(New String(.StasSsdDiNo), 2, "0")
                            ' StasSsdSsn0, StasSubSsn0 and StasTchrSsn0 are never assigned in this
                            ' branch. They keep the values that New STT_D_ASSIGNMENT gave them.
                            result.StasSsdSsn = HPUnsignedNumToVar(New String(.StasSsdSsn), Nothing)
                            result.StasSsdDate = HPUnsignedNumToVBDate(New String(.StasSsdDate))
                            result.StasSubDiNo = DeflateString(New String(.StasSsdDiNo), 2, "0")
                            ' StasSubSsn is decoded from the same StasSsdSsn column as StasSsdSsn,
                            ' while StasTchrSsn below has a column of its own.
                            result.StasSubSsn = HPUnsignedNumToVar(New String(.StasSsdSsn), Nothing)
                            ' The four-character fiscal-year column goes through QDBIYearToVBStr
                            ' with "XX" as its second argument. The same column also fills
                            ' StasTchrFy and StasYrNo further down.
                            result.StasSubFy = QDBIYearToVBStr(New String(.StasSubFy), "XX")
                            result.StasTchrDiNo = DeflateString(New String(.StasSsdDiNo), 2, "0")
                            result.StasTchrSsn = HPUnsignedNumToVar(New String(.StasTchrSsn), Nothing)
                            result.StasTchrFy = QDBIYearToVBStr(New String(.StasSubFy), "XX")
                            result.StasAssignDate = HPUnsignedNumToVBDate(New String(.StasAssignDate))
                            result.StasDiNo = DeflateString(New String(.StasSsdDiNo), 2, "0")
                            result.StasYrNo = QDBIYearToVBStr(New String(.StasSubFy), "XX")
                            ' In both layouts the text columns go through HPStrToVBStr, so any
                            ' trimming or padding rules come from that helper alone.
                            result.StasSeq = HPStrToVBStr(New String(.StasSeq))
                            result.StasSchoolCode = HPStrToVBStr(New String(.StasSchoolCode))
                            result.StasTeacherName = HPStrToVBStr(New String(.StasTeacherName))
                            result.StasSubjectGrade = HPStrToVBStr(New String(.StasSubjectGrade))
                            result.StasPseudo = HPStrToVBStr(New String(.StasPseudo))
                            result.StasSatDiNo = DeflateString(New String(.StasSsdDiNo), 2, "0")
                            result.StasSatType = HPStrToVBStr(New String(.StasSatType))
                            ' In this layout the day column is four characters wide and is decoded
                            ' with HPSignedNumToVar at scale 1. The HP branch reads a two-byte
                            ' column with COMPToVar instead.
                            result.StasAssignDay = HPSignedNumToVar(New String(.StasAssignDay), 1)
                            result.StasAssignPeriod = HPStrToVBStr(New String(.StasAssignPeriod))
                            result.StasAssignRate = Convert.ToDouble(QDBISignedNumToVar(New String(.StasAssignRate), 2))
                            result.StasActiveFlag = HPStrToVBStr(New String(.StasActiveFlag))
                            result.StasOrigLocType = HPStrToVBStr(New String(.StasOrigLocType))
                            result.StasCurrLocType = HPStrToVBStr(New String(.StasCurrLocType))
                            result.StasRfu = HPStrToVBStr(New String(.StasRfu))
                            result.StasAuditId = HPStrToVBStr(New String(.StasAuditId))
                            ' In QDBI the audit date and time are eight-character columns handled
                            ' by the HP unsigned helpers. The HP branch uses the COMP helpers on
                            ' four raw bytes.
                            result.StasAuditDate = HPUnsignedNumToVBDate(New String(.StasAuditDate))
                            result.StasAuditTime = HPUnsignedNumToVar(New String(.StasAuditTime), Nothing)
                        End With
                    ' Any format other than QDBI is read as the 142-character HP layout. Here each
                    ' column fills the result field of the same name, one to one.
                    Case Else
                        ' As in the QDBI branch, the raw record is kept in sHPInt as a side effect
                        ' of decoding.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            result.StasSsdDiNo = HPStrToVBStr(New String(.StasSsdDiNo))
                            ' The one-character SSN-0 columns are decoded as unsigned numbers,
                            ' just like the nine-character SSN columns beside them.
                            result.StasSsdSsn0 = HPUnsignedNumToVar(New String(.StasSsdSsn0), Nothing)
                            result.StasSsdSsn = HPUnsignedNumToVar(New String(.StasSsdSsn), Nothing)
                            result.StasSsdDate = HPUnsignedNumToVBDate(New String(.StasSsdDate))
                            result.StasSubDiNo = HPStrToVBStr(New String(.StasSubDiNo))
                            result.StasSubSsn0 = HPUnsignedNumToVar(New String(.StasSubSsn0), Nothing)
                            result.StasSubSsn = HPUnsignedNumToVar(New String(.StasSubSsn), Nothing)
                            result.StasSubFy = HPStrToVBStr(New String(.StasSubFy))
                            result.StasTchrDiNo = HPStrToVBStr(New String(.StasTchrDiNo))
                            result.StasTchrSsn0 = HPUnsignedNumToVar(New String(.StasTchrSsn0), Nothing)
                            result.StasTchrSsn = HPUnsignedNumToVar(New String(.StasTchrSsn), Nothing)
                            result.StasTchrFy = HPStrToVBStr(New String(.StasTchrFy))
                            result.StasAssignDate = HPUnsignedNumToVBDate(New String(.StasAssignDate))
                            result.StasDiNo = HPStrToVBStr(New String(.StasDiNo))
                            result.StasYrNo = HPStrToVBStr(New String(.StasYrNo))
                            result.StasSeq = HPStrToVBStr(New String(.StasSeq))
                            result.StasSchoolCode = HPStrToVBStr(New String(.StasSchoolCode))
                            result.StasTeacherName = HPStrToVBStr(New String(.StasTeacherName))
                            result.StasSubjectGrade = HPStrToVBStr(New String(.StasSubjectGrade))
                            result.StasPseudo = HPStrToVBStr(New String(.StasPseudo))
                            result.StasSatDiNo = HPStrToVBStr(New String(.StasSatDiNo))
                            result.StasSatType = HPStrToVBStr(New String(.StasSatType))
                            ' The two raw bytes of the day column are decoded as binary with 1 as
                            ' the second argument. Changing that argument changes how the stored
                            ' integer is scaled.
                            result.StasAssignDay = COMPToVar(New String(.StasAssignDay), 1)
                            result.StasAssignPeriod = HPStrToVBStr(New String(.StasAssignPeriod))
                            ' The arguments 5 and 2 give the total number of packed digits and the
                            ' number of those after the decimal point.
                            result.StasAssignRate = COMP3ToVar(New String(.StasAssignRate), 5, 2)
                            result.StasActiveFlag = HPStrToVBStr(New String(.StasActiveFlag))
                            result.StasOrigLocType = HPStrToVBStr(New String(.StasOrigLocType))
                            result.StasCurrLocType = HPStrToVBStr(New String(.StasCurrLocType))
                            result.StasRfu = HPStrToVBStr(New String(.StasRfu))
                            result.StasAuditId = HPStrToVBStr(New String(.StasAuditId))
                            ' The audit date and time are four-byte binary columns, decoded by the
                            ' COMP helpers rather than the HP unsigned-number helpers.
                            result.StasAuditDate = COMPToVBDate(New String(.StasAuditDate))
                            ' Nothing is passed as the scale argument here, where the day column
                            ' above passes 1.
                            result.StasAuditTime = COMPToVar(New String(.StasAuditTime), Nothing)
                        End With
                End Select
                ' The only change to the receiver is the nested record field replaced above; every
                ' decoded value lives in result.
                Return result
            Catch ex As Exception
                ' Shows a second message box for failures already reported by a nested FromString,
                ' then wraps the message again. The text the caller sees therefore nests both
                ' messages and stack traces.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is ignored: this serializes the instance it is called on through
        ''' AsString(DataFormatString). To serialize another record, call this method on that
        ''' record.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new STT_D_ASSIGNMENT boxed as IMasterfileRetriever, so callers cast it back to
        ''' read its fields. The receiver acts only as a parser, apart from its sHPInt or sQDBIInt
        ''' field being replaced.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
