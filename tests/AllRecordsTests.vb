Imports System.Reflection
Imports System.Runtime.InteropServices

' Each record type keeps one shared buffer per layout, so tests of records run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every record type in the build: AsString in each layout is GetSize long, StringToObject reads
''' it back, and the record read back writes the same string again, for a record with every field
''' set; also under a format name in lower case with blanks round it, and from a string whose
''' trailing blanks were cut off. Under Mono a char array is
''' marshaled only up to its first NUL and as UTF-8, so the string is compared whole only when no
''' field of the layout's buffer holds a NUL or a char of &amp;H80 or more (see README).
''' </summary>
Public Class AllRecordsTests

    Public Shared Function RecordTypes() As IEnumerable(Of Object())
        Return From t In GetType(ArraySizeAttribute).Assembly.GetTypes()
               Where t.IsValueType AndAlso GetType(IMasterfileRetriever).IsAssignableFrom(t)
               Order By t.FullName
               Select New Object() {t.FullName}
    End Function

    ''' <summary>A record as its callers make one: through New(dummy) where it has one.</summary>
    Public Shared Function NewRecord(ByVal t As Type) As IMasterfileRetriever
        Dim ctor As ConstructorInfo = t.GetConstructor(New Type() {GetType(String)})
        If ctor Is Nothing Then Return CType(Activator.CreateInstance(t), IMasterfileRetriever)
        Return CType(ctor.Invoke(New Object() {Nothing}), IMasterfileRetriever)
    End Function

    ''' <summary>
    ''' A record with every text field "1", every number 1 and every date 2000-01-01, arrays
    ''' included, so that a field written under one name and read under another shows.
    ''' </summary>
    Public Shared Function FilledRecord(ByVal t As Type) As IMasterfileRetriever
        Dim record As IMasterfileRetriever = NewRecord(t)
        For Each field As FieldInfo In t.GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim value As Object = SampleValue(If(field.FieldType.IsArray, field.FieldType.GetElementType(), field.FieldType))
            If value Is Nothing Then Continue For
            If Not field.FieldType.IsArray Then
                field.SetValue(record, value)
            ElseIf field.GetValue(record) IsNot Nothing Then
                Dim items As Array = CType(field.GetValue(record), Array)
                For i As Integer = 0 To items.Length - 1
                    items.SetValue(value, i)
                Next
            End If
        Next
        Return record
    End Function

    Private Shared Function SampleValue(ByVal t As Type) As Object
        If t Is GetType(String) Then Return "1"
        If t Is GetType(Date) Then Return #1/1/2000#
        If t.IsPrimitive AndAlso t IsNot GetType(Boolean) AndAlso t IsNot GetType(Char) OrElse t Is GetType(Decimal) Then Return Convert.ChangeType(1, t)
        Return Nothing
    End Function

    ''' <summary>
    ''' The layout's shared buffer as the last AsString left it: the fields not filled to their
    ''' SizeConst, and whether it marshals whole here (no NUL and no char of &amp;H80 or more).
    ''' </summary>
    Public Shared Function CheckBuffer(ByVal t As Type, ByVal bufferName As String, ByRef whole As Boolean) As List(Of String)
        Dim misfits As New List(Of String)
        whole = False
        Dim f As FieldInfo = t.GetField(bufferName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static)
        If f Is Nothing Then Return misfits
        Dim buffer As Object = f.GetValue(Nothing)
        whole = True
        For Each field As FieldInfo In buffer.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            Dim chars = TryCast(field.GetValue(buffer), Char())
            Dim layout = CType(Attribute.GetCustomAttribute(field, GetType(MarshalAsAttribute)), MarshalAsAttribute)
            If chars Is Nothing OrElse layout Is Nothing Then Continue For
            If chars.Length <> layout.SizeConst Then misfits.Add(field.Name & " is " & chars.Length & " wide, not " & layout.SizeConst)
            If chars.Any(Function(c) c = Chr(0) OrElse AscW(c) >= &H80) Then whole = False
        Next
        Return misfits
    End Function

    <Theory>
    <MemberData(NameOf(RecordTypes))>
    Public Sub EachLayoutHasItsSizeAndReadsBack(ByVal typeName As String)
        Dim t As Type = GetType(ArraySizeAttribute).Assembly.GetType(typeName)
        For Each fmt As String In {"HP", "QDBI", " qdbi "}
            Dim text As String
            Try
                text = FilledRecord(t).AsString(fmt)
            Catch ex As ApplicationException When ex.Message.Contains("is not yet supported")
                Continue For
            End Try
            Dim whole As Boolean
            Assert.Empty(CheckBuffer(t, If(fmt = "HP", "sHPInt", "sQDBIInt"), whole))
            Dim getSize As MethodInfo = t.GetMethod("GetSize")
            Dim size As Integer = CInt(getSize.Invoke(Nothing, If(getSize.GetParameters().Length = 0, Nothing, New Object() {fmt})))
            Assert.Equal(size, text.Length)
            Dim again As String = NewRecord(t).StringToObject(text, fmt).AsString(fmt)
            Assert.Equal(size, again.Length)
            If whole Then
                Assert.Equal(text, again)
                Assert.Equal(text, NewRecord(t).StringToObject(text.TrimEnd(" "c), fmt).AsString(fmt))
            End If
        Next
    End Sub
End Class

''' <summary>Test helpers shared by the record tests.</summary>
Public Module RecordText
    ''' <summary>A string of the given byte values, one char each, as a record holds binary fields.</summary>
    Public Function Bytes(ParamArray values() As Integer) As String
        Return New String(Array.ConvertAll(values, Function(v) ChrW(v)))
    End Function
End Module
