' Stand-in for the host's library database, written for this project: the whole library is one JSON
' file, read when a service is asked and written back after every change. It is not the host's code;
' see README.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace AuthorIT.API

    Friend Class LibraryFile
        Public Name As String
        Public CompanyName As String
        Public Users As New List(Of String)
        Public Objects As New List(Of LibraryObject)
        Public Variables As New List(Of Dto.Variable)
        Public Assignments As New List(Of Dto.VariableAssignment)
        Public ParagraphStyles As New List(Of Dto.StyleInfoItem)
        Public CharacterStyles As New List(Of Dto.StyleInfoItem)
        Public DefaultParagraphStyle As Integer

        Private Shared ReadOnly Settings As New JsonSerializerSettings With {
            .Converters = New List(Of JsonConverter) From {New StringEnumConverter()},
            .NullValueHandling = NullValueHandling.Ignore}

        Shared Function Load(path As String) As LibraryFile
            Return JsonConvert.DeserializeObject(Of LibraryFile)(IO.File.ReadAllText(path), Settings)
        End Function

        Sub Save(path As String)
            IO.File.WriteAllText(path, JsonConvert.SerializeObject(Me, Formatting.Indented, Settings))
        End Sub

        ''' <summary>
        ''' Throws KeyNotFoundException, as a lookup of a missing object does.
        ''' </summary>
        Function Find(objectId As Integer) As LibraryObject
            Dim found = Objects.FirstOrDefault(Function(o) o.ObjectId = objectId)
            If found Is Nothing Then Throw New KeyNotFoundException("Object not found: " & objectId)
            Return found
        End Function

        Function Find(objectId As Integer, type As Dto.ObjectType) As LibraryObject
            Dim found = Find(objectId)
            If found.ObjectType <> type Then Throw New KeyNotFoundException(type.ToString & " not found: " & objectId)
            Return found
        End Function

        Function FindVariable(name As String) As Dto.Variable
            Dim found = Variables.FirstOrDefault(Function(v) String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Throw New KeyNotFoundException("Variable not found: " & name)
            Return found
        End Function
    End Class

    ''' <summary>
    ''' One object of the library. Text holds a topic's text XML, WebTargets a hyperlink's targets.
    ''' </summary>
    Friend Class LibraryObject
        Public ObjectId As Integer
        Public ObjectType As Dto.ObjectType
        Public Description As String
        Public VariantParentId As Integer
        Public PrintHeading As String
        Public WebHeading As String
        Public HelpHeading As String
        Public Text As String
        Public WebTargets As List(Of Dto.HyperlinkWebTarget)

        Function Brief() As Dto.ObjectBrief
            Return New Dto.ObjectBrief With {.ObjectId = ObjectId, .Description = Description, .ObjectType = ObjectType, .VariantParentId = VariantParentId}
        End Function
    End Class

End Namespace
