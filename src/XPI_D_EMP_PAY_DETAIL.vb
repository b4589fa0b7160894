Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure XPI_D_EMP_PAY_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ' This class is not deployable actually that is why it is not really matched
        ' to the original structure, however, we put the original structure here for
        ' the sake of documentation.

        '        PIET-KEY.
        '           07 PIET-DI-SSN                 PIC X(10).
        '           07 FILLER  REDEFINES PIET-DI-SSN.
        '              09 PIET-SSN0                PIC XXX.
        '              09 PIET-SSN                 PIC XX.
        '           07 PIET-DI-NO                  PIC 9(5)   COMP.
        '           07 PIET-YR-NO                  PIC 9(2).
        '           07 PIET-ID                     PIC X(11).
        '           07 FILLER  REDEFINES PIET-ID.
        '              09 PIET-SSN02               PIC XXX.
        '              09 PIET-SSN2                PIC XX.
        '              09 PIET-SEQ                 PIC X.
        '              09 PIET-SEQ-NO REDEFINES PIET-SEQ
        '                                          PIC 9.
        '              09 PIET-JOB-NO              PIC X.
        '              09 FILLER  REDEFINES PIET-JOB-NO
        '                                          PIC 9.
        '              09 PIET-PAY-TYPE            PIC XXX.
        '              09 FILLER  REDEFINES PIET-PAY-TYPE.
        '                 11 PIET-PAY-TYPE2        PIC XX.
        '                 11 FILLER                PIC X.
        '           07 PIET-PAY-RATE               PIC S9(7)V99  COMP-3.
        '           07 PIET-PCT-WORKED             PIC S999V99  COMP-3.
        '           07 PIET-RET-CODE               PIC X.
        '           07 PIET-RET-OV-CODE            PIC X.
        '           07 PIET-CONT-CODE              PIC XX.
        '           07 FILLER  REDEFINES PIET-CONT-CODE.
        '              09 PIET-CONT-CODE2          PIC X.
        '              09 PIET-SP-CODE             PIC X.
        '           07 PIET-PAY-FREQ               PIC X.
        '   03 PIET-(PAY) DED NO.
        '           07 PIET-ASSIGN-DATE            PIC S9(7)     COMP-3.
        '           07 PIET-FUND                   PIC XXXX.
        '           07 PIET-OBJECT                 PIC XXXX.
        '           07 PIET-PROGRAM                PIC X(6).
        '           07 PIET-LOCATION               PIC XXX.
        '           07 PIET-ADJ-TABLE OCCURS 2 TIMES
        '                             INDEXED     BY PIET-X, PIET-XS.
        '              09 PIET-ADJ-PAY-CODE        PIC X.
        '              09 PIET-ADJ-UNITS           PIC S9999V99  COMP-3.
        '              09 PIET-ADJ-AMOUNT          PIC S9999999V99  COMP-3.
        '   03 PIET-NEON-EXT
        '           07 PIET-GROSS                  PIC S9(9)V99  COMP-3.
        '           07 PIET-PRIME-JOB              PIC X.
        '           07 PIET-UIC-CODE               PIC X(3).
        '           07 PIET-MEMBER-CODE            PIC X.
        '           07 PIET-PSEUDO-CODE            PIC X.
        '           07 PIET-ACCTCLASS              PIC X.
        '           07 PIET-POSIT-NO               PIC X(4).
        '           07 PIET-PSEUDO-ERR-FLAG        PIC X.
        '           07 PIET-POSITION-ERR-FLAG      PIC X.
        '           07 PIET-MISC-FLAG              PIC X(X).
        '           07 PIET-SUMDEF-AMT             PIC S9(3)V99 COMP-3.
        '           07 PIET-BEN-AMT  OCCURS 23 TIMES
        '                                          PIC S9(5)V99 COMP-3.
        '           07 PIET-RET-EARN               PIC S9(7)V99 COMP-3.
        '           07 FILLER                      PIC X(5).
        '           07 PIET-AUDIT-DATE             PIC 9(6)  COMP-3.
        '           07 PIET-AUDIT-TIME             PIC 9(8)  COMP.
        '           07 PIET-AUDIT-ID               PIC X(6).
        '           07 FILLER                      PIC X(40).

        Dim Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and the arrays are allocated only by New(dummy); a default instance of
        ''' this structure leaves them all Nothing.
        ''' </summary>
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean

        ''' <summary>
        ''' These shared instances exist only so Marshal.SizeOf can measure one raw record of each
        ''' layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' The parameter is never read; a structure cannot declare its own parameterless
        ''' constructor, so this overload is the only way to get the arrays and dictionary
        ''' allocated.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            PietAdjPayCode = New String(2) {}
            PietAdjUnits = New Double(2) {}
            PietAdjAmount = New Double(2) {}
            PietMiscFlag = New String(9) {}
            PietBenAmt = New Double(23) {}
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout; any
        ''' other value, including Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged, marshalled byte count, which can differ
                    ' from the managed size; that count is the length of one raw record.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until dismissed, and the error is then raised again
                    ' as ApplicationException, so callers still see the failure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

    End Structure

End Class
