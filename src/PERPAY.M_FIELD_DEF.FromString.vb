' Turns a flat record string into an M_FIELD_DEF value, choosing one of two input layouts by a
' format name, and exposes that parse and its reverse through IMasterfileRetriever. FromString
' first fills a layout holder (sQDBIInt or sHPInt) from the raw string. It then copies each slot
' into a freshly made record, converting text, dates and numbers with the helper functions that
' belong to that layout. StringToObject and ObjectToString let generic masterfile code call
' FromString and AsString without knowing the structure's type, as long as it passes the same
' format name both ways. Any failure during parsing is shown in a message box and rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
	
    Partial Public Structure M_FIELD_DEF
        Implements IMasterfileRetriever
		
        ''' <summary>
        ''' Builds a new record rather than changing this one, so the caller gets the parsed result
        ''' only through the return value. The only other state written is the layout holder,
        ''' sQDBIInt or sHPInt, which keeps the last parsed string's fields until the next call with
        ''' that format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_FIELD_DEF
            Try
                ' Starts from a record made by the Nothing-argument constructor. The copies below
                ' write array slots 0 through 5, so they rely on that constructor leaving each
                ' name array with at least six elements.
                Dim ThisRec As New M_FIELD_DEF(Nothing)

                ' The format name is matched without regard to case or surrounding spaces. For
                ' example " qdbi" becomes "QDBI" and takes the first branch, while every other
                ' value goes to Case Else and is parsed with the sHPInt layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' The holder's FromString cuts the raw string into its named slots. The
                        ' result is stored back in sQDBIInt, so a later call with the QDBI format
                        ' replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' DiNo is the only field this branch passes through DeflateString, with 2
                        ' as its second argument, instead of HPStrToVBStr. The other branch
                        ' converts DiNo like every other text field.
                        ThisRec.DiNo = DeflateString(sQDBIInt.DiNo, 2)
                        ' Each name group in the layout has six numbered slots, _1 to _6, copied
                        ' into the zero-based array in order, so slot _1 lands at index 0 and _6
                        ' at index 5. The R groups come first, for 2x, 4x, 6x, 8x and 10x, then
                        ' the S groups in the same order.
                        ThisRec.Fd2xNamesR(0) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_1)
                        ThisRec.Fd2xNamesR(1) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_2)
                        ThisRec.Fd2xNamesR(2) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_3)
                        ThisRec.Fd2xNamesR(3) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_4)
                        ThisRec.Fd2xNamesR(4) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_5)
                        ThisRec.Fd2xNamesR(5) = HPStrToVBStr(sQDBIInt.Fd2xNamesR_6)
                        ThisRec.Fd4xNamesR(0) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_1)
                        ThisRec.Fd4xNamesR(1) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_2)
                        ThisRec.Fd4xNamesR(2) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_3)
                        ThisRec.Fd4xNamesR(3) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_4)
                        ThisRec.Fd4xNamesR(4) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_5)
                        ThisRec.Fd4xNamesR(5) = HPStrToVBStr(sQDBIInt.Fd4xNamesR_6)
                        ThisRec.Fd6xNamesR(0) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_1)
                        ThisRec.Fd6xNamesR(1) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_2)
                        ThisRec.Fd6xNamesR(2) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_3)
                        ThisRec.Fd6xNamesR(3) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_4)
                        ThisRec.Fd6xNamesR(4) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_5)
                        ThisRec.Fd6xNamesR(5) = HPStrToVBStr(sQDBIInt.Fd6xNamesR_6)
                        ThisRec.Fd8xNamesR(0) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_1)
                        ThisRec.Fd8xNamesR(1) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_2)
                        ThisRec.Fd8xNamesR(2) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_3)
                        ThisRec.Fd8xNamesR(3) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_4)
                        ThisRec.Fd8xNamesR(4) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_5)
                        ThisRec.Fd8xNamesR(5) = HPStrToVBStr(sQDBIInt.Fd8xNamesR_6)
                        ThisRec.Fd10xNamesR(0) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_1)
                        ThisRec.Fd10xNamesR(1) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_2)
                        ThisRec.Fd10xNamesR(2) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_3)
                        ThisRec.Fd10xNamesR(3) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_4)
                        ThisRec.Fd10xNamesR(4) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_5)
                        ThisRec.Fd10xNamesR(5) = HPStrToVBStr(sQDBIInt.Fd10xNamesR_6)
                        ThisRec.Fd2xNamesS(0) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_1)
                        ThisRec.Fd2xNamesS(1) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_2)
                        ThisRec.Fd2xNamesS(2) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_3)
                        ThisRec.Fd2xNamesS(3) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_4)
                        ThisRec.Fd2xNamesS(4) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_5)
                        ThisRec.Fd2xNamesS(5) = HPStrToVBStr(sQDBIInt.Fd2xNamesS_6)
                        ThisRec.Fd4xNamesS(0) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_1)
                        ThisRec.Fd4xNamesS(1) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_2)
                        ThisRec.Fd4xNamesS(2) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_3)
                        ThisRec.Fd4xNamesS(3) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_4)
                        ThisRec.Fd4xNamesS(4) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_5)
                        ThisRec.Fd4xNamesS(5) = HPStrToVBStr(sQDBIInt.Fd4xNamesS_6)
                        ThisRec.Fd6xNamesS(0) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_1)
                        ThisRec.Fd6xNamesS(1) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_2)
                        ThisRec.Fd6xNamesS(2) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_3)
                        ThisRec.Fd6xNamesS(3) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_4)
                        ThisRec.Fd6xNamesS(4) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_5)
                        ThisRec.Fd6xNamesS(5) = HPStrToVBStr(sQDBIInt.Fd6xNamesS_6)
                        ThisRec.Fd8xNamesS(0) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_1)
                        ThisRec.Fd8xNamesS(1) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_2)
                        ThisRec.Fd8xNamesS(2) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_3)
                        ThisRec.Fd8xNamesS(3) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_4)
                        ThisRec.Fd8xNamesS(4) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_5)
                        ThisRec.Fd8xNamesS(5) = HPStrToVBStr(sQDBIInt.Fd8xNamesS_6)
                        ThisRec.Fd10xNamesS(0) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_1)
                        ThisRec.Fd10xNamesS(1) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_2)
                        ThisRec.Fd10xNamesS(2) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_3)
                        ThisRec.Fd10xNamesS(3) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_4)
                        ThisRec.Fd10xNamesS(4) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_5)
                        ThisRec.Fd10xNamesS(5) = HPStrToVBStr(sQDBIInt.Fd10xNamesS_6)
                        ' Apart from DiNo, the audit date and time are the only fields whose
                        ' conversion differs between the two layouts. Here they are read as
                        ' unsigned numbers with the HP helpers.
                        ThisRec.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ThisRec.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' CType narrows the helper's result to Integer. A value that cannot
                        ' convert or falls outside the Integer range raises an exception, which
                        ' the Catch below reports.
                        ThisRec.AuditTime = CType(HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Integer)

                    Case Else

                        ' This is the same field-by-field copy as the QDBI branch, but from the
                        ' sHPInt holder, which is likewise overwritten by parsing str.
                        sHPInt = sHPInt.FromString(str)

                        ThisRec.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        ThisRec.Fd2xNamesR(0) = HPStrToVBStr(sHPInt.Fd2xNamesR_1)
                        ThisRec.Fd2xNamesR(1) = HPStrToVBStr(sHPInt.Fd2xNamesR_2)
                        ThisRec.Fd2xNamesR(2) = HPStrToVBStr(sHPInt.Fd2xNamesR_3)
                        ThisRec.Fd2xNamesR(3) = HPStrToVBStr(sHPInt.Fd2xNamesR_4)
                        ThisRec.Fd2xNamesR(4) = HPStrToVBStr(sHPInt.Fd2xNamesR_5)
                        ThisRec.Fd2xNamesR(5) = HPStrToVBStr(sHPInt.Fd2xNamesR_6)
                        ThisRec.Fd4xNamesR(0) = HPStrToVBStr(sHPInt.Fd4xNamesR_1)
                        ThisRec.Fd4xNamesR(1) = HPStrToVBStr(sHPInt.Fd4xNamesR_2)
                        ThisRec.Fd4xNamesR(2) = HPStrToVBStr(sHPInt.Fd4xNamesR_3)
                        ThisRec.Fd4xNamesR(3) = HPStrToVBStr(sHPInt.Fd4xNamesR_4)
                        ThisRec.Fd4xNamesR(4) = HPStrToVBStr(sHPInt.Fd4xNamesR_5)
                        ThisRec.Fd4xNamesR(5) = HPStrToVBStr(sHPInt.Fd4xNamesR_6)
                        ThisRec.Fd6xNamesR(0) = HPStrToVBStr(sHPInt.Fd6xNamesR_1)
                        ThisRec.Fd6xNamesR(1) = HPStrToVBStr(sHPInt.Fd6xNamesR_2)
                        ThisRec.Fd6xNamesR(2) = HPStrToVBStr(sHPInt.Fd6xNamesR_3)
                        ThisRec.Fd6xNamesR(3) = HPStrToVBStr(sHPInt.Fd6xNamesR_4)
                        ThisRec.Fd6xNamesR(4) = HPStrToVBStr(sHPInt.Fd6xNamesR_5)
                        ThisRec.Fd6xNamesR(5) = HPStrToVBStr(sHPInt.Fd6xNamesR_6)
                        ThisRec.Fd8xNamesR(0) = HPStrToVBStr(sHPInt.Fd8xNamesR_1)
                        ThisRec.Fd8xNamesR(1) = HPStrToVBStr(sHPInt.Fd8xNamesR_2)
                        ThisRec.Fd8xNamesR(2) = HPStrToVBStr(sHPInt.Fd8xNamesR_3)
                        ThisRec.Fd8xNamesR(3) = HPStrToVBStr(sHPInt.Fd8xNamesR_4)
                        ThisRec.Fd8xNamesR(4) = HPStrToVBStr(sHPInt.Fd8xNamesR_5)
                        ThisRec.Fd8xNamesR(5) = HPStrToVBStr(sHPInt.Fd8xNamesR_6)
                        ThisRec.Fd10xNamesR(0) = HPStrToVBStr(sHPInt.Fd10xNamesR_1)
                        ThisRec.Fd10xNamesR(1) = HPStrToVBStr(sHPInt.Fd10xNamesR_2)
                        ThisRec.Fd10xNamesR(2) = HPStrToVBStr(sHPInt.Fd10xNamesR_3)
                        ThisRec.Fd10xNamesR(3) = HPStrToVBStr(sHPInt.Fd10xNamesR_4)
                        ThisRec.Fd10xNamesR(4) = HPStrToVBStr(sHPInt.Fd10xNamesR_5)
                        ThisRec.Fd10xNamesR(5) = HPStrToVBStr(sHPInt.Fd10xNamesR_6)
                        ThisRec.Fd2xNamesS(0) = HPStrToVBStr(sHPInt.Fd2xNamesS_1)
                        ThisRec.Fd2xNamesS(1) = HPStrToVBStr(sHPInt.Fd2xNamesS_2)
                        ThisRec.Fd2xNamesS(2) = HPStrToVBStr(sHPInt.Fd2xNamesS_3)
                        ThisRec.Fd2xNamesS(3) = HPStrToVBStr(sHPInt.Fd2xNamesS_4)
                        ThisRec.Fd2xNamesS(4) = HPStrToVBStr(sHPInt.Fd2xNamesS_5)
                        ThisRec.Fd2xNamesS(5) = HPStrToVBStr(sHPInt.Fd2xNamesS_6)
                        ThisRec.Fd4xNamesS(0) = HPStrToVBStr(sHPInt.Fd4xNamesS_1)
                        ThisRec.Fd4xNamesS(1) = HPStrToVBStr(sHPInt.Fd4xNamesS_2)
                        ThisRec.Fd4xNamesS(2) = HPStrToVBStr(sHPInt.Fd4xNamesS_3)
                        ThisRec.Fd4xNamesS(3) = HPStrToVBStr(sHPInt.Fd4xNamesS_4)
                        ThisRec.Fd4xNamesS(4) = HPStrToVBStr(sHPInt.Fd4xNamesS_5)
                        ThisRec.Fd4xNamesS(5) = HPStrToVBStr(sHPInt.Fd4xNamesS_6)
                        ThisRec.Fd6xNamesS(0) = HPStrToVBStr(sHPInt.Fd6xNamesS_1)
                        ThisRec.Fd6xNamesS(1) = HPStrToVBStr(sHPInt.Fd6xNamesS_2)
                        ThisRec.Fd6xNamesS(2) = HPStrToVBStr(sHPInt.Fd6xNamesS_3)
                        ThisRec.Fd6xNamesS(3) = HPStrToVBStr(sHPInt.Fd6xNamesS_4)
                        ThisRec.Fd6xNamesS(4) = HPStrToVBStr(sHPInt.Fd6xNamesS_5)
                        ThisRec.Fd6xNamesS(5) = HPStrToVBStr(sHPInt.Fd6xNamesS_6)
                        ThisRec.Fd8xNamesS(0) = HPStrToVBStr(sHPInt.Fd8xNamesS_1)
                        ThisRec.Fd8xNamesS(1) = HPStrToVBStr(sHPInt.Fd8xNamesS_2)
                        ThisRec.Fd8xNamesS(2) = HPStrToVBStr(sHPInt.Fd8xNamesS_3)
                        ThisRec.Fd8xNamesS(3) = HPStrToVBStr(sHPInt.Fd8xNamesS_4)
                        ThisRec.Fd8xNamesS(4) = HPStrToVBStr(sHPInt.Fd8xNamesS_5)
                        ThisRec.Fd8xNamesS(5) = HPStrToVBStr(sHPInt.Fd8xNamesS_6)
                        ThisRec.Fd10xNamesS(0) = HPStrToVBStr(sHPInt.Fd10xNamesS_1)
                        ThisRec.Fd10xNamesS(1) = HPStrToVBStr(sHPInt.Fd10xNamesS_2)
                        ThisRec.Fd10xNamesS(2) = HPStrToVBStr(sHPInt.Fd10xNamesS_3)
                        ThisRec.Fd10xNamesS(3) = HPStrToVBStr(sHPInt.Fd10xNamesS_4)
                        ThisRec.Fd10xNamesS(4) = HPStrToVBStr(sHPInt.Fd10xNamesS_5)
                        ThisRec.Fd10xNamesS(5) = HPStrToVBStr(sHPInt.Fd10xNamesS_6)
                        ThisRec.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' Here the date and time come through the COMP helpers instead of the
                        ' unsigned-number ones used for QDBI. The time is narrowed to Integer the
                        ' same way as in the other branch.
                        ThisRec.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        ThisRec.AuditTime = CType(COMPToVar(sHPInt.AuditTime, 0), Integer)

                End Select

                ' Assigning to the function name sets the return value. It is reached only if
                ' every conversion above succeeded, so a partly filled record is never returned.
                FromString = ThisRec

            Catch ex As Exception
                ' The same text is shown to the user before the rethrow. MsgBox waits until the
                ' box is closed, so the exception is thrown only after that.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>" + "M_FIELD_DEF" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace as text, prefixed
                ' with the class and structure names. Callers therefore see a single
                ' ApplicationException type whatever failed inside the parse.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>" + "M_FIELD_DEF" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
 
        ''' <summary>
        ''' Implements the interface's serialise step by returning this instance's AsString output
        ''' for the given format. To round-trip, the same format name must be passed to
        ''' StringToObject.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
 
        ''' <summary>
        ''' Implements the interface's parse step by delegating to FromString. The returned
        ''' structure is boxed as IMasterfileRetriever, so callers hold a copy, and changes to it do
        ''' not reach the instance this was called on.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
 
End Class
