' Holds two record types inside PERPAY. TXFICA's nested QDBIStruct is a fixed-width text record
' that AsString turns into a flat string, and FromString turns a string back into a record. Both
' go through unmanaged memory: the record is marshalled into a buffer, then each byte becomes one
' character, and a string goes back as ANSI bytes. TXFIT00 is an in-memory record of scalars and
' fixed-size tables, with a shared size lookup keyed by a format name. Its arrays exist only after
' the New(dummy) constructor runs. Every method shows a message box and then rethrows an
' ApplicationException that carries the original message and stack trace as text, so callers
' always see that exception type.
Imports LorroZo.TELTANORNetShared.GlobalVariables
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.GlobalCode
Imports System.Activator
Imports System.Collections.Generic
Imports LorroZo.TELTANORNetShared
Imports System.Reflection
Imports System.Linq
Imports System.Runtime.InteropServices
Partial Public Class PERPAY


    Partial Public Structure TXFICA
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fields are laid out in declaration order, each as a char array of its SizeConst width.
        ''' Reordering or resizing any field shifts every later column of the text and changes the
        ''' record width. The widths add up to 152, which is the width when each Char marshals as
        ''' one byte.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaEffDate As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaAuditDate As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaAuditId As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxficaComment As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaOasdiRateEe As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaOasdiRateEr As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaOasdiRateBo As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxficaOasdiGrossMax As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaMediRateEe As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaMediRateEr As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaMediRateBo As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxficaMediGrossMax As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxficaPlusMediFlag As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxficaPlusMediBase As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaPlusMediRateEe As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaPlusMediRateEr As [Char]()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxficaPlusMediRateBo As [Char]()

            ''' <summary>
            ''' Marshals this record into an unmanaged buffer and copies the buffer into a byte
            ''' array of the same size. ByteArrayToString then turns that array into text, so the
            ''' result has exactly one character per marshalled byte.
            ''' </summary>
            Friend Function AsString() As [String]
                Try
                    'setup structure size number
                    Dim structSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    'create byte array to read data from file into
                    Dim bytearray As [Byte]() = New [Byte](Marshal.SizeOf(Of QDBIStruct)(Me) - 1) {}

                    'pointer to allocated mem from unmanaged heap
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(structSize)

                    'copy structure to allocated memory
                    Try
                        ' Each field array must match its declared SizeConst length for
                        ' marshalling to succeed. A failure here is reported through the outer
                        ' Catch.
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, pointer, True)
                        'copy allocated unmanaged memory to managed byte array
                        Marshal.Copy(pointer, bytearray, 0, structSize)
                        'free up the unmanaged memory which was allocated above
                    Finally
                        ' Runs in Finally, so the buffer is released even when marshalling throws
                        ' part-way.
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    ' The string length equals structSize, for example 152 characters for a fully
                    ' populated record.
                    Return ByteArrayToString(bytearray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds a new record from text and leaves this instance unchanged. The string is
            ''' copied as one ANSI byte per character, and PtrToStructure reads structSize bytes
            ''' from it, so a shorter str is first padded with spaces to the full record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' PtrToStructure reads only the first structSize bytes, in field order. The first
                ' 8 bytes fill TxficaEffDate, the next 8 fill TxficaAuditDate, and so on. Text
                ' beyond the record width is ignored, so a 160-character string loses its last 8
                ' characters.
                Try
                    'setup structure size number
                    Dim structSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' A separate value that receives the parsed record. Me supplies only its type
                    ' and size.
                    Dim returnStruct As QDBIStruct

                    'pointer to allocated mem from unmanaged heap
                    Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                    'copy allocated unmanaged memory to the structure
                    returnStruct = DirectCast(Marshal.PtrToStructure(pointer, Me.GetType()), QDBIStruct)
                    'free up the unmanaged memory which was allocated above
                    Marshal.FreeHGlobal(pointer)

                    Return returnStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to a character with Chr, so bytes above 127 depend on the current
            ''' ANSI code page. A Nothing array yields a blank record of spaces instead of an empty
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As [Byte]()) As [String]
                Try
                    ' Size comes from the shared default instance rather than from the array, and
                    ' is used only for the Nothing case.
                    Dim structSize As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), structSize)
                    End If
                    ' An empty array leaves this as "", which is what gets returned.
                    Dim tStr As [String] = ""
                    For Each b As [Byte] In byteArray
                        tStr += Chr(b).ToString()
                    Next
                    Return tStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" gives 4 bytes. That is twice
            ''' the width of the one-byte-per-character text that ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As [Byte]()
                Try
                    Dim enc = New System.Text.UnicodeEncoding()

                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXFICA.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function


        End Structure

    End Structure

    Partial Public Structure TXFIT00
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Default instances that are passed only to Marshal.SizeOf. The result depends on the
        ''' structure layout, not on these values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

        ''' <summary>
        ''' The parameter is never read. A structure cannot declare a parameterless instance
        ''' constructor, so this overload is how the arrays get allocated. Writing New TXFIT00()
        ''' leaves every array and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New [Object]()
            ExtraData = New Dictionary(Of String, Object)()
            ' New String(29) {} has 30 elements, indices 0 to 29, matching ArraySize(29). String
            ' elements start as Nothing and Double elements start as 0.
            Txfit00MStat = New String(29) {}
            Txfit00Over = New Double(29) {}
            Txfit00NotOver = New Double(29) {}
            Txfit00TaxBase = New Double(29) {}
            Txfit00TaxPct = New Double(29) {}
            ' The Nra tables are allocated with 10 elements each, indices 0 to 9, matching their
            ' ArraySize(9).
            Txfit00NraOver = New Double(9) {}
            Txfit00NraNotOver = New Double(9) {}
            Txfit00NraTaxBase = New Double(9) {}
            Txfit00NraTaxPct = New [Object](9) {}
            ' The 20WS and 20WC groups each allocate six 30-element arrays, the same bound as the
            ' main tables.
            Txfit0020WSMStat = New String(29) {}
            Txfit0020WSOver = New Double(29) {}
            Txfit0020WSNotOver = New Double(29) {}
            Txfit0020WSTaxBase = New Double(29) {}
            Txfit0020WSTaxPct = New Double(29) {}
            Txfit0020WSWageExcd = New Double(29) {}
            Txfit0020WCMStat = New String(29) {}
            Txfit0020WCOver = New Double(29) {}
            Txfit0020WCNotOver = New Double(29) {}
            Txfit0020WCTaxBase = New Double(29) {}
            Txfit0020WCTaxPct = New Double(29) {}
            Txfit0020WCWageExcd = New Double(29) {}
        End Sub

        ''' <summary>
        ''' Only "QDBI", after trimming and upper-casing, selects the QDBI layout. Any other value,
        ''' including Nothing or an empty string, returns the HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim returnValue As Integer
            'size will vary depending on the format string passed in.
            'Create the size for each one of the diffent types of data we save (QDBI or MPE, for example)
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    returnValue = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXFIT00.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXFIT00.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The error text names this branch MPE, although it measures HPStruct.
                    returnValue = Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXFIT00.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXFIT00.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
            Return returnValue
        End Function
        ''' <summary>
        ''' Tag and ExtraData get fresh instances only in New(dummy).
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Txfit00EffDate As DateTime
        Public Txfit00AuditDate As DateTime
        Public Txfit00AuditId As String
        Public Txfit00Comment As String
        Public Txfit00SupRate As Double
        Public Txfit00WhAllow As Double
        Public Txfit00EicAMin As Double
        Public Txfit00EicAMax As Double
        Public Txfit00EicAMaxAmt As Double
        Public Txfit00EicAMinPct As Double
        Public Txfit00EicAMaxPct As Double
        Public Txfit00EicBMin As Double
        Public Txfit00EicBMax As Double
        Public Txfit00EicBMaxAmt As Double
        Public Txfit00EicBMinPct As Double
        Public Txfit00EicBMaxPct As Double
        Public Txfit002020MAdjust As Double
        Public Txfit002020SAdjust As Double
        ''' <summary>
        ''' The five Txfit00 table arrays share the 29 upper bound, so an index valid for one is
        ''' valid for all of them.
        ''' </summary>
        <ArraySize(29)>
        Public Txfit00MStat As String()
        <ArraySize(29)>
        Public Txfit00Over As Double()
        <ArraySize(29)>
        Public Txfit00NotOver As Double()
        <ArraySize(29)>
        Public Txfit00TaxBase As Double()
        <ArraySize(29)>
        Public Txfit00TaxPct As Double()
        Public Txfit00NeicFlag As String
        Public Txfit00NeicAMin As Double
        Public Txfit00NeicAMax As Double
        Public Txfit00NeicAMaxAmt As Double
        ''' <summary>
        ''' The Neic percentage fields and Txfit00NraTaxPct are typed Object, unlike the Double
        ''' percentages elsewhere. Callers must convert them before doing arithmetic.
        ''' </summary>
        Public Txfit00NeicAMinPct As [Object]
        Public Txfit00NeicAMaxPct As [Object]
        Public Txfit00NeicBMin As Double
        Public Txfit00NeicBMax As Double
        Public Txfit00NeicBMaxAmt As Double
        Public Txfit00NeicBMinPct As [Object]
        Public Txfit00NeicBMaxPct As [Object]
        Public Txfit00NeicCMin As Double
        Public Txfit00NeicCMax As Double
        Public Txfit00NeicCMaxAmt As Double
        Public Txfit00NeicCMinPct As [Object]
        Public Txfit00NeicCMaxPct As [Object]
        Public Txfit00NraFlag As String
        Public Txfit00NraWageAdj As Double
        Public Txfit00NraSupRate As Double
        ''' <summary>
        ''' The four Nra arrays share the upper bound 9, so index 10 is out of range for each of
        ''' them.
        ''' </summary>
        <ArraySize(9)>
        Public Txfit00NraOver As Double()
        <ArraySize(9)>
        Public Txfit00NraNotOver As Double()
        <ArraySize(9)>
        Public Txfit00NraTaxBase As Double()
        <ArraySize(9)>
        Public Txfit00NraTaxPct As Object()
        Public Txfit00Nra2020WageAdj As Double
        Public Txfit0020WHFlag As String
        ''' <summary>
        ''' The six 20WS arrays share the 29 upper bound and are allocated together in New(dummy).
        ''' </summary>
        <ArraySize(29)>
        Public Txfit0020WSMStat As String()
        <ArraySize(29)>
        Public Txfit0020WSOver As Double()
        <ArraySize(29)>
        Public Txfit0020WSNotOver As Double()
        <ArraySize(29)>
        Public Txfit0020WSTaxBase As Double()
        <ArraySize(29)>
        Public Txfit0020WSTaxPct As Double()
        <ArraySize(29)>
        Public Txfit0020WSWageExcd As Double()
        ''' <summary>
        ''' The six 20WC arrays mirror the 20WS group, with the same bound and the same allocation
        ''' in New(dummy).
        ''' </summary>
        <ArraySize(29)>
        Public Txfit0020WCMStat As String()
        <ArraySize(29)>
        Public Txfit0020WCOver As Double()
        <ArraySize(29)>
        Public Txfit0020WCNotOver As Double()
        <ArraySize(29)>
        Public Txfit0020WCTaxBase As Double()
        <ArraySize(29)>
        Public Txfit0020WCTaxPct As Double()
        <ArraySize(29)>
        Public Txfit0020WCWageExcd As Double()
    End Structure

End Class
