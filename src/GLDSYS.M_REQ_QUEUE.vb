' Converts a request-queue master file record between its public field values and one fixed-width
' string, in one of two layouts chosen by the format name: QDBI, or the HP layout for any other
' name. AsString fills the matching internal record (sQDBIInt or sHPInt) one field at a time with
' padded, converted values, then returns that record's own AsString. FromString goes the other
' way: it parses through the same internal record and copies converted values into a new
' M_REQ_QUEUE. Both internal records are members of this structure, so after each call the last
' converted record stays in the instance the call was made on. ObjectToString and StringToObject
' pass the IMasterfileRetriever calls on to these two methods, and any conversion error shows a
' message box before it is rethrown.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports LorroZo
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

  Partial Public Structure M_REQ_QUEUE
          Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    'master file structure
    'Declare Public Variables

    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

      ' str is set only inside the two Try blocks, and each block either sets it or throws, so the
      ' Return at the end always has a value.
      Dim str As String

      ' The format name is trimmed and upper-cased, so "qdbi " selects the QDBI layout. Every
      ' other value, including an empty string, goes to Case Else and the HP layout.
      Select Case Trim(UCase(DataFormatString))

        Case "QDBI"

          Try

            ' Writes into this instance's own sQDBIInt, so the converted values are still there
            ' after the call. Each text field follows one pattern: a value is right-padded with
            ' spaces to the field width, and Nothing becomes that many spaces, so the converter
            ' always receives at least the width. For example, RqqeQueue "AB" goes in as "AB" plus
            ' ten spaces. PadRight never shortens a longer value, so any extra characters also
            ' reach the converter.
            With sQDBIInt
              '
              'Variables into Converted Variables
              '
              If RqqeDiQueue IsNot Nothing Then .RqqeDiQueue = QSSHPNET.InflateString(RqqeDiQueue.PadRight(3), 3, "0", False)
              ' In this layout RqqeDiQueue is three characters wide and goes through InflateString
              ' with "0". The HP branch keeps it as two plain characters. FromString reverses this
              ' with DeflateString back to two.
              If RqqeDiQueue Is Nothing Then .RqqeDiQueue = QSSHPNET.InflateString(Space(3), 3, "0", False)
              If RqqeQueue IsNot Nothing Then .RqqeQueue = QSSHPNET.VBStrToHPStr(RqqeQueue.PadRight(12), 12)
              If RqqeQueue Is Nothing Then .RqqeQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
              If RqqeName IsNot Nothing Then .RqqeName = QSSHPNET.VBStrToHPStr(RqqeName.PadRight(30), 30)
              If RqqeName Is Nothing Then .RqqeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              If RqqeNameAbbr IsNot Nothing Then .RqqeNameAbbr = QSSHPNET.VBStrToHPStr(RqqeNameAbbr.PadRight(8), 8)
              If RqqeNameAbbr Is Nothing Then .RqqeNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
              If RqqeQueueType IsNot Nothing Then .RqqeQueueType = QSSHPNET.VBStrToHPStr(RqqeQueueType.PadRight(1), 1)
              If RqqeQueueType Is Nothing Then .RqqeQueueType = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeDftNotify IsNot Nothing Then .RqqeDftNotify = QSSHPNET.VBStrToHPStr(RqqeDftNotify.PadRight(1), 1)
              If RqqeDftNotify Is Nothing Then .RqqeDftNotify = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeDftApproval IsNot Nothing Then .RqqeDftApproval = QSSHPNET.VBStrToHPStr(RqqeDftApproval.PadRight(1), 1)
              If RqqeDftApproval Is Nothing Then .RqqeDftApproval = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeAutoApproval IsNot Nothing Then .RqqeAutoApproval = QSSHPNET.VBStrToHPStr(RqqeAutoApproval.PadRight(1), 1)
              If RqqeAutoApproval Is Nothing Then .RqqeAutoApproval = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeTimeOutNotify IsNot Nothing Then .RqqeTimeOutNotify = QSSHPNET.VBStrToHPStr(RqqeTimeOutNotify.PadRight(1), 1)
              If RqqeTimeOutNotify Is Nothing Then .RqqeTimeOutNotify = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeFlagsRfu IsNot Nothing Then .RqqeFlagsRfu = QSSHPNET.VBStrToHPStr(RqqeFlagsRfu.PadRight(5), 5)
              If RqqeFlagsRfu Is Nothing Then .RqqeFlagsRfu = QSSHPNET.VBStrToHPStr(Space(5), 5)
              If RqqeTimeOutDays IsNot Nothing Then .RqqeTimeOutDays = QSSHPNET.VBStrToHPStr(RqqeTimeOutDays.PadRight(4), 4)
              If RqqeTimeOutDays Is Nothing Then .RqqeTimeOutDays = QSSHPNET.VBStrToHPStr(Space(4), 4)
              ' The QDBI record written here has no RqqeTimeOutDiUser field, so that value is not
              ' part of this layout's output.
              If RqqeTimeOutUser IsNot Nothing Then .RqqeTimeOutUser = QSSHPNET.VBStrToHPStr(RqqeTimeOutUser.PadRight(16), 16)
              If RqqeTimeOutUser Is Nothing Then .RqqeTimeOutUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
              If RqqeBuyerCode IsNot Nothing Then .RqqeBuyerCode = QSSHPNET.VBStrToHPStr(RqqeBuyerCode.PadRight(4), 4)
              If RqqeBuyerCode Is Nothing Then .RqqeBuyerCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
              If RqqeRfu IsNot Nothing Then .RqqeRfu = QSSHPNET.VBStrToHPStr(RqqeRfu.PadRight(46), 46)
              If RqqeRfu Is Nothing Then .RqqeRfu = QSSHPNET.VBStrToHPStr(Space(46), 46)
              ' Audit date and time are numeric fields, so they use the unsigned-number helpers
              ' instead of the string ones. The HP branch uses the COMP helpers, passing the same
              ' 8 and 0 arguments for the time.
              .RqqeAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RqqeAuditDate)
              .RqqeAuditTime = QSSHPNET.VarToHPUnsignedNum(RqqeAuditTime, 8, 0)
              ' The audit id is eight characters wide in this layout and four in the HP layout.
              If RqqeAuditId IsNot Nothing Then .RqqeAuditId = QSSHPNET.VBStrToHPStr(RqqeAuditId.PadRight(8), 8)
              If RqqeAuditId Is Nothing Then .RqqeAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
              '
              'Add All The Pieces
              '
              str = sQDBIInt.AsString

            End With

          Catch ex As Exception

            ' The message box blocks until it is dismissed. The error is then rethrown as an
            ' ApplicationException that carries the original message and stack trace as text only.
            ' The original exception is not attached as the inner exception, so callers see
            ' ApplicationException and not the original type.
            MsgBox("Error in public AsString.  " &
                 "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
                 "message>" & ex.Message.ToString & "<" &
                 "stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  " &
                 "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
                 "message>" & ex.Message.ToString & "<" &
                 "stacktrace>" & ex.StackTrace.ToString)

          End Try

        Case Else

          Try

            ' Uses the same padding rules as the QDBI branch, but writes into this instance's
            ' sHPInt. This layout also has a two-character RqqeTimeOutDiUser field after
            ' RqqeTimeOutDays, and it stores RqqeDiQueue as plain text instead of inflating it.
            With sHPInt
              '
              'Variables into Converted Variables
              '
              If RqqeDiQueue IsNot Nothing Then .RqqeDiQueue = QSSHPNET.VBStrToHPStr(RqqeDiQueue.PadRight(2), 2)
              If RqqeDiQueue Is Nothing Then .RqqeDiQueue = QSSHPNET.VBStrToHPStr(Space(2), 2)
              If RqqeQueue IsNot Nothing Then .RqqeQueue = QSSHPNET.VBStrToHPStr(RqqeQueue.PadRight(12), 12)
              If RqqeQueue Is Nothing Then .RqqeQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
              If RqqeName IsNot Nothing Then .RqqeName = QSSHPNET.VBStrToHPStr(RqqeName.PadRight(30), 30)
              If RqqeName Is Nothing Then .RqqeName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              If RqqeNameAbbr IsNot Nothing Then .RqqeNameAbbr = QSSHPNET.VBStrToHPStr(RqqeNameAbbr.PadRight(8), 8)
              If RqqeNameAbbr Is Nothing Then .RqqeNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
              If RqqeQueueType IsNot Nothing Then .RqqeQueueType = QSSHPNET.VBStrToHPStr(RqqeQueueType.PadRight(1), 1)
              If RqqeQueueType Is Nothing Then .RqqeQueueType = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeDftNotify IsNot Nothing Then .RqqeDftNotify = QSSHPNET.VBStrToHPStr(RqqeDftNotify.PadRight(1), 1)
              If RqqeDftNotify Is Nothing Then .RqqeDftNotify = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeDftApproval IsNot Nothing Then .RqqeDftApproval = QSSHPNET.VBStrToHPStr(RqqeDftApproval.PadRight(1), 1)
              If RqqeDftApproval Is Nothing Then .RqqeDftApproval = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeAutoApproval IsNot Nothing Then .RqqeAutoApproval = QSSHPNET.VBStrToHPStr(RqqeAutoApproval.PadRight(1), 1)
              If RqqeAutoApproval Is Nothing Then .RqqeAutoApproval = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeTimeOutNotify IsNot Nothing Then .RqqeTimeOutNotify = QSSHPNET.VBStrToHPStr(RqqeTimeOutNotify.PadRight(1), 1)
              If RqqeTimeOutNotify Is Nothing Then .RqqeTimeOutNotify = QSSHPNET.VBStrToHPStr(Space(1), 1)
              If RqqeFlagsRfu IsNot Nothing Then .RqqeFlagsRfu = QSSHPNET.VBStrToHPStr(RqqeFlagsRfu.PadRight(5), 5)
              If RqqeFlagsRfu Is Nothing Then .RqqeFlagsRfu = QSSHPNET.VBStrToHPStr(Space(5), 5)
              If RqqeTimeOutDays IsNot Nothing Then .RqqeTimeOutDays = QSSHPNET.VBStrToHPStr(RqqeTimeOutDays.PadRight(4), 4)
              If RqqeTimeOutDays Is Nothing Then .RqqeTimeOutDays = QSSHPNET.VBStrToHPStr(Space(4), 4)
              If RqqeTimeOutDiUser IsNot Nothing Then .RqqeTimeOutDiUser = QSSHPNET.VBStrToHPStr(RqqeTimeOutDiUser.PadRight(2), 2)
              If RqqeTimeOutDiUser Is Nothing Then .RqqeTimeOutDiUser = QSSHPNET.VBStrToHPStr(Space(2), 2)
              If RqqeTimeOutUser IsNot Nothing Then .RqqeTimeOutUser = QSSHPNET.VBStrToHPStr(RqqeTimeOutUser.PadRight(16), 16)
              If RqqeTimeOutUser Is Nothing Then .RqqeTimeOutUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
              If RqqeBuyerCode IsNot Nothing Then .RqqeBuyerCode = QSSHPNET.VBStrToHPStr(RqqeBuyerCode.PadRight(4), 4)
              If RqqeBuyerCode Is Nothing Then .RqqeBuyerCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
              If RqqeRfu IsNot Nothing Then .RqqeRfu = QSSHPNET.VBStrToHPStr(RqqeRfu.PadRight(46), 46)
              If RqqeRfu Is Nothing Then .RqqeRfu = QSSHPNET.VBStrToHPStr(Space(46), 46)
              ' The COMP converters are used here in place of the unsigned-number ones. FromString
              ' reads the values back with COMPToVBDate and COMPToVar.
              .RqqeAuditDate = QSSHPNET.VBDateToCOMP(RqqeAuditDate)
              .RqqeAuditTime = QSSHPNET.VarToCOMP(RqqeAuditTime, 8, 0)
              ' Four characters wide here, against eight in the QDBI branch, so the same
              ' RqqeAuditId is padded to a different width depending on the format chosen.
              If RqqeAuditId IsNot Nothing Then .RqqeAuditId = QSSHPNET.VBStrToHPStr(RqqeAuditId.PadRight(4), 4)
              If RqqeAuditId Is Nothing Then .RqqeAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
              '
              'Add All The Pieces
              '
              str = sHPInt.AsString

            End With

          Catch ex As Exception

            MsgBox("Error in public AsString.  " &
                   "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
                   "message>" & ex.Message.ToString & "<" &
                   "stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  " &
                   "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
                   "message>" & ex.Message.ToString & "<" &
                   "stacktrace>" & ex.StackTrace.ToString)

          End Try

      End Select

      Return str

    End Function

    ''' <summary>
    ''' Parses str with the internal record's FromString, which replaces this instance's sQDBIInt or
    ''' sHPInt. It then builds and returns a separate M_REQ_QUEUE from that record. The public
    ''' fields of the instance called on are never changed, and the internal records of the returned
    ''' value stay at their defaults.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_REQ_QUEUE

      Try

        Dim bf As New M_REQ_QUEUE

        Select Case Trim(UCase(DataFormatString))

          Case "QDBI"

            ' The parsed record is assigned back to sQDBIInt, because the structure's FromString
            ' returns a new value. The reads below take their data from it.
            sQDBIInt = sQDBIInt.FromString(str)
            With bf
              '
              'Variables into Converted Variables
              '
              .RqqeDiQueue = QSSHPNET.DeflateString(New String(sQDBIInt.RqqeDiQueue), 2, "0", True)
              .RqqeQueue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeQueue))
              .RqqeName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeName))
              .RqqeNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeNameAbbr))
              .RqqeQueueType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeQueueType))
              .RqqeDftNotify = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeDftNotify))
              .RqqeDftApproval = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeDftApproval))
              .RqqeAutoApproval = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeAutoApproval))
              .RqqeTimeOutNotify = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeTimeOutNotify))
              .RqqeFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeFlagsRfu))
              .RqqeTimeOutDays = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeTimeOutDays))
              .RqqeTimeOutDiUser = QSSHPNET.DeflateString(New String(sQDBIInt.RqqeDiQueue), 2, "0", True)
              .RqqeTimeOutUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeTimeOutUser))
              .RqqeBuyerCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeBuyerCode))
              .RqqeRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeRfu))
              ' Date and time are read back with the unsigned-number helpers, matching the writes
              ' in AsString's QDBI branch. The time is passed 0, the same second argument AsString
              ' gives when writing it.
              .RqqeAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqqeAuditDate))
              .RqqeAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqqeAuditTime), 0)
              .RqqeAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqqeAuditId))
            End With

          Case Else

            ' Any format other than QDBI parses through sHPInt. This layout carries its own
            ' RqqeTimeOutDiUser field, which is read back below.
            sHPInt = sHPInt.FromString(str)
            With bf
              '
              'Variables into Converted Variables
              '
              .RqqeDiQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeDiQueue))
              .RqqeQueue = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeQueue))
              .RqqeName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeName))
              .RqqeNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeNameAbbr))
              .RqqeQueueType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeQueueType))
              .RqqeDftNotify = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeDftNotify))
              .RqqeDftApproval = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeDftApproval))
              .RqqeAutoApproval = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeAutoApproval))
              .RqqeTimeOutNotify = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeTimeOutNotify))
              .RqqeFlagsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeFlagsRfu))
              .RqqeTimeOutDays = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeTimeOutDays))
              .RqqeTimeOutDiUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeTimeOutDiUser))
              .RqqeTimeOutUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeTimeOutUser))
              .RqqeBuyerCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeBuyerCode))
              .RqqeRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeRfu))
              ' The COMP readers mirror VBDateToCOMP and VarToCOMP in AsString, so a record
              ' written in the HP layout returns the same date and time.
              .RqqeAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqqeAuditDate))
              .RqqeAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.RqqeAuditTime), 0)
              .RqqeAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqqeAuditId))
            End With

        End Select

        Return bf

      Catch ex As Exception

        ' Uses the same handling as AsString: a blocking message box, then an ApplicationException
        ' whose text holds the original message and stack trace.
        MsgBox("Error in Public FromString.  " &
             "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
             "message>" & ex.Message.ToString & "<" &
             "stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  " &
             "Class>GLDSYS and structure>M_REQ_QUEUE.  " &
             "message>" & ex.Message.ToString & "<" &
             "stacktrace>" & ex.StackTrace.ToString)

      End Try

    End Function

    ''' <summary>
    ''' Serializes the instance this method is called on by calling AsString, passing the format
    ''' name through unchanged.
    ''' </summary>
    Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

      Return AsString(DataFormatString)

    End Function

    ''' <summary>
    ''' Returns the new structure produced by FromString, boxed as IMasterfileRetriever. As a side
    ''' effect, this instance's internal record is replaced by the parsed one.
    ''' </summary>
    Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

      Return FromString(str, DataFormatString)

    End Function

  End Structure

End Class
