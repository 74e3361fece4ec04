' Stand-in for the host's API services (AuthorIT.API.Services), written for this project so that the
' plug-in builds and runs without the host. Each member does its work on the library file of the
' session (LibraryFile). It is not the host's code; see README.
Imports System.Xml
Imports AuthorIT.API.Configuration
Imports AuthorIT.API.Dto

Namespace AuthorIT.API.Services

    Public MustInherit Class ServiceBase
        Friend Property Context As ApplicationContext

        Friend Function Open() As LibraryFile
            Return LibraryFile.Load(Context.LibraryPath)
        End Function

        Friend Sub Save(data As LibraryFile)
            data.Save(Context.LibraryPath)
        End Sub
    End Class

    ''' <summary>
    ''' Sign-in is not rebuilt: a login succeeds when the library file of the alias can be opened.
    ''' </summary>
    Public Class Authentication
        Inherits ServiceBase

        Public Function Login(libraryAlias As String, userName As String, password As String) As LoginResponse
            Dim config = TryCast(Context.Libraries.Items.FirstOrDefault(Function(c) c.LibraryAlias = libraryAlias), JetLibraryConfiguration)
            If config Is Nothing Then
                Return New LoginResponse With {.Result = LoginResult.Failed, .Message = "No library file is configured as " & libraryAlias}
            End If
            Try
                LibraryFile.Load(config.Path)
            Catch ex As Exception
                Return New LoginResponse With {.Result = LoginResult.Failed, .Message = ex.Message}
            End Try
            Context.Session = config
            Return New LoginResponse With {.Result = LoginResult.Success, .Message = config.Path}
        End Function

        Public Sub Logout()
            Context.Session = Nothing
        End Sub

        ''' <summary>
        ''' Keeps the session alive; throws when the session has ended.
        ''' </summary>
        Public Sub RefreshToken()
            If Context.Session Is Nothing Then Throw New InvalidOperationException("The session has ended.")
        End Sub
    End Class

    Public Class ObjectCommon
        Inherits ServiceBase

        Public Function GetObjectBrief(objectId As Integer) As ObjectBrief
            Return Open().Find(objectId).Brief()
        End Function

        Public Function GetObjectBriefs(objectIds As IEnumerable(Of Integer)) As IList(Of ObjectBrief)
            Dim data = Open()
            Return objectIds.Select(Function(id) data.Find(id).Brief()).ToList()
        End Function

        Public Function CheckExists(objectId As Integer) As Boolean
            Return Open().Objects.Any(Function(o) o.ObjectId = objectId)
        End Function

        Public Function CheckExistsWithObjectType(objectId As Integer, type As ObjectType) As Boolean
            Return Open().Objects.Any(Function(o) o.ObjectId = objectId AndAlso o.ObjectType = type)
        End Function

        ''' <summary>
        ''' Objects that meet every criterion: Type by the type's name, Description by the whole
        ''' description, both ignoring case.
        ''' </summary>
        Public Function Search(criteria As List(Of ObjectSearchCriteria), sort As ObjectListSort, direction As SortDirection) As List(Of ObjectBrief)
            Dim found = Open().Objects.AsEnumerable()
            For Each criterion In criteria
                Dim value = criterion.Value
                Select Case criterion.Field
                    Case ObjectSearchField.Type
                        found = found.Where(Function(o) String.Equals(o.ObjectType.ToString, value, StringComparison.OrdinalIgnoreCase))
                    Case ObjectSearchField.Description
                        found = found.Where(Function(o) String.Equals(o.Description, value, StringComparison.OrdinalIgnoreCase))
                End Select
            Next
            If direction = SortDirection.Ascending Then
                found = found.OrderBy(Function(o) o.Description, StringComparer.OrdinalIgnoreCase)
            Else
                found = found.OrderByDescending(Function(o) o.Description, StringComparer.OrdinalIgnoreCase)
            End If
            Return found.Select(Function(o) o.Brief()).ToList()
        End Function

        ''' <summary>
        ''' Parents are the topics whose text refers to the object: an element other than a
        ''' paragraph (p) or character style (cs), whose ids are styles, with the object's id.
        ''' </summary>
        Public Function GetRelated(objectId As Integer, relationship As ObjectRelationship) As List(Of ObjectBrief)
            Dim data = Open()
            data.Find(objectId)
            Dim parents As New List(Of ObjectBrief)
            For Each candidate In data.Objects.Where(Function(o) o.ObjectType = ObjectType.Topic AndAlso o.Text IsNot Nothing)
                Dim doc As New XmlDocument
                doc.LoadXml(candidate.Text)
                If doc.SelectNodes("//*[@id='" & objectId & "'][not(self::p) and not(self::cs)]").Count > 0 Then
                    parents.Add(candidate.Brief())
                End If
            Next
            Return parents
        End Function

        Public Sub UpdateObjectBrief(brief As ObjectBrief)
            Dim data = Open()
            data.Find(brief.ObjectId).Description = brief.Description
            Save(data)
        End Sub
    End Class

    Public Class Variable
        Inherits ServiceBase

        Public Function SearchByName(name As String, partialMatch As Boolean) As List(Of Dto.Variable)
            Return Open().Variables.Where(Function(v) If(partialMatch,
                v.Name.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0,
                String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase))).ToList()
        End Function

        Public Function GetByName(name As String) As Dto.Variable
            Return Open().FindVariable(name)
        End Function

        Public Function GetAll() As List(Of Dto.Variable)
            Return Open().Variables
        End Function

        Public Function GetAssignments(objectId As Integer) As List(Of VariableAssignment)
            Return Open().Assignments.Where(Function(a) a.ObjectId = objectId).ToList()
        End Function

        Public Function GetAssignment(objectId As Integer, variableId As Integer) As VariableAssignment
            Dim found = Open().Assignments.FirstOrDefault(Function(a) a.ObjectId = objectId AndAlso a.VariableId = variableId)
            If found Is Nothing Then Throw New KeyNotFoundException("Variable " & variableId & " is not assigned to object " & objectId)
            Return found
        End Function

        Public Function GetAssignmentByName(objectId As Integer, name As String) As VariableAssignment
            Return GetAssignment(objectId, GetByName(name).VariableId)
        End Function

        Public Function CheckAssignmentExists(assignment As VariableAssignment) As Boolean
            Return Open().Assignments.Any(Function(a) a.ObjectId = assignment.ObjectId AndAlso a.VariableId = assignment.VariableId)
        End Function

        ''' <summary>
        ''' Sets the variable's value for the object, replacing an earlier assignment.
        ''' </summary>
        Public Sub Assign(assignment As VariableAssignment)
            Dim data = Open()
            data.Find(assignment.ObjectId)
            If Not data.Variables.Any(Function(v) v.VariableId = assignment.VariableId) Then
                Throw New KeyNotFoundException("Variable not found: " & assignment.VariableId)
            End If
            data.Assignments.RemoveAll(Function(a) a.ObjectId = assignment.ObjectId AndAlso a.VariableId = assignment.VariableId)
            data.Assignments.Add(New VariableAssignment With {.ObjectId = assignment.ObjectId, .VariableId = assignment.VariableId, .Value = assignment.Value})
            Save(data)
        End Sub
    End Class

    Public Class Style
        Inherits ServiceBase

        Public Function GetStyleList(type As Models.Enums.StyleType) As IList(Of StyleInfoItem)
            Dim data = Open()
            Return If(type = Models.Enums.StyleType.Paragraph, data.ParagraphStyles, data.CharacterStyles)
        End Function

        Public Function GetDefaultParagraphStyle() As ObjectBrief
            Dim data = Open()
            Dim style = data.ParagraphStyles.First(Function(s) s.Id = data.DefaultParagraphStyle)
            Return New ObjectBrief With {.ObjectId = style.Id, .Description = style.Description, .ObjectType = ObjectType.Style}
        End Function
    End Class

    Public Class Topic
        Inherits ServiceBase

        Public Function [Get](objectId As Integer) As Dto.Topic
            Dim stored = Open().Find(objectId, ObjectType.Topic)
            Return New Dto.Topic With {.ObjectId = stored.ObjectId, .Description = stored.Description,
                .PrintHeading = stored.PrintHeading, .WebHeading = stored.WebHeading, .HelpHeading = stored.HelpHeading}
        End Function

        ''' <summary>
        ''' Stores a new topic with empty text under the next free object ID and returns it with
        ''' that ID.
        ''' </summary>
        Public Function Create(topic As Dto.Topic) As Dto.Topic
            Dim data = Open()
            Dim newId = If(data.Objects.Count = 0, 1, data.Objects.Max(Function(o) o.ObjectId) + 1)
            data.Objects.Add(New LibraryObject With {.ObjectId = newId, .ObjectType = ObjectType.Topic, .Description = topic.Description,
                .PrintHeading = topic.PrintHeading, .WebHeading = topic.WebHeading, .HelpHeading = topic.HelpHeading, .Text = "<Text />"})
            Save(data)
            Return [Get](newId)
        End Function

        Public Sub Update(topic As Dto.Topic)
            Dim data = Open()
            Dim stored = data.Find(topic.ObjectId, ObjectType.Topic)
            stored.Description = topic.Description
            stored.PrintHeading = topic.PrintHeading
            stored.WebHeading = topic.WebHeading
            stored.HelpHeading = topic.HelpHeading
            Save(data)
        End Sub

        Public Function GetTopicTextXml(objectId As Integer) As String
            Return Open().Find(objectId, ObjectType.Topic).Text
        End Function

        ''' <summary>
        ''' Throws an XmlException, and stores nothing, when the text is not well-formed XML.
        ''' </summary>
        Public Sub SaveTopicTextFromXml(objectId As Integer, textXml As String)
            Call New XmlDocument().LoadXml(textXml)
            Dim data = Open()
            data.Find(objectId, ObjectType.Topic).Text = textXml
            Save(data)
        End Sub
    End Class

    Public Class Library
        Inherits ServiceBase

        Public Function GetInformation() As LibraryInformation
            Dim data = Open()
            Return New LibraryInformation With {.Name = data.Name, .CompanyName = data.CompanyName, .ActiveUsers = data.Users.Count}
        End Function
    End Class

    Public Class Hyperlink
        Inherits ServiceBase

        Public Function [Get](objectId As Integer) As Dto.Hyperlink
            Dim stored = Open().Find(objectId, ObjectType.Hyperlink)
            Return New Dto.Hyperlink With {.ObjectId = stored.ObjectId, .WebTargets = If(stored.WebTargets, New List(Of HyperlinkWebTarget))}
        End Function

        Public Sub Update(hyperlink As Dto.Hyperlink)
            Dim data = Open()
            data.Find(hyperlink.ObjectId, ObjectType.Hyperlink).WebTargets = hyperlink.WebTargets
            Save(data)
        End Sub
    End Class

End Namespace
