Imports System.Reflection

''' <summary>
''' Every record type in the build: AsString in each layout is GetSize long, and the record read
''' back through StringToObject writes the same string again.
''' </summary>
Public Class AllRecordsTests

    Public Shared Function RecordTypes() As IEnumerable(Of Object())
        Return From t In GetType(MENU).Assembly.GetTypes()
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

    <Theory>
    <MemberData(NameOf(RecordTypes))>
    Public Sub EachLayoutHasItsSizeAndReadsBack(ByVal typeName As String)
        Dim t As Type = GetType(MENU).Assembly.GetType(typeName)
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String
            Try
                text = NewRecord(t).AsString(fmt)
            Catch ex As ApplicationException When ex.Message.Contains("is not yet supported")
                Continue For
            End Try
            Dim size As Integer = CInt(t.GetMethod("GetSize").Invoke(Nothing, New Object() {fmt}))
            Assert.Equal(size, text.Length)
            Assert.Equal(text, NewRecord(t).StringToObject(text, fmt).AsString(fmt))
        Next
    End Sub
End Class
